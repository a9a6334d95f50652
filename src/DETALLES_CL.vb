' Edits one client's list of either contacts or delivery addresses, chosen by nameform
' ("CONTACTOS" or "SIT_ENVIO"), and stores it in the matching table under DOCUMENT = company & "_"
' & code_client. On load, the control layout and the columns of rLbx_2 come from the company's
' comma-separated parameter file, and then the stored rows fill rLbx_2. Edits stay in the list
' until saved: leaving TB_6 commits the text boxes, selecting a row loads it back, Delete removes
' it, and for addresses the rrLbx_3 popup supplies code_city. Saving deletes every stored row for
' the client and reinserts every list row inside one transaction, and anular only deletes.
' nameform and code_client must be set before the form loads, because the layout keys and the
' queries depend on them.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO
Public Class DETALLES_CL
    ''' <summary>
    ''' Selects the mode in every branch and forms the middle of each parameter-file key. Under
    ''' Option Compare Text its comparisons ignore case.
    ''' </summary>
    Public nameform As String
    ''' <summary>
    ''' Names the text box that opened the city popup. Only "TB_7" is ever set or checked.
    ''' </summary>
    Public fromcontrl As String
    ''' <summary>
    ''' Joined as codempresa &amp; "_" &amp; code_client, for example "01_C100", to form the
    ''' DOCUMENT value in every query, delete and insert.
    ''' </summary>
    Public code_client As String
    ''' <summary>
    ''' c1 to c6 hold sub-items 1 to 6 of the row being inserted during a save.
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
    ''' Holds the first-column text of the row loaded for editing. When it is empty, the next commit
    ''' from TB_6 appends a new row; otherwise it overwrites the selected row.
    ''' </summary>
    Public indexlistv As String
    ''' <summary>
    ''' City code from the popup or from a loaded row. Any change to TB_7 clears it, so a typed city
    ''' name that was not picked from the popup blocks an address commit.
    ''' </summary>
    Public code_city As String
    ''' <summary>
    ''' "SI" or "NO", set by verduplicado and read by both save routines.
    ''' </summary>
    Public duplicado As String
    Public identico As String
    ''' <summary>
    ''' Row offset for paging the city popup in steps of 5. It is reset to 0 when a search starts
    ''' and when the popup closes.
    ''' </summary>
    Public filaini As Integer
    ''' <summary>
    ''' Length of codempresa &amp; nameform, used to cut the "CLV2_" prefix out of column keys.
    ''' </summary>
    Public letras_text As Integer
    Public miArray() As String
    Private Sub DETALLES_CL_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Only controls whose names start with rLb_, CB_, TB_, Lb_, rLbx_ or rChB_ are styled.
        ' Each of them reopens and rescans the whole file, and if several lines match, the last
        ' one wins.
        For Each ctControls In Controls
            If Mid(ctControls.Name, 1, 4) = "rLb_" Or Mid(ctControls.Name, 1, 3) = "CB_" Or Mid(ctControls.Name, 1, 3) = "TB_" Or Mid(ctControls.Name, 1, 3) = "Lb_" Or Mid(ctControls.Name, 1, 5) = "rLbx_" Or Mid(ctControls.Name, 1, 5) = "rChB_" Then
                exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
                If exists Then
                    Using arhivotext As StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                        ' The first line is read here and replaced by the read inside the loop, so
                        ' parsing starts at the second line.
                        LineaLeida = arhivotext.ReadLine
                        Do While (LineaLeida IsNot Nothing)
                            LineaLeida = arhivotext.ReadLine()
                            miArray = Split(LineaLeida, ",")
                            control_name = (miArray(0))
                            ' A key is company + form + control name. For example, "01" +
                            ' "CONTACTOS" + "TB_1" gives "01CONTACTOSTB_1". Fields 2 to 12 and 14
                            ' to 15 are used by position, and field 1 is never read.
                            If codempresa + nameform + ctControls.Name = miArray(0) Then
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
                                index_c = miArray(14)   'miArray(13) estado habilitado
                                texthelp = miArray(15)   'texto help control nuevo
                                ctControls.Location = New Point(izquierda, arriba)
                                ctControls.Size = New Point(ancho, alto)
                                ctControls.Text = etiqueta
                                ctControls.Font = New Font(tip_font, tam_letra)
                                ' MaxLength is applied only to combo and text boxes.
                                If Mid(ctControls.Name, 1, 3) = "CB_" Or Mid(ctControls.Name, 1, 3) = "TB_" Then
                                    ctControls.MaxLength = max_caract
                                End If
                                ' Alignment code "1" means left, "2" means centre, and any other
                                ' value means right. Labels take ContentAlignment and text boxes
                                ' take HorizontalAlignment because the two properties have
                                ' different types.
                                If Mid(ctControls.Name, 1, 4) = "rLb_" Or Mid(ctControls.Name, 1, 3) = "Lb_" Then
                                    If align_c = "1" Then
                                        ctControls.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                                    ElseIf align_c = "2" Then
                                        ctControls.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                                    Else
                                        ctControls.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                                    End If
                                ElseIf Mid(ctControls.Name, 1, 3) = "TB_" Then
                                    If align_c = "1" Then
                                        ctControls.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
                                    ElseIf align_c = "2" Then
                                        ctControls.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                                    Else
                                        ctControls.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
                                    End If
                                End If
                                ' "Transp" leaves the designer's back colour in place. Any other
                                ' value is looked up as a colour name.
                                If color_back <> "Transp" Then
                                    ctControls.BackColor = System.Drawing.Color.FromName(color_back)
                                End If
                                ctControls.ForeColor = System.Drawing.Color.FromName(color_text)
                                ctControls.TabIndex = index_c
                                ToolTip1.IsBalloon = True
                                ' "N" or an empty field means the control gets no tooltip.
                                If texthelp = "N" Or texthelp = "" Then

                                Else
                                    ToolTip1.SetToolTip(ctControls, texthelp)
                                End If
                                ' Only controls that match a file line are made visible. The rest
                                ' keep their designer visibility, and rLbx_2's visibility decides
                                ' whether the next block runs.
                                ctControls.Visible = True
                            End If
                        Loop
                        arhivotext.Close()
                    End Using
                End If
            End If
        Next
        ToolTip1.SetToolTip(Button3, av_48)
        ToolTip1.SetToolTip(Button4, av_49)
        ToolTip1.SetToolTip(Button5, av_51)
        ' Builds the rLbx_2 columns from the lines whose key starts with company + form + "CLV2_",
        ' in file order. Field 2 is the header, field 6 the width and field 10 the alignment code.
        If rLbx_2.Visible Then
            exists = System.IO.File.Exists("C:\CalvaTo\Parametros" & codempresa & ".txt")
            If exists Then
                Using arhivotext As StreamReader = System.IO.File.OpenText("C:\CalvaTo\Parametros" & codempresa & ".txt")
                    LineaLeida = arhivotext.ReadLine
                    Do While (LineaLeida IsNot Nothing)
                        LineaLeida = arhivotext.ReadLine()
                        miArray = Split(LineaLeida, ",")
                        ' Adding 5 to this length covers "CLV2_". For "01" + "CONTACTOS" (11
                        ' characters), the first 16 characters of the key are compared.
                        letras_text = Len(codempresa & nameform)
                        If Mid(miArray(0), 1, letras_text + 5) = codempresa & nameform & "CLV2_" And rLbx_2.Visible = True Then
                            etiqueta = miArray(2)
                            ' arriba is reused here to hold the alignment code and then the
                            ' HorizontalAlignment value.
                            arriba = miArray(10)
                            ' As a number the width picks Columns.Add(text, width, alignment), not
                            ' Columns.Add(key, text, width).
                            ancho = CInt(miArray(6))
                            If arriba = 1 Then
                                arriba = HorizontalAlignment.Left
                            ElseIf arriba = 2 Then
                                arriba = HorizontalAlignment.Center
                            Else
                                arriba = HorizontalAlignment.Right
                            End If
                            rLbx_2.Columns.Add(etiqueta, ancho, arriba)
                        End If
                    Loop
                    arhivotext.Close()
                End Using
            End If
        End If
        ' Data is loaded only after the columns exist, so that each row's sub-items line up with
        ' the headers.
        If nameform = "CONTACTOS" Then
            call_contacts()
        ElseIf nameform = "SIT_ENVIO" Then
            call_sit_env()
        End If
    End Sub
    ''' <summary>
    ''' Loads the client's addresses joined to the city table on the city code. Each row becomes:
    ''' running number, ADRESS, CODE_CITY, CITY, TEL1, TEL2, OBSERV. TB_6_Leave,
    ''' rLbx_2_SelectedIndexChanged and sav_del_places read sub-items 1 to 6 in that order.
    ''' </summary>
    Private Sub call_sit_env()
        On Error GoTo mierror1
        Call conexionppal()
        Sql.CommandText = "Select B2.ADRESS, B2.CODE_CITY, C.CITY, B2.TEL1, B2.TEL2, B2.OBSERV From " & "cr_table2pd" & " B2, " & "cr_table28" & " C Where B2.DOCUMENT = '" & textoSql(codempresa & "_" & code_client) & "' AND B2.COMPANY = '" & textoSql(codempresa) & "' AND C.DOCUMENT = B2.CODE_CITY ORDER BY B2.ADRESS, B2.CODE_CITY ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            Do While recSet.Read
                ' The first column is the 1-based position at the time of adding, for example "3"
                ' for the third row. Saving never stores it.
                Dim LvlItmX As ListViewItem = New ListViewItem(rLbx_2.Items.Count + 1)
                LvlItmX.SubItems.Add(recSet(0))
                LvlItmX.SubItems.Add(recSet(1))
                LvlItmX.SubItems.Add(recSet(2))
                LvlItmX.SubItems.Add(recSet(3))
                LvlItmX.SubItems.Add(recSet(4))
                LvlItmX.SubItems.Add(recSet(5))
                rLbx_2.Items.Add(LvlItmX)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_1.Focus()
        Exit Sub
' The error path releases the reader and the connection and resets the cursor, then reports the
' message. The list keeps whatever rows were added before the failure.
mierror1:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Loads the client's contacts in name order. Sub-items 1 to 6 are NAME, CARGO, MAIL, TEL1,
    ''' TEL2 and OBSERV, which map one-to-one to TB_1 to TB_6.
    ''' </summary>
    Private Sub call_contacts()
        On Error GoTo mierror1
        Call conexionppal()
        Sql.CommandText = "Select B2.NAME, B2.CARGO, B2.MAIL, B2.TEL1, B2.TEL2, B2.OBSERV From " & "cr_table2lc" & " B2 Where B2.DOCUMENT = '" & textoSql(codempresa & "_" & code_client) & "' AND B2.COMPANY = '" & textoSql(codempresa) & "' ORDER BY B2.NAME ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            Do While recSet.Read
                Dim LvlItmX As ListViewItem = New ListViewItem(rLbx_2.Items.Count + 1)
                LvlItmX.SubItems.Add(recSet(0))
                LvlItmX.SubItems.Add(recSet(1))
                LvlItmX.SubItems.Add(recSet(2))
                LvlItmX.SubItems.Add(recSet(3))
                LvlItmX.SubItems.Add(recSet(4))
                LvlItmX.SubItems.Add(recSet(5))
                rLbx_2.Items.Add(LvlItmX)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_1.Focus()
        Exit Sub
mierror1:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub DETALLES_CL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Alt+A saves and Alt+X deletes, but only while their buttons are visible, so hiding a
        ' button through the parameter file also disables its shortcut. F1 opens help and Alt+Q
        ' closes the form.
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            e.SuppressKeyPress = True
            If nameform = "CONTACTOS" Then
                Call sav_contact()
            ElseIf nameform = "SIT_ENVIO" Then
                Call sav_del_places()
            End If
        ElseIf e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then
            Call anular()
        ElseIf e.KeyData = Keys.F1 Then
            Call ayuda()
        ElseIf e.KeyData = (Keys.Alt Or Keys.Q) Then
            Call Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every stored row for the client in the table of the current mode, after a
    ''' confirmation that defaults to No. It refuses when the list is empty, and it closes the form
    ''' after deleting.
    ''' </summary>
    Private Sub anular()
        On Error GoTo mierror
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If nameform = "CONTACTOS" Then
            tabla = "[cr_table2lc]"
        ElseIf nameform = "SIT_ENVIO" Then
            tabla = "[cr_table2pd]"
        End If
        Mensaje = aviso34
        Estilo = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            Call conexionppal()
            Sql.CommandText = "Delete from " & tabla & " WHERE DOCUMENT = '" & textoSql(codempresa & "_" & code_client) & "' AND COMPANY = '" & textoSql(codempresa) & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            recSet.Close()
            datConnection.Close()
            MsgBox(aviso33 & " " & code_client, MsgBoxStyle.Information, "CalvaTo")
            Call Me.Close()
        End If
        Exit Sub
mierror:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Opens the help page through the shell. Any failure to start it only shows a message.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo mierror
        System.Diagnostics.Process.Start("http://www.pos-help.example")
        Exit Sub
mierror:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        If nameform = "CONTACTOS" Then
            Call sav_contact()
        ElseIf nameform = "SIT_ENVIO" Then
            Call sav_del_places()
        End If
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Call anular()
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Call ayuda()
    End Sub
    ''' <summary>
    ''' Enter becomes Tab in TB_1 to TB_6, so focus follows the TabIndex values loaded from the
    ''' file, and Enter in TB_6 reaches TB_6_Leave.
    ''' </summary>
    Private Sub TB_1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TB_1.KeyPress, TB_6.KeyPress, TB_5.KeyPress, TB_4.KeyPress, TB_3.KeyPress, TB_2.KeyPress
        ' Asc of the Enter character is 13, which equals the numeric value of Keys.Enter.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_6_Leave(sender As Object, e As System.EventArgs) Handles TB_6.Leave
        ' Leaving TB_6 with both TB_6 and TB_1 filled, and for addresses a city picked from the
        ' popup, commits the fields to the list. An empty
        ' indexlistv appends a new row; otherwise the selected row is overwritten. Pressing Enter
        ' gets here through the Tab sent by TB_1_KeyPress.
        If TB_6.Text <> "" And TB_1.Text <> "" And (nameform <> "SIT_ENVIO" Or code_city <> "") Then
            If indexlistv = "" Then
                ' A new row is numbered count + 1. After a deletion, this can repeat a number
                ' already shown, which matters only for display.
                Dim LvlItmX As ListViewItem = New ListViewItem(rLbx_2.Items.Count + 1)
                LvlItmX.SubItems.Add(TB_1.Text)
                If nameform = "CONTACTOS" Then
                    LvlItmX.SubItems.Add(TB_2.Text)
                    LvlItmX.SubItems.Add(TB_3.Text)
                    LvlItmX.SubItems.Add(TB_4.Text)
                    LvlItmX.SubItems.Add(TB_5.Text)
                    LvlItmX.SubItems.Add(TB_6.Text)
                ElseIf nameform = "SIT_ENVIO" Then
                    ' For addresses, TB_2 and TB_5 are not used. The order code_city, city name
                    ' (TB_7), TB_3, TB_4, TB_6 matches the CODE_CITY, CITY, TEL1, TEL2, OBSERV
                    ' columns from call_sit_env.
                    LvlItmX.SubItems.Add(code_city)
                    LvlItmX.SubItems.Add(TB_7.Text)
                    LvlItmX.SubItems.Add(TB_3.Text)
                    LvlItmX.SubItems.Add(TB_4.Text)
                    LvlItmX.SubItems.Add(TB_6.Text)
                End If
                rLbx_2.Items.Add(LvlItmX)
                rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                TB_1.Text = ""
                TB_2.Text = ""
                TB_3.Text = ""
                TB_4.Text = ""
                TB_5.Text = ""
                TB_6.Text = ""
                TB_7.Text = ""
                TB_1.Focus()
            Else
                ' If a row was loaded but nothing is selected any more, nothing is written and the
                ' boxes keep their text. The reset below still makes the next commit append.
                If rLbx_2.SelectedItems.Count > 0 Then
                    rLbx_2.SelectedItems.Item(0).SubItems(1).Text = TB_1.Text
                    If nameform = "CONTACTOS" Then
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = TB_2.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = TB_3.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = TB_4.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = TB_5.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = TB_6.Text
                    ElseIf nameform = "SIT_ENVIO" Then
                        rLbx_2.SelectedItems.Item(0).SubItems(2).Text = code_city
                        rLbx_2.SelectedItems.Item(0).SubItems(3).Text = TB_7.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(4).Text = TB_3.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(5).Text = TB_4.Text
                        rLbx_2.SelectedItems.Item(0).SubItems(6).Text = TB_6.Text
                    End If
                    TB_1.Text = ""
                    TB_2.Text = ""
                    TB_3.Text = ""
                    TB_4.Text = ""
                    TB_5.Text = ""
                    TB_6.Text = ""
                    TB_7.Text = ""
                    TB_1.Focus()
                End If
            End If
            indexlistv = ""
        End If
    End Sub
    ''' <summary>
    ''' Enter with text in TB_7 in address mode searches up to 5 cities whose name contains the
    ''' text. Any other key hides the popup.
    ''' </summary>
    Private Sub TB_7_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles TB_7.KeyUp
        If e.KeyCode = Keys.Enter Then
            If TB_7.Text <> "" And e.KeyCode = Keys.Enter And nameform = "SIT_ENVIO" Then
                Call conexionppal()
                If nameform = "SIT_ENVIO" Then
                    ' Each new search starts paging from the first row.
                    fromcontrl = "TB_7" : filaini = 0
                    tabla = "cr_table28"
                    Sql.CommandText = "Select TOP 5 DOCUMENT, CITY from " & tabla & " WHERE CITY LIKE '%" & textoSql(TB_7.Text) & "%' ORDER BY CITY ASC"
                End If
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                If recSet.HasRows Then
                    rrLbx_3.Items.Clear()
                    ' Columns are built only when the popup is first shown, and it is placed under
                    ' TB_7 with the same left edge and width.
                    If rrLbx_3.Visible = False Then
                        rrLbx_3.Columns.Clear()
                        rrLbx_3.Visible = True
                        rrLbx_3.Left = TB_7.Left
                        rrLbx_3.Width = TB_7.Width
                        rrLbx_3.Columns.Add("DOCUMENT ", 50)
                        rrLbx_3.Columns.Add("NOMBRE", 200)

                    End If
                    Do While recSet.Read
                        ' The first column holds the city code (DOCUMENT) and the sub-item holds
                        ' the city name. rrLbx_3_KeyDown reads them in that order.
                        Dim lvlitmx3 = New ListViewItem(recSet(0).ToString)
                        lvlitmx3.SubItems.Add(recSet(1))
                        rrLbx_3.Items.Add(lvlitmx3)
                    Loop
                Else
                    MsgBox(av_84, MsgBoxStyle.OkOnly)
                    rrLbx_3.Visible = False
                End If
                recSet.Close()
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                    rrLbx_3.Focus()
                End If
                datConnection.Close()
            End If
        Else
            rrLbx_3.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Any change to TB_7 clears the code, including changes made in code. This is why the city
    ''' name is always assigned before code_city wherever both are set.
    ''' </summary>
    Private Sub TB_7_TextChanged(sender As Object, e As System.EventArgs) Handles TB_7.TextChanged
        code_city = ""
    End Sub
    ''' <summary>
    ''' Plus pages forward and minus pages back by 5 rows. For example, filaini 0 becomes 5 and
    ''' shows rows 6 to 10, and going below 0 gives an empty window, so the list is cleared.
    ''' </summary>
    Private Sub rrLbx_3_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyUp
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini = filaini + 5
            nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            filaini = filaini - 5
            nexttop()
        End If
    End Sub
    ''' <summary>
    ''' Rows are numbered by city name and the window (filaini, filaini + 5] is kept, so it pages
    ''' the same ordering as the TOP 5 search in TB_7_KeyUp.
    ''' </summary>
    Private Sub nexttop()
        Call conexionppal()
        If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" Then
            Sql.CommandText = "Select DOCUMENT, CITY FROM (Select DOCUMENT, CITY, ROW_NUMBER() OVER (ORDER BY CITY) as row FROM cr_table28 Where CITY LIKE '%" & textoSql(TB_7.Text) & "%') as alias Where row > " & filaini.ToString() & " and row <= " & (filaini + 5).ToString()
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            Do While recSet.Read
                Dim LvlItmX = New ListViewItem(recSet(0).ToString)
                LvlItmX.SubItems.Add(recSet(1))
                If rrLbx_3.Columns.Count > 2 Then
                    LvlItmX.SubItems.Add(recSet(2))  'dir
                    LvlItmX.SubItems.Add(recSet(3))  'tel1
                End If
                rrLbx_3.Items.Add(LvlItmX)
            Loop
        Else
            rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub rrLbx_3_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyDown
        ' Enter copies the selected city name into TB_7 and then its code into code_city, in that
        ' order because of TB_7_TextChanged. The popup closes even when nothing is selected.
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" Then
                    TB_7.Text = rrLbx_3.SelectedItems.Item(0).SubItems(1).Text
                    code_city = rrLbx_3.SelectedItems.Item(0).Text
                End If
            End If
            Call salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected row back into the boxes and records its number in indexlistv, so the next
    ''' commit from TB_6 overwrites this row. When the selection is cleared, nothing changes.
    ''' </summary>
    Private Sub rLbx_2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then
            If nameform = "CONTACTOS" Then
                TB_1.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_2.Text = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                TB_3.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                TB_4.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_5.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            ElseIf nameform = "SIT_ENVIO" Then
                TB_1.Text = rLbx_2.SelectedItems.Item(0).SubItems(1).Text
                TB_7.Text = rLbx_2.SelectedItems.Item(0).SubItems(3).Text
                ' Set after TB_7, whose TextChanged would otherwise clear it.
                code_city = rLbx_2.SelectedItems.Item(0).SubItems(2).Text
                TB_3.Text = rLbx_2.SelectedItems.Item(0).SubItems(4).Text
                TB_4.Text = rLbx_2.SelectedItems.Item(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems.Item(0).SubItems(6).Text
                indexlistv = rLbx_2.SelectedItems.Item(0).Text
            End If
        End If
    End Sub
    Private Sub rLbx_2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                ' Removing a row does not renumber the others. indexlistv is cleared so the next
                ' commit appends instead of overwriting.
                rLbx_2.Items.Remove(rLbx_2.SelectedItems.Item(0))
                indexlistv = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes the city popup, resets paging, and in address mode moves on to TB_3 when it is
    ''' visible.
    ''' </summary>
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        filaini = 0  'siempre q se cierre el pop-up de busqueda la fila inicial es cero
        If nameform = "SIT_ENVIO" And fromcontrl = "TB_7" And TB_3.Visible Then
            TB_3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Compares sub-item 1 (name or address) of every pair of rows, each against the later ones
    ''' only. Option Compare Text makes the comparison ignore case, so "Ana" and "ANA" count as
    ''' duplicates.
    ''' </summary>
    Private Sub verduplicado()
        duplicado = "NO"
        For w6 = 1 To (rLbx_2.Items.Count)
            identico = (rLbx_2.Items.Item(w6 - 1).SubItems(1).Text)
            For W7 = (w6 + 1) To (rLbx_2.Items.Count) 'empieza por los elemntos siguientees para no comparar contra si mismo
                If identico = rLbx_2.Items.Item(W7 - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next W7
        Next w6
    End Sub
    ''' <summary>
    ''' Checks run in this order: duplicates, empty list, then confirmation. The stored addresses
    ''' are then replaced in one transaction: delete all for the client, then insert each row. An
    ''' error rolls back the delete as well, so the stored rows stay as they were.
    ''' </summary>
    Private Sub sav_del_places()
        On Error GoTo mierror
        Call verduplicado()
        ' Nothing until BeginTransaction, so an error before that point makes deshacer skip the
        ' rollback.
        Dim trans As SqlClient.SqlTransaction = Nothing
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If
        Call conexionppal()
        Estilo = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            Dim datascount As Integer
            Me.Cursor = Cursors.WaitCursor
            Sql.CommandText = "Delete from cr_table2pd WHERE DOCUMENT = '" & textoSql(codempresa & "_" & code_client) & "' AND COMPANY = '" & textoSql(codempresa) & "'"
            Sql.Connection = datConnection
            trans = datConnection.BeginTransaction()
            Sql.Transaction = trans
            recSet = Sql.ExecuteReader()
            recSet.Close()
            datascount = (rLbx_2.Items.Count)
            For W3 = 1 To datascount
                ' c1 to c6 come from sub-items 1 to 6. c3, the city name, is not inserted because
                ' it comes from the city table on reload.
                c1 = (rLbx_2.Items.Item(W3 - 1).SubItems(1).Text)
                c2 = (rLbx_2.Items.Item(W3 - 1).SubItems(2).Text)
                c3 = (rLbx_2.Items.Item(W3 - 1).SubItems(3).Text)
                c4 = (rLbx_2.Items.Item(W3 - 1).SubItems(4).Text)
                c5 = (rLbx_2.Items.Item(W3 - 1).SubItems(5).Text)
                c6 = (rLbx_2.Items.Item(W3 - 1).SubItems(6).Text)
                Sql.CommandText = "insert into [cr_table2pd] (DOCUMENT, COMPANY, CODE_CITY, TEL1, TEL2, ADRESS, OBSERV) values('" & textoSql(codempresa & "_" & code_client) & "', '" & textoSql(codempresa) & "', '" & textoSql(c2) & "', '" & textoSql(c4) & "', '" & textoSql(c5) & "', '" & textoSql(c1) & "', '" & textoSql(c6) & "')"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                recSet.Close()
            Next
            trans.Commit()
            Sql.Transaction = Nothing
            datConnection.Close()
            mensajefin = av_112  'grabo satisfactoriamente
            Dim button As MessageBoxButtons = MessageBoxButtons.OK
            MessageBox.Show(mensajefin, "CalvaTo", button, MessageBoxIcon.Information)
            Me.Close()
        Else
            ' On No, the connection opened above is closed and nothing is written.
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
mierror:
        Me.Cursor = Cursors.Default
        If recSet.IsClosed = False Then recSet.Close()
        Call deshacer(trans)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Same sequence as sav_del_places on the contacts table. Sub-items 1 to 6 are inserted as
    ''' NAME, CARGO, MAIL, TEL1, TEL2 and OBSERV.
    ''' </summary>
    Private Sub sav_contact()
        On Error GoTo mierror
        Call verduplicado()
        Dim trans As SqlClient.SqlTransaction = Nothing
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If
        Call conexionppal()
        Estilo = MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            Dim datascount As Integer
            Me.Cursor = Cursors.WaitCursor
            Sql.CommandText = "Delete from cr_table2lc WHERE DOCUMENT = '" & textoSql(codempresa & "_" & code_client) & "' AND COMPANY = '" & textoSql(codempresa) & "'"
            Sql.Connection = datConnection
            trans = datConnection.BeginTransaction()
            Sql.Transaction = trans
            recSet = Sql.ExecuteReader()
            recSet.Close()
            datascount = (rLbx_2.Items.Count)
            For W3 = 1 To datascount
                c1 = (rLbx_2.Items.Item(W3 - 1).SubItems(1).Text)
                c2 = (rLbx_2.Items.Item(W3 - 1).SubItems(2).Text)
                c3 = (rLbx_2.Items.Item(W3 - 1).SubItems(3).Text)
                c4 = (rLbx_2.Items.Item(W3 - 1).SubItems(4).Text)
                c5 = (rLbx_2.Items.Item(W3 - 1).SubItems(5).Text)
                c6 = (rLbx_2.Items.Item(W3 - 1).SubItems(6).Text)
                Sql.CommandText = "insert into [cr_table2lc] (DOCUMENT, COMPANY, NAME, CARGO, MAIL, TEL1, TEL2, OBSERV) values('" & textoSql(codempresa & "_" & code_client) & "', '" & textoSql(codempresa) & "', '" & textoSql(c1) & "', '" & textoSql(c2) & "', '" & textoSql(c3) & "', '" & textoSql(c4) & "', '" & textoSql(c5) & "', '" & textoSql(c6) & "')"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                recSet.Close()
            Next
            trans.Commit()
            Sql.Transaction = Nothing
            datConnection.Close()
            mensajefin = av_112  'grabo satisfactoriamente
            Dim button As MessageBoxButtons = MessageBoxButtons.OK
            MessageBox.Show(mensajefin, "CalvaTo", button, MessageBoxIcon.Information)
            Me.Close()
        Else
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
mierror:
        Me.Cursor = Cursors.Default
        If recSet.IsClosed = False Then recSet.Close()
        Call deshacer(trans)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Any error from the rollback is swallowed so that the caller's cleanup continues. The shared
    ''' command is then detached from the transaction so later commands do not carry it.
    ''' </summary>
    Private Sub deshacer(ByVal trans As SqlClient.SqlTransaction)
        Try
            If trans IsNot Nothing Then trans.Rollback()
        Catch
        End Try
        Sql.Transaction = Nothing
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal. For example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function textoSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function
End Class
