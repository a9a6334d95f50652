' Edits one client's special prices. On load, the client's saved rows from cr_table5det2, joined
' to cr_table5 for the description, fill rLbx_2. Typing in TB_16 and pressing Enter lists matching
' products in rrLbx_3, five at a time. Picking one fills TB_16 and TB_9, and leaving TB_9 adds or
' updates a row in rLbx_2. Saving replaces every stored row for the client with the list in one
' transaction, while anular deletes them all. The form fields codeProd, indexlistv, val5 and
' filaini carry state between these handlers, and Option Compare Text makes every "=" string test
' here case-insensitive.
Option Compare Text

Public Class PRICES_CLIENT
    ''' <summary>
    ''' Product code of the row being built or edited, set from a search pick or a selected rLbx_2
    ''' row and written into new rows.
    ''' </summary>
    Public codeProd$
    Public code_client$
    Public nameform$
    ''' <summary>
    ''' Empty means TB_9 adds a new row. A row number, copied from a selected rLbx_2 item, means
    ''' TB_9 edits that selected row instead.
    ''' </summary>
    Public indexlistv As String
    Public c1$
    Public c2$
    ''' <summary>
    ''' "X" makes a search pick take the second price column (VALOR2); any other value takes VALOR1.
    ''' </summary>
    Public tipo_cliente$
    Public val5#
    ''' <summary>
    ''' Set by verduplicado to "SI" or "NO"; sav_Price_Client refuses to save on "SI".
    ''' </summary>
    Public duplicado As String
    Public identico As String
    ''' <summary>
    ''' Offset of the current five-row search page. For example, 5 shows rows 6 to 10; it is never
    ''' allowed to go below 0.
    ''' </summary>
    Public filaini%

    Private Sub PRICES_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Save and delete shortcuts only work while their buttons are visible, so hiding a button
        ' also disables its key.
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            e.SuppressKeyPress = True
            sav_Price_Client()
        ElseIf e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then
            Call anular()
        ElseIf e.KeyData = (Keys.F1) Then
            Call ayuda()
        ElseIf e.KeyData = (Keys.Alt Or Keys.Q) Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Rows come back as document code without its first five characters, description, price and
    ''' observation (null becomes empty). Each becomes an rLbx_2 item with columns: row number,
    ''' code, description, price with two decimals, observation.
    ''' </summary>
    Private Sub PRICES_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Call conexionppal()
        Sql.CommandText = "Select SUBSTRING(C5.DOCUMENT, 6, LEN(C5.DOCUMENT)), A5.DESCR, C5.VALOR1, IsNull(C5.OBSERV,'') From cr_table5 A5, cr_table5det2 C5 Where C5.COMPANY = A5.COMPANY AND A5.DOCUMENT = C5.DOCUMENT AND C5.CODE_CLIENTE = @cliente AND C5.COMPANY = @empresa ORDER BY A5.DESCR ASC"
        Sql.Parameters.Clear()
        ' Stored client keys are the company code, an underscore and the client code; save and
        ' delete build the same key.
        Sql.Parameters.AddWithValue("@cliente", codempresa & "_" & code_client)
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            Do While recSet.Read
                Dim lvi As New ListViewItem(rLbx_2.Items.Count + 1)
                lvi.SubItems.Add(recSet.Item(0))
                lvi.SubItems.Add(recSet.Item(1))
                lvi.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                lvi.SubItems.Add(recSet.Item(3))
                rLbx_2.Items.Add(lvi)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_16.Focus()
        Exit Sub
' On any failure the reader and connection are closed if still open, so later queries can reuse
' them.
L0:     If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub TB_9_Leave(sender As Object, e As EventArgs) Handles TB_9.Leave
        If TB_9.Text <> "" Then
            If IsNumeric(TB_9.Text) Then
                ' IsNumeric has already accepted the text, so this implicit conversion to Double
                ' is expected to succeed.
                val5# = TB_9.Text
                ' A new row is numbered Count+1 when added; rows are not renumbered after a
                ' delete. Example: an entry of "12.5" shows as "12.50" in the current number
                ' format.
                If indexlistv = "" Then
                    Dim lv As New ListViewItem(rLbx_2.Items.Count + 1)
                    lv.SubItems.Add(codeProd)
                    lv.SubItems.Add(TB_16.Text)
                    lv.SubItems.Add(FormatNumber(val5#, 2))
                    lv.SubItems.Add(TB_10.Text)
                    rLbx_2.Items.Add(lv)
                    rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                    TB_9.Text = ""
                    TB_10.Text = ""
                    TB_16.Text = ""
                    TB_16.Focus()
                Else
                    ' In edit mode only the price and observation cells change; the code and
                    ' description of the selected row stay as they were.
                    If rLbx_2.SelectedItems.Count > 0 Then
                        rLbx_2.SelectedItems(0).SubItems(3).Text = FormatNumber(val5#, 2)
                        rLbx_2.SelectedItems(0).SubItems(4).Text = TB_10.Text
                        TB_9.Text = ""
                        TB_10.Text = ""
                        TB_16.Text = ""
                        TB_16.Focus()
                    End If
                End If
                ' Cleared after either path, so the next entry is treated as new unless a row is
                ' selected again.
                indexlistv = ""
            Else
                MessageBox.Show(av_111)
                TB_9.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns Enter into Tab for TB_9 and TB_10, so pressing Enter in TB_9 leaves the field and
    ''' fires TB_9_Leave, which commits the row.
    ''' </summary>
    Private Sub TB_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_9.KeyPress, TB_10.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Enter runs a substring search on the description and shows the first page (TOP 5, like
    ''' filaini = 0). Any other key hides the results list.
    ''' </summary>
    Private Sub TB_16_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_16.KeyUp
        If e.KeyCode = Keys.Enter Then
            If TB_16.Text <> "" And e.KeyCode = Keys.Enter Then
                Call conexionppal()
                tabla = "cr_table5"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,15) AS DOCUMENT, DESCR, VALOR1, VALOR2 from " & tabla & " WHERE COMPANY = @empresa AND DESCR LIKE @buscar ORDER BY DESCR ASC"
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@buscar", "%" & TB_16.Text & "%")
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    rrLbx_3.Items.Clear()
                    ' Columns and placement are set up only when the list appears, not on every
                    ' search, so repeated searches keep the same layout.
                    If Not rrLbx_3.Visible Then
                        rrLbx_3.Columns.Clear()
                        rrLbx_3.Visible = True
                        rrLbx_3.Left = TB_16.Left
                        rrLbx_3.Width = TB_16.Width
                        rrLbx_3.Columns.Add("DOCUMENT ", 100)
                        rrLbx_3.Columns.Add("NOMBRE", 450)
                        rrLbx_3.Columns.Add("PRECIO1", 100)
                        rrLbx_3.Columns.Add("PRECIO2", 100)
                    End If
                    Do While recSet.Read
                        ' Item layout: Text is the document code, then description, VALOR1,
                        ' VALOR2. rrLbx_3_KeyDown reads the prices from these positions.
                        Dim lvitem As New ListViewItem(recSet.Item(0).ToString)
                        lvitem.SubItems.Add(recSet.Item(1))
                        lvitem.SubItems.Add(recSet.Item(2))
                        lvitem.SubItems.Add(recSet.Item(3))
                        rrLbx_3.Items.Add(lvitem)
                    Loop
                Else
                    MsgBox(av_84)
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
    Private Sub nexttop()
        Call conexionppal()
        ' ROW_NUMBER over the description order selects rows filaini+1 to filaini+5 with the same
        ' filter as the first search. An empty page clears the list instead of keeping the old
        ' one.
        Sql.CommandText = "Select DOCUMENT, DESCR, VALOR1, VALOR2 FROM (Select SUBSTRING(DOCUMENT,6,15) DOCUMENT, DESCR, VALOR1, VALOR2, ROW_NUMBER() OVER (ORDER BY DESCR) as row FROM cr_table5 Where COMPANY = @empresa AND DESCR LIKE @buscar) as alias Where row > " & filaini.ToString & " and row <= " & (filaini + 5).ToString
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        Sql.Parameters.AddWithValue("@buscar", "%" & TB_16.Text & "%")
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            Do While recSet.Read
                Dim lvitem As New ListViewItem(recSet.Item(0).ToString)
                lvitem.SubItems.Add(recSet.Item(1))
                ' Price cells are added only when the result columns exist, so item shape follows
                ' the column count.
                If rrLbx_3.Columns.Count > 2 Then
                    lvitem.SubItems.Add(recSet.Item(2))
                    lvitem.SubItems.Add(recSet.Item(3))
                End If
                rrLbx_3.Items.Add(lvitem)
            Loop
        Else
            rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
    End Sub
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        ' Plus moves forward with no upper bound. Past the last match the list comes up empty, and
        ' minus brings earlier pages back.
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini = filaini + 5
            Call nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            ' The guard keeps filaini at 0 or above, so minus on the first page does nothing.
            If filaini >= 5 Then
                filaini = filaini - 5
                Call nexttop()
            End If
        End If
    End Sub
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                codeProd = rrLbx_3.SelectedItems(0).Text
                TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ' Copies the chosen product into the entry fields and picks the price column by
                ' client type. The row itself is only added when TB_9 is left.
                If tipo_cliente = "X" Then
                    TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                Else
                    TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                End If
            End If
            Call salirlistview3()
        End If
    End Sub
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        ' Resets paging so the next search starts from the first page.
        filaini = 0
        TB_9.Focus()
    End Sub
    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                ' Removes the row from the grid only; the database changes only when the list is
                ' saved.
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected row into the entry fields and records its number in indexlistv, so the
    ''' next TB_9_Leave updates this row instead of adding one.
    ''' </summary>
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then
            codeProd = rLbx_2.SelectedItems(0).SubItems(1).Text
            TB_16.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
            val5# = rLbx_2.SelectedItems(0).SubItems(3).Text
            TB_9.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
            TB_10.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
            indexlistv = rLbx_2.SelectedItems(0).Text
        End If
    End Sub
    ''' <summary>
    ''' Saving replaces the whole stored list. Inside one transaction it deletes all of the client's
    ''' rows, then inserts one row per rLbx_2 item. Any error jumps to L0, which rolls back, so the
    ''' previous list survives a failed save.
    ''' </summary>
    Private Sub sav_Price_Client()
        Dim trans As System.Data.Common.DbTransaction = Nothing
        On Error GoTo L0
        verduplicado()
        ' An empty list or repeated product codes stop the save before the database is touched.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If

        Call conexionppal()
        'fijar los mensajes de Grabar
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 'Define los botones.
        Mensaje = aviso14 ' Define el mensaje.
        Título = aviso13 ' Define el título.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor
            trans = datConnection.BeginTransaction()
            Sql.Transaction = trans
            Sql.CommandText = "Delete from cr_table5det2 WHERE CODE_CLIENTE = @cliente AND COMPANY = @empresa"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@cliente", codempresa & "_" & code_client)
            Sql.Parameters.AddWithValue("@empresa", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            ' Each reader is closed before the next command reuses the same connection.
            recSet.Close()
            For g1% = 1 To rLbx_2.Items.Count
                c1$ = rLbx_2.Items(g1% - 1).SubItems(1).Text
                ' The price is read back from its formatted cell text, for example "1,234.50", and
                ' converted to Double.
                val5# = rLbx_2.Items(g1% - 1).SubItems(3).Text
                c2$ = rLbx_2.Items(g1% - 1).SubItems(4).Text
                Sql.CommandText = "insert into [cr_table5det2] (DOCUMENT, CODE_CLIENTE, COMPANY, VALOR1, OBSERV) values(@documento, @cliente, @empresa, @valor, @observ)"
                Sql.Parameters.Clear()
                ' The company code is put back in front of the displayed code. This reverses the
                ' SUBSTRING(…, 6) used on load only when the company code is five characters long.
                Sql.Parameters.AddWithValue("@documento", codempresa & c1$)
                Sql.Parameters.AddWithValue("@cliente", codempresa & "_" & code_client)
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@valor", val5#)
                Sql.Parameters.AddWithValue("@observ", c2$)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
            Next
            trans.Commit()
            Sql.Transaction = Nothing
            trans = Nothing
            datConnection.Close()
            mensajefin = av_112
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Else
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Exit Sub
L0:     Cursor = Cursors.Default
        If recSet.IsClosed = False Then recSet.Close()
        If trans IsNot Nothing Then
            trans.Rollback()
            Sql.Transaction = Nothing
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Compares each row's product code with every later row. The flag stays "SI" once any pair
    ''' matches, and with Option Compare Text "ab1" and "AB1" count as the same. For example, codes
    ''' A, B, a give "SI".
    ''' </summary>
    Private Sub verduplicado()
        duplicado = "NO"
        For v1% = 1 To rLbx_2.Items.Count
            identico = rLbx_2.Items(v1% - 1).SubItems(1).Text
            For v2% = (v1% + 1) To rLbx_2.Items.Count
                If identico = rLbx_2.Items(v2% - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Deletes every stored price for the client, after a confirmation whose default is No, then
    ''' closes the form. It runs only while the grid has at least one row, even though it acts on
    ''' the database rows.
    ''' </summary>
    Private Sub anular()
        On Error GoTo L0
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        tabla = "[cr_table5det2]"
        Mensaje = aviso34 ' Define el mensaje.
        'fijar los mensajes de ELIMINAR
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 'Define los botones.
        Título = aviso23 ' Define el título.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Call conexionppal()
            Sql.CommandText = "Delete from " & tabla & " WHERE CODE_CLIENTE = @cliente AND COMPANY = @empresa"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@cliente", codempresa & "_" & code_client)
            Sql.Parameters.AddWithValue("@empresa", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            recSet.Close()
            datConnection.Close()
            MsgBox(aviso33 & " " & code_client, MsgBoxStyle.Information, "CalvaTo")
            Me.Close()
        End If
        Exit Sub
L0:     If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Opens the help page with the system's default handler; any failure to start it only shows a
    ''' message.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo L0
        System.Diagnostics.Process.Start("http://www.soporte-pos.example")
        Exit Sub
L0:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' The button, Alt+A and Alt+X all go through the same save and delete routines.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        sav_Price_Client()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        anular()
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ayuda()
    End Sub
End Class
