' Implements a dialog that edits one client's contacts or delivery places, with the mode chosen by
' nameform being "CONTACTOS" or "SIT_ENVIO". On load it positions and styles the prefixed controls
' and builds the rLbx_2 columns from a comma-separated parameter file for the current company,
' then fills rLbx_2 from the database. The user edits rows through TB_1..TB_7, and leaving TB_6
' writes them into rLbx_2, either as a new row or over the selected one, as tracked by indexlistv.
' For places, TB_7 looks up a city through the paged list rrLbx_3 and keeps its code in code_city.
' Saving replaces every stored row of the client in one transaction, and Option Compare Text makes
' every string = and <> here case-insensitive.
Option Compare Text
Public Class DETALLES_CL
    ''' <summary>
    ''' Mode switch tested by load, lookup, commit and save code: "CONTACTOS" or "SIT_ENVIO"; any
    ''' other value skips the database fill and save.
    ''' </summary>
    Public nameform As String
    ''' <summary>
    ''' Records which box opened the rrLbx_3 lookup; nexttop and rrLbx_3_KeyDown act only when it is
    ''' "TB_7".
    ''' </summary>
    Public fromcontrl As String
    ''' <summary>
    ''' Client code; every query keys rows by DOCUMENT = codempresa &amp; "_" &amp; code_client, so
    ''' "01" and "C100" give "01_C100".
    ''' </summary>
    Public code_client As String
    ''' <summary>
    ''' Scratch copies of subitems 1..6 of the row being inserted during a save.
    ''' </summary>
    Public c1 As String
    Public c2 As String
    Public c3 As String
    Public c4 As String
    Public c5 As String
    Public c6 As String
    Public exists As Boolean
    Public LineaLeida As String
    Public control_name As String
    ''' <summary>
    ''' Text of the rLbx_2 row loaded into the boxes; it is only tested for emptiness, where empty
    ''' means the next commit appends and non-empty means it overwrites the selection.
    ''' </summary>
    Public indexlistv As String
    ''' <summary>
    ''' City code for the place being edited, set from the lookup or from the selected row, and
    ''' written to subitem 2.
    ''' </summary>
    Public code_city As String
    ''' <summary>
    ''' "SI" or "NO", set by verduplicado and read by both save routines.
    ''' </summary>
    Public duplicado As String
    Public identico As String
    ''' <summary>
    ''' Row offset of the current rrLbx_3 page, moved in steps of 5.
    ''' </summary>
    Public filaini As Integer
    Public letras_text As Integer
    Public miArray() As String
    '
    Private Sub DETALLES_CL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'TRAE PARAMETROS DEL FORMULARIO
        Dim achild
        ' Only direct children of the form are visited, so controls inside containers are not
        ' styled here.
        For Each achild In Me.Controls
            ' Only these name prefixes are configured from the parameter file; the comparison is
            ' case-insensitive because of Option Compare Text.
            If Mid(achild.Name, 1, 4) = "rLb_" Or Mid(achild.Name, 1, 3) = "CB_" Or Mid(achild.Name, 1, 3) = "TB_" Or Mid(achild.Name, 1, 3) = "Lb_" Or Mid(achild.Name, 1, 5) = "rLbx_" Or Mid(achild.Name, 1, 5) = "rChB_" Then
                '
                exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                If exists Then
                    Using sr As System.IO.StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                        ' The first line is read before the loop and the loop reads again before
                        ' parsing, so the first line is never compared.
                        LineaLeida = sr.ReadLine
                        Do While LineaLeida IsNot Nothing
                            LineaLeida = sr.ReadLine
                            ' Insertar el código que se repetirá con cada línea a leer.
                            miArray = Split(LineaLeida, ",")
                            control_name = miArray(0)
                            '
                            If codempresa + nameform + achild.Name = miArray(0) Then
                                ' Field layout: 2 text, 3 height, 4 left, 5 top, 6 width, 7 max
                                ' length, 8 font size, 9 font family, 10 alignment, 11 fore color,
                                ' 12 back color, 14 tab index, 15 help text; fields 1 and 13 are
                                ' not read, so a matching line needs at least 16 fields.
                                etiqueta = miArray(2)
                                alto = miArray(3)
                                izquierda = miArray(4)
                                arriba = miArray(5)
                                ancho = miArray(6)
                                max_caract = miArray(7)
                                tam_letra = miArray(8)
                                tip_font = miArray(9)
                                align_c = miArray(10)
                                color_text = miArray(11)
                                color_back = miArray(12)
                                index_c = miArray(14)
                                texthelp = miArray(15)
                                '
                                'control tamaño e indexInverso
                                achild.Location = New Point(izquierda, arriba)
                                achild.Size = New Point(ancho, alto)
                                '
                                achild.Text = etiqueta
                                achild.Font = New Font(tip_font, tam_letra)
                                '
                                If Mid(achild.Name, 1, 3) = "CB_" Or Mid(achild.Name, 1, 3) = "TB_" Then achild.MaxLength = max_caract
                                '
                                If Mid(achild.Name, 1, 4) = "rLb_" Or Mid(achild.Name, 1, 3) = "Lb_" Then
                                    If align_c = "1" Then
                                        achild.TextAlign = ContentAlignment.MiddleLeft
                                    ElseIf align_c = "2" Then
                                        achild.TextAlign = ContentAlignment.MiddleCenter
                                    Else
                                        achild.TextAlign = ContentAlignment.MiddleRight
                                    End If
                                '
                                ElseIf Mid(achild.Name, 1, 3) = "TB_" Then
                                    If align_c = "1" Then
                                        achild.TextAlign = HorizontalAlignment.Left
                                    ElseIf align_c = "2" Then
                                        achild.TextAlign = HorizontalAlignment.Center
                                    Else
                                        achild.TextAlign = HorizontalAlignment.Right
                                    End If
                                End If
                                '
                                If color_back = "Transp" Then
                                Else
                                    ' "Transp" leaves the back color as it is; any other value is
                                    ' read as a color name.
                                    achild.BackColor = Color.FromName(color_back)
                                End If
                                '
                                achild.ForeColor = Color.FromName(color_text)
                                achild.TabIndex = index_c

                                ToolTip1.IsBalloon = True
                                ' "N" or an empty help field means no tooltip for that control.
                                If texthelp = "N" Or texthelp = "" Then
                                Else
                                    ToolTip1.SetToolTip(achild, texthelp)
                                End If
                                ' A control is made visible only here, when a parameter line
                                ' matches it.
                                achild.Visible = True
                            End If
                        Loop
                        sr.Close()
                    End Using
                End If
            End If
        Next
        '
        ToolTip1.SetToolTip(Button3, av_48)
        ToolTip1.SetToolTip(Button4, av_49)
        ToolTip1.SetToolTip(Button5, av_51)
        '
        If rLbx_2.Visible = True Then
            ' This second pass builds the rLbx_2 columns and runs only when the first pass has
            ' shown rLbx_2.
            exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
            If exists Then
                Using sr As System.IO.StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    LineaLeida = sr.ReadLine
                    Do While LineaLeida IsNot Nothing
                        LineaLeida = sr.ReadLine
                        ' Insertar el código que se repetirá con cada línea a leer.
                        miArray = Split(LineaLeida, ",")
                        ' Prefix length for the column lines; with "01" and "CONTACTOS" it is 11,
                        ' so the first 16 characters are compared with "01CONTACTOSCLV2_".
                        letras_text = Len(codempresa & nameform)
                        '
                        If Mid(miArray(0), 1, letras_text + 5) = codempresa & nameform & "CLV2_" And rLbx_2.Visible = True Then
                            '
                            etiqueta = miArray(2)
                            ' Column lines reuse field 10 as the alignment code, field 2 as the
                            ' heading and field 6 as the width; columns are added in file order
                            ' and must line up with the item text followed by subitems 1..6.
                            arriba = miArray(10)
                            ancho = miArray(6)
                            '
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            'FORMATO CAMPOS DE LAS LISTVIEW
                            rLbx_2.Columns.Add(CType(etiqueta, String), ancho, arriba)
                        End If
                    Loop
                    sr.Close()
                End Using
            End If
        End If
        '
        If nameform = "CONTACTOS" Then
            ' The rows are filled only after the columns exist, so each subitem lands in its
            ' configured column.
            call_contacts()
        ElseIf nameform = "SIT_ENVIO" Then
            call_sit_env()
        End If
    End Sub
    '
    Private Sub call_sit_env()
        ' Loads the client's delivery places joined to cr_table28 for the city name, giving
        ' subitems address, city code, city, two phones and notes, the same order that TB_6_Leave
        ' and sav_del_places use.
        On Error GoTo erroren
        '
        conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "Select B2.ADRESS, B2.CODE_CITY, C.CITY, B2.TEL1, B2.TEL2, B2.OBSERV From cr_table2pd B2, cr_table28 C Where B2.DOCUMENT = @document AND B2.COMPANY = @company AND C.DOCUMENT = B2.CODE_CITY " + "ORDER BY B2.ADRESS, B2.CODE_CITY ASC"
        Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
        Sql.Parameters.AddWithValue("@company", codempresa)
        '
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            Do While recSet.Read = True
                ' The item text is a running number, one more than the rows already listed.
                Dim lis_det As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                ' Tambien se pueden agregar subitems, los cuales son las
                ' columnas que se muestran a la derecha de la primera.
                lis_det.SubItems.Add(recSet(0))
                lis_det.SubItems.Add(recSet(1))
                lis_det.SubItems.Add(recSet(2))
                lis_det.SubItems.Add(recSet(3))
                lis_det.SubItems.Add(recSet(4))
                lis_det.SubItems.Add(recSet(5))
                ' AGREGAR LAS COLUMNAS QUE HAGAN FALTA CON SU LINEA SUBITEMS.
                ' Agregamos el objeto completo a la lista.
                rLbx_2.Items.Add(lis_det)
            Loop
        End If
        '
        recSet.Close() : datConnection.Close() : TB_1.Focus()
        '
        Exit Sub
erroren:
        ' The handler closes whatever the failed step left open, so the shared reader and
        ' connection are free for the next query.
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default : MsgBox("error " & Err.Description)
    End Sub
    '
    Private Sub call_contacts()
        ' Loads the client's contacts as subitems name, position, mail, two phones and notes,
        ' matching the column order sav_contact inserts.
        On Error GoTo errorc
        '
        conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "Select B2.NAME, B2.CARGO, B2.MAIL, B2.TEL1, B2.TEL2, B2.OBSERV From cr_table2lc B2 Where B2.DOCUMENT = @document AND B2.COMPANY = @company " + "ORDER BY B2.NAME ASC"
        Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
        Sql.Parameters.AddWithValue("@company", codempresa)
        '
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            Do While recSet.Read = True
                Dim lis_det As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                ' Tambien se pueden agregar subitems, los cuales son las
                ' columnas que se muestran a la derecha de la primera.
                lis_det.SubItems.Add(recSet(0))
                lis_det.SubItems.Add(recSet(1))
                lis_det.SubItems.Add(recSet(2))
                lis_det.SubItems.Add(recSet(3))
                lis_det.SubItems.Add(recSet(4))
                lis_det.SubItems.Add(recSet(5))
                ' AGREGAR LAS COLUMNAS QUE HAGAN FALTA CON SU LINEA SUBITEMS.
                '
                ' Agregamos el objeto completo a la lista.
                rLbx_2.Items.Add(lis_det)
            Loop
        End If
        '
        recSet.Close() : datConnection.Close() : TB_1.Focus()
        '
        Exit Sub
errorc:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default : MsgBox("error " & Err.Description)
    End Sub
    '
    Private Sub DETALLES_CL_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Alt+A saves and Alt+X deletes, each only while its button is visible, so hiding a button
        ' also turns off its shortcut; F1 opens help and Alt+Q closes.
        If e.KeyData = (Keys.A Or Keys.Alt) And Button4.Visible = True Then
            e.SuppressKeyPress = True
            If nameform = "CONTACTOS" Then
                sav_contact()
            ElseIf nameform = "SIT_ENVIO" Then
                sav_del_places()
            End If
        ElseIf e.KeyData = (Keys.X Or Keys.Alt) And Button3.Visible = True Then
            anular()
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()
        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then
            Close()
        End If
    End Sub
    '
    Private Sub anular()
        On Error GoTo erroranu
        '
        If rLbx_2.Items.Count < 1 Then
            ' An empty list means there is nothing to delete.
            MsgBox(av_105, MsgBoxStyle.Critical) : Exit Sub
        End If
        '
        If nameform = "CONTACTOS" Then
            ' The table follows the mode; the same client key is used in both tables.
            tabla = "[cr_table2lc]"
        ElseIf nameform = "SIT_ENVIO" Then
            tabla = "[cr_table2pd]"
        End If
        '
        Mensaje = aviso34
        ' DefaultButton2 makes No the default, so pressing Enter on the prompt does not delete.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta <> vbYes Then Exit Sub

        conexionppal()
        Sql.Parameters.Clear()
        ' The table name comes from the two fixed values above, while client and company go in as
        ' parameters.
        Sql.CommandText = "Delete from " & tabla & " WHERE DOCUMENT = @document AND COMPANY = @company"
        Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
        Sql.Parameters.AddWithValue("@company", codempresa)
        '
        Sql.Connection = datConnection
        ' The delete runs through ExecuteReader, and closing the reader at once frees the
        ' connection.
        recSet = Sql.ExecuteReader
        recSet.Close() : datConnection.Close()
        MsgBox(aviso33 & " " & code_client, MsgBoxStyle.Information, "CalvaTo")
        '
        Me.Close()
        '
        Exit Sub
erroranu:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub ayuda()
        On Error GoTo erayu
        ' Any failure starting the help target goes to the message below.
        System.Diagnostics.Process.Start("http://www.pos-ayuda.example")
        Exit Sub
erayu: MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If nameform = "CONTACTOS" Then
            sav_contact()
        ElseIf nameform = "SIT_ENVIO" Then
            sav_del_places()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        anular()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ayuda()
    End Sub
    '
    Private Sub TB_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_1.KeyPress, TB_2.KeyPress, TB_3.KeyPress, TB_4.KeyPress, TB_5.KeyPress, TB_6.KeyPress
        ' Enter moves focus to the next control the way Tab does, and Handled stops the key from
        ' reaching the box.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_6_Leave(sender As Object, e As EventArgs) Handles TB_6.Leave
        ' Leaving TB_6 commits the boxes, but only when both TB_6 and TB_1 hold text; otherwise
        ' nothing changes and indexlistv keeps its value.
        If TB_6.Text <> "" And TB_1.Text <> "" Then
            ' No row loaded for editing, so a new row is appended.
            If indexlistv = "" Then
                Dim lis_det As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                lis_det.SubItems.Add(CStr(TB_1.Text))
                If nameform = "CONTACTOS" Then
                    lis_det.SubItems.Add(CStr(TB_2.Text))
                    lis_det.SubItems.Add(CStr(TB_3.Text))
                    lis_det.SubItems.Add(CStr(TB_4.Text))
                    lis_det.SubItems.Add(CStr(TB_5.Text))
                    lis_det.SubItems.Add(CStr(TB_6.Text))
                ElseIf nameform = "SIT_ENVIO" Then
                    ' Place rows store the code from the lookup, the city name from TB_7, then
                    ' TB_3, TB_4 and TB_6; TB_2 and TB_5 are not used in this mode.
                    lis_det.SubItems.Add(CStr(code_city))
                    lis_det.SubItems.Add(CStr(TB_7.Text))
                    lis_det.SubItems.Add(CStr(TB_3.Text))
                    lis_det.SubItems.Add(CStr(TB_4.Text))
                    lis_det.SubItems.Add(CStr(TB_6.Text))
                End If
                ' Agregamos el objeto completo a la lista.
                rLbx_2.Items.Add(lis_det)
                ' Scrolls so the new row can be seen.
                rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                '
                TB_1.Text = "" : TB_2.Text = "" : TB_3.Text = "" : TB_4.Text = "" : TB_5.Text = "" : TB_6.Text = "" : TB_7.Text = "" : TB_1.Focus()
            Else
                ' When the selection has been lost, the boxes keep their text and no row is
                ' changed.
                If rLbx_2.SelectedItems.Count > 0 Then
                    rLbx_2.SelectedItems(0).SubItems(1).Text = TB_1.Text
                    If nameform = "CONTACTOS" Then
                        rLbx_2.SelectedItems(0).SubItems(2).Text = TB_2.Text
                        rLbx_2.SelectedItems(0).SubItems(3).Text = TB_3.Text
                        rLbx_2.SelectedItems(0).SubItems(4).Text = TB_4.Text
                        rLbx_2.SelectedItems(0).SubItems(5).Text = TB_5.Text
                        rLbx_2.SelectedItems(0).SubItems(6).Text = TB_6.Text
                    ElseIf nameform = "SIT_ENVIO" Then
                        rLbx_2.SelectedItems(0).SubItems(2).Text = code_city
                        rLbx_2.SelectedItems(0).SubItems(3).Text = TB_7.Text
                        rLbx_2.SelectedItems(0).SubItems(4).Text = TB_3.Text
                        rLbx_2.SelectedItems(0).SubItems(5).Text = TB_4.Text
                        rLbx_2.SelectedItems(0).SubItems(6).Text = TB_6.Text
                    End If
                    '
                    TB_1.Text = "" : TB_2.Text = "" : TB_3.Text = "" : TB_4.Text = "" : TB_5.Text = "" : TB_6.Text = "" : TB_7.Text = "" : TB_1.Focus()
                End If
            End If
            ' Resetting here makes the next commit append unless another row is selected first.
            indexlistv = ""

        End If
    End Sub
    '
    Private Sub TB_7_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_7.KeyUp
        ' Any key other than Enter hides the suggestion list, so typing closes an open lookup.
        If e.KeyCode = Keys.Enter Then
        Else
            rrLbx_3.Visible = False : Exit Sub
        End If
        '
        If TB_7.Text = "" Then Exit Sub
        If e.KeyCode = Keys.Enter And nameform = "SIT_ENVIO" Then
            conexionppal()
            '
            If nameform = "SIT_ENVIO" Then
                ' A new search always starts at the first page.
                fromcontrl = "TB_7" : tabla = "cr_table28" : filaini = 0
                Sql.Parameters.Clear()
                ' The typed text is bound as a parameter and wrapped in %, so any city containing
                ' it matches, sorted by name.
                Sql.CommandText = "Select TOP 5 DOCUMENT, CITY from " & tabla & " WHERE CITY LIKE '%' + @city + '%' ORDER BY CITY ASC"
                Sql.Parameters.AddWithValue("@city", TB_7.Text)
            End If
            '
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                If rrLbx_3.Visible = False Then
                    ' Columns are rebuilt and the list placed under TB_7 only when it was hidden,
                    ' so repeated searches keep the open layout.
                    rrLbx_3.Columns.Clear() : rrLbx_3.Visible = True : rrLbx_3.Left = TB_7.Left : rrLbx_3.Width = TB_7.Width
                    '
                    rrLbx_3.Columns.Add("DOCUMENT ", 50) : rrLbx_3.Columns.Add("NOMBRE", 200)
                End If
                '
                Do While recSet.Read = True
                    Dim lis_det As New ListViewItem(CStr(recSet(0).ToString)) : lis_det.SubItems.Add(recSet(1))
                    ' Agregamos el objeto completo a la lista.
                    rrLbx_3.Items.Add(lis_det)
                Loop
            Else
                MsgBox(av_84) : rrLbx_3.Visible = False
            End If
            recSet.Close()
            ' Enter gives focus to the suggestions so the arrows and +/- work there.
            If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Down Then rrLbx_3.Focus()
            datConnection.Close()
        End If
    End Sub
    '
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        If e.KeyCode = Keys.Add Or e.KeyCode = Keys.Oemplus Then
            ' Plus moves one page on: with filaini 5, nexttop asks for rows 6 to 10.
            filaini = filaini + 5
            nexttop()
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
            ' Minus moves one page back; from 0 it becomes -5, which asks for rows -4 to 0, none
            ' exist, and the list empties.
            filaini = filaini - 5
            nexttop()
        End If
    End Sub

    Private Sub nexttop()
        conexionppal()
        If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" Then
            Sql.Parameters.Clear()
            ' ROW_NUMBER uses the same CITY order as the first TOP 5 query, so page 0 holds the
            ' same five rows.
            Sql.CommandText = "Select DOCUMENT, CITY FROM (Select DOCUMENT, CITY, " & _
               " ROW_NUMBER() OVER (ORDER BY CITY) as row FROM cr_table28 Where CITY LIKE '%' + @city + '%') " & _
               " as alias Where row > @desde and row <= @hasta"
            Sql.Parameters.AddWithValue("@city", TB_7.Text)
            Sql.Parameters.AddWithValue("@desde", filaini)
            Sql.Parameters.AddWithValue("@hasta", filaini + 5)
        End If
        '
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        '
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            Do While recSet.Read = True
                Dim lis_det As New ListViewItem(CStr(recSet(0).ToString)) : lis_det.SubItems.Add(recSet(1))
                ' The extra subitems are read only when the list has more than the two columns
                ' built for the city lookup.
                If rrLbx_3.Columns.Count > 2 Then lis_det.SubItems.Add(recSet(2)) : lis_det.SubItems.Add(recSet(3))

                ' Agregamos el objeto completo a la lista.
                rrLbx_3.Items.Add(lis_det)
            Loop
        Else
            ' An empty page clears the list but leaves filaini moved, so the opposite key returns
            ' to the earlier page.
            rrLbx_3.Items.Clear()
        End If
        '
        recSet.Close() : datConnection.Close()
    End Sub
    '
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" Then
                    'TRAE CIUDAD
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_7.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                End If
            End If
            ' Enter always closes the lookup, even with nothing selected.
            salirlistview3()
        End If
    End Sub
    '
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        ' Loads the selected row into the boxes with the same mapping TB_6_Leave writes, and sets
        ' indexlistv so the next commit overwrites this row.
        If rLbx_2.SelectedItems.Count > 0 Then
            If nameform = "CONTACTOS" Then
                '
                TB_1.Text = rLbx_2.SelectedItems(0).SubItems(1).Text
                TB_2.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_3.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                TB_4.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
                TB_5.Text = rLbx_2.SelectedItems(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(6).Text
                '
                indexlistv = rLbx_2.SelectedItems(0).Text
            ElseIf nameform = "SIT_ENVIO" Then
                '
                TB_1.Text = rLbx_2.SelectedItems(0).SubItems(1).Text
                code_city = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_7.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                TB_3.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
                TB_4.Text = rLbx_2.SelectedItems(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(6).Text
                '
                indexlistv = rLbx_2.SelectedItems(0).Text
            End If
        End If
    End Sub
    '
    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                ' Removes the row from the list only; the stored rows change when the list is
                ' saved.
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
                indexlistv = ""
            End If
        End If
    End Sub
    '
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        ' Resets paging so the next search starts on the first page.
        filaini = 0
        If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" Then
            If TB_3.Visible = True Then TB_3.Focus()
        End If
    End Sub

    Private Sub verduplicado()
        ' Compares the first column of every pair of rows; with Option Compare Text, "Calle 1" and
        ' "calle 1" count as duplicates and set "SI".
        duplicado = "NO"
        For posi = 1 To rLbx_2.Items.Count
            identico = rLbx_2.Items(posi - 1).SubItems(1).Text
            For posiii = posi + 1 To rLbx_2.Items.Count
                If identico = rLbx_2.Items(posiii - 1).SubItems(1).Text Then duplicado = "SI"
            Next
        Next
    End Sub
    '
    Private Sub sav_del_places()
        On Error GoTo errorgra
        Dim trans As System.Data.Common.DbTransaction = Nothing
        '
        verduplicado() : If rLbx_2.Items.Count < 1 Then MsgBox(av_105, MsgBoxStyle.Critical) : Exit Sub
        If duplicado = "SI" Then MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo") : Exit Sub
        '
        conexionppal()
        '
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        ' The transaction begins only after the user confirms; No just closes the connection.
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor
            trans = datConnection.BeginTransaction() : Sql.Transaction = trans
            Sql.Parameters.Clear()
            ' Saving replaces the stored rows: it deletes every row of this client, then inserts
            ' one per list row. These commands share one transaction, so an error inside the loop
            ' reaches errorgra, which rolls the delete back.
            Sql.CommandText = "Delete from cr_table2pd WHERE DOCUMENT = @document AND COMPANY = @company"
            Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
            Sql.Parameters.AddWithValue("@company", codempresa)
            '
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            '
            For i = 1 To rLbx_2.Items.Count
                c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                ' The city name in subitem 3 is read but not inserted; loading recovers it by
                ' joining on CODE_CITY.
                c3 = rLbx_2.Items(i - 1).SubItems(3).Text
                c4 = rLbx_2.Items(i - 1).SubItems(4).Text
                c5 = rLbx_2.Items(i - 1).SubItems(5).Text
                c6 = rLbx_2.Items(i - 1).SubItems(6).Text
                '
                Sql.Parameters.Clear()
                ' Subitems map to ADRESS (1), CODE_CITY (2), TEL1 (4), TEL2 (5) and OBSERV (6).
                Sql.CommandText = "insert into [cr_table2pd] (DOCUMENT, COMPANY, CODE_CITY, TEL1, TEL2, ADRESS, OBSERV) values(@document, @company, @c2, @c4, @c5, @c1, @c6)"
                Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
                Sql.Parameters.AddWithValue("@company", codempresa)
                Sql.Parameters.AddWithValue("@c2", c2)
                Sql.Parameters.AddWithValue("@c4", c4)
                Sql.Parameters.AddWithValue("@c5", c5)
                Sql.Parameters.AddWithValue("@c1", c1)
                Sql.Parameters.AddWithValue("@c6", c6)
                '
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
            Next
            '
            trans.Commit() : Sql.Transaction = Nothing
            datConnection.Close()
            '
            mensajefin = av_112
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            '
            Me.Close()
        Else
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        '
        Exit Sub
errorgra:
        Cursor = Cursors.Default
        If recSet.IsClosed = False Then recSet.Close()
        ' Rolls back only when a transaction was begun and still reports a connection, which keeps
        ' the stored rows as they were before the delete.
        If Not trans Is Nothing AndAlso Not trans.Connection Is Nothing Then trans.Rollback()
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    '
    Private Sub sav_contact()
        ' Same flow as sav_del_places, on cr_table2lc, with all six subitems inserted.
        On Error GoTo errorgra
        '
        verduplicado() : If rLbx_2.Items.Count < 1 Then MsgBox(av_105, MsgBoxStyle.Critical) : Exit Sub
        If duplicado = "SI" Then MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo") : Exit Sub
        '
        conexionppal()
        '
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Dim trans As System.Data.Common.DbTransaction = Nothing
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor
            trans = datConnection.BeginTransaction() : Sql.Transaction = trans
            Sql.Parameters.Clear()
            Sql.CommandText = "Delete from cr_table2lc WHERE DOCUMENT = @document AND COMPANY = @company"
            Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
            Sql.Parameters.AddWithValue("@company", codempresa)
            '
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            '
            For i = 1 To rLbx_2.Items.Count
                c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                c3 = rLbx_2.Items(i - 1).SubItems(3).Text
                c4 = rLbx_2.Items(i - 1).SubItems(4).Text
                c5 = rLbx_2.Items(i - 1).SubItems(5).Text
                c6 = rLbx_2.Items(i - 1).SubItems(6).Text
                '
                Sql.Parameters.Clear()
                ' Subitems 1..6 map in order to NAME, CARGO, MAIL, TEL1, TEL2 and OBSERV.
                Sql.CommandText = "insert into [cr_table2lc] (DOCUMENT, COMPANY, NAME, CARGO, MAIL, TEL1, TEL2, OBSERV) values(@document, @company, @c1, @c2, @c3, @c4, @c5, @c6)"
                Sql.Parameters.AddWithValue("@document", codempresa & "_" & code_client)
                Sql.Parameters.AddWithValue("@company", codempresa)
                Sql.Parameters.AddWithValue("@c1", c1)
                Sql.Parameters.AddWithValue("@c2", c2)
                Sql.Parameters.AddWithValue("@c3", c3)
                Sql.Parameters.AddWithValue("@c4", c4)
                Sql.Parameters.AddWithValue("@c5", c5)
                Sql.Parameters.AddWithValue("@c6", c6)
                '
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
            Next
            '
            trans.Commit() : Sql.Transaction = Nothing
            datConnection.Close()
            '
            mensajefin = av_112
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            '
            Me.Close()
        Else
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        '
        Exit Sub
errorgra:
        Cursor = Cursors.Default
        If recSet.IsClosed = False Then recSet.Close()
        ' Undoes the delete and any inserts made before the error, so the client's contacts stay
        ' as they were.
        If Not trans Is Nothing AndAlso Not trans.Connection Is Nothing Then trans.Rollback()
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
