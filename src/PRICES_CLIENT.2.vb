' Edits one client's special price list: stored prices for the client are loaded into rLbx_2, and
' the user adds, changes or deletes rows there before saving them all at once. A product is found
' by typing part of its description in TB_16 and pressing Enter, which shows matches from
' cr_table5 five at a time in rrLbx_3; + and - page through them using filaini and nexttop.
' Picking a match fills TB_9 with a price, and leaving TB_9 appends a row or updates the selected
' one, depending on indexlistv. Every database step shares the Sql command, recSet reader and
' datConnection: it opens the connection through conexionppal and closes it before returning.
' Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Public Class PRICES_CLIENT

    ''' <summary>
    ''' Product code of the row being entered; set by a pick in rrLbx_3 or a selection in rLbx_2 and
    ''' used when TB_9_Leave appends a row.
    ''' </summary>
    Public codeProd As String
    ''' <summary>
    ''' Read by every query but never assigned here, so it must be set before the form loads.
    ''' </summary>
    Public code_client As String
    Public nameform As String
    ''' <summary>
    ''' Empty means the next price entered appends a new row; otherwise it holds the selected row's
    ''' number text and the price updates that row instead.
    ''' </summary>
    Public indexlistv As String

    ''' <summary>
    ''' Per-row scratch values during save: product code and observation.
    ''' </summary>
    Public c1 As String
    Public c2 As String

    ''' <summary>
    ''' Compared with "X" to choose the second price column; under Option Compare Text, "x" matches
    ''' too.
    ''' </summary>
    Public tipo_cliente As String
    Public val5 As Double 'precio estandar
    ''' <summary>
    ''' Holds "SI" or "NO" as set by verduplicado; identico is its scratch value.
    ''' </summary>
    Public duplicado As String
    Public identico As String
    ''' <summary>
    ''' Zero-based row offset for paging search results; a page holds rows filaini+1 to filaini+5.
    ''' </summary>
    Public filaini As Integer
    ''' <summary>
    ''' Save and cancel shortcuts work only while their buttons are visible, so hiding a button also
    ''' disables its key.
    ''' </summary>
    Private Sub PRICES_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = (Keys.Alt Or Keys.A) And Button4.Visible = True Then
            e.SuppressKeyPress = True
            sav_Price_Client()
            Exit Sub
        End If
        If e.KeyData = (Keys.Alt Or Keys.X) And Button3.Visible = True Then ' anular
            anular()
            Exit Sub
        End If
        If e.KeyData = (Keys.F1) Then ' ayuda
            ayuda()
            Exit Sub
        End If
        If e.KeyData = (Keys.Alt Or Keys.Q) Then ' salir
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Sub PRICES_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo Err_
        conexionppal()

        ' SUBSTRING from position 6 drops the first five characters of DOCUMENT; saves write
        ' DOCUMENT as codempresa followed by the product code, so this returns the product code
        ' when the company code is five characters long.
        Sql.CommandText = "Select SUBSTRING(C5.DOCUMENT, 6,15), A5.DESCR, C5.VALOR1, IsNull(C5.OBSERV,'') " + _
                          "From cr_table5 A5, cr_table5det2 C5 Where C5.COMPANY = A5.COMPANY AND A5.DOCUMENT = C5.DOCUMENT " + _
                          "AND C5.CODE_CLIENTE = @cliente AND C5.COMPANY = @company ORDER BY A5.DESCR ASC"
        Sql.Parameters.Clear()
        ' Client rows are keyed as company code, underscore, client code; the save and cancel
        ' deletes build the same key.
        Sql.Parameters.AddWithValue("@cliente", codempresa + "_" + code_client)
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            Do While recSet.Read
                ' Columns are: running row number (1-based), product code, description, price,
                ' observation; the row number text later becomes indexlistv.
                Dim item = New ListViewItem(rLbx_2.Items.Count + 1)
                item.SubItems.Add(recSet(0))
                item.SubItems.Add(recSet(1))
                ' Two decimals, so 12.5 shows as "12.50"; CDbl and the save loop convert this text
                ' back to a number.
                item.SubItems.Add(FormatNumber(recSet(2), 2))
                item.SubItems.Add(recSet(3))
                rLbx_2.Items.Add(item)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_16.Focus()
        Exit Sub
' Any failure in the load closes whatever reader or connection is still open before reporting.
Err_:
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("error " + Err.Description)
    End Sub

    Private Sub TB_9_Leave(sender As Object, e As EventArgs) Handles TB_9.Leave
        If TB_9.Text <> "" Then
            If IsNumeric(TB_9.Text) = False Then
                MessageBox.Show(av_111)
                TB_9.Text = ""
                Exit Sub
            End If
            ' Implicit conversion of already-checked numeric text to Double.
            val5 = TB_9.Text
            ' Example: with three rows and indexlistv empty, a new row numbered 4 is added with
            ' codeProd, the TB_16 description, the price and TB_10's observation.
            If indexlistv = "" Then
                Dim itemin = New ListViewItem(rLbx_2.Items.Count + 1)
                itemin.SubItems.Add(codeProd)
                itemin.SubItems.Add(TB_16.Text)
                itemin.SubItems.Add(FormatNumber(val5, 2))
                itemin.SubItems.Add(TB_10.Text)
                rLbx_2.Items.Add(itemin)
                rLbx_2.Items.Item(rLbx_2.Items.Count - 1).EnsureVisible()
                TB_9.Text = ""
                TB_16.Text = ""
                TB_16.Focus()
            Else
                ' Update mode changes only price and observation; product code and description of
                ' the selected row stay as they were.
                If rLbx_2.SelectedItems.Count > 0 Then
                    rLbx_2.SelectedItems(0).SubItems.Item(3).Text = FormatNumber(val5, 2)
                    rLbx_2.SelectedItems(0).SubItems.Item(4).Text = TB_10.Text
                    TB_9.Text = ""
                    TB_10.Text = ""
                    TB_16.Text = ""
                    TB_16.Focus()
                End If
            End If
            ' Reset so the next entry appends unless another row is selected.
            indexlistv = ""
        End If
    End Sub

    ''' <summary>
    ''' Enter becomes Tab, so focus leaves TB_9 and its Leave handler commits the row.
    ''' </summary>
    Private Sub TB_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_9.KeyPress, TB_10.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_16_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_16.KeyUp
        ' Any key but Enter hides the suggestion list, so typing further closes stale results.
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_16.Text <> "" And e.KeyCode = Keys.Return Then
            conexionppal()
            tabla = "cr_table5"
            ' First page of matches, the first five by description containing the typed text.
            Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,15) AS DOCUMENT, DESCR, VALOR1, VALOR2 from " + tabla + " " +
                            "WHERE COMPANY = @company AND DESCR LIKE '%' + @descr + '%' ORDER BY DESCR ASC"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Parameters.AddWithValue("@descr", TB_16.Text)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                ' Columns are rebuilt only when the list was hidden, so a repeated search while it
                ' is shown keeps its columns.
                If rrLbx_3.Visible = False Then
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_16.Left
                    rrLbx_3.Width = TB_16.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100) 'cods
                    rrLbx_3.Columns.Add("NOMBRE", 450)    'nombre
                    rrLbx_3.Columns.Add("PRECIO1", 100)    'precio 1
                    rrLbx_3.Columns.Add("PRECIO2", 100)    'precio 2
                End If

                Do While recSet.Read
                    Dim itemin = New ListViewItem(recSet(0).ToString)
                    itemin.SubItems.Add(recSet(1))
                    itemin.SubItems.Add(recSet(2))
                    itemin.SubItems.Add(recSet(3))
                    rrLbx_3.Items.Add(itemin)
                Loop
            Else
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If

            recSet.Close()
            ' Reached only after Enter, so focus always moves into the result list.
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                rrLbx_3.Focus()
            End If

            datConnection.Close()
        End If
    End Sub

    Private Sub nexttop()
        conexionppal()
        ' ROW_NUMBER over description order gives the page window; with filaini = 5 it returns
        ' rows 6 to 10 of the same search the first page used.
        Sql.CommandText = "Select DOCUMENT, DESCR, VALOR1, VALOR2 FROM (Select SUBSTRING(DOCUMENT,6,15) DOCUMENT, DESCR, VALOR1, VALOR2, " + _
                          "ROW_NUMBER() OVER (ORDER BY DESCR) as row FROM cr_table5 Where COMPANY = @company " + _
                          "AND DESCR LIKE '%' + @descr + '%') as alias Where row > " + filaini.ToString + " and row <= " + (filaini + 5).ToString
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@company", codempresa)
        Sql.Parameters.AddWithValue("@descr", TB_16.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            rrLbx_3.Items.Clear()
            Do While recSet.Read
                Dim Item = New ListViewItem(recSet(0).ToString)
                Item.SubItems.Add(recSet(1))
                ' Price columns are filled only when the list has its four columns.
                If rrLbx_3.Columns.Count > 2 Then
                    Item.SubItems.Add(recSet(2))
                    Item.SubItems.Add(recSet(3))
                End If
                rrLbx_3.Items.Add(Item)
            Loop

        Else
            ' A page past the end shows an empty list; filaini keeps its value, so the opposite
            ' key steps back.
            rrLbx_3.Items.Clear()

        End If
        recSet.Close()
        datConnection.Close()

    End Sub
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        ' Both the main-keyboard and keypad plus and minus keys move one page of five.
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini = filaini + 5
            nexttop()
            Exit Sub
        End If
        If e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            filaini = filaini - 5
            nexttop()
            Exit Sub
        End If
    End Sub
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then

                codeProd = rrLbx_3.SelectedItems(0).Text
                TB_16.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ' Example: a client type of "X" takes PRECIO2 from the fourth column; any other
                ' type takes PRECIO1.
                If tipo_cliente = "X" Then
                    TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(3).Text
                Else
                    TB_9.Text = rrLbx_3.SelectedItems(0).SubItems(2).Text
                End If
            End If
            ' Runs even when nothing is selected, closing the list.
            salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' Closing the list resets paging so the next search starts at the first page; focus goes to
    ''' TB_9 so the price can be checked before it is committed on leaving.
    ''' </summary>
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        filaini = 0
        TB_9.Focus()
    End Sub
    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        ' The row leaves only the screen list; the database changes on save.
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
            End If
        End If
    End Sub
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then

            ' Loading a row into the editors and setting indexlistv switches TB_9_Leave into
            ' update mode for this row.
            codeProd = rLbx_2.SelectedItems(0).SubItems(1).Text
            TB_16.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
            val5 = CDbl(rLbx_2.SelectedItems(0).SubItems(3).Text)
            TB_9.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
            TB_10.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
            indexlistv = rLbx_2.SelectedItems(0).Text
        End If
    End Sub
    Private Sub sav_Price_Client()
        On Error GoTo Err_
        ' Runs before the empty check; with no rows it leaves "NO".
        verduplicado()

        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If
        conexionppal()
        ' The default button is No, so pressing Enter on the prompt does not save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Mensaje = aviso14 : Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor

            ' All stored rows for the client are deleted first, then each list row is inserted, so
            ' the database ends up matching the list exactly.
            Sql.CommandText = "Delete from cr_table5det2 WHERE CODE_CLIENTE = @cliente AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@cliente", codempresa + "_" + code_client)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            Sql.Parameters.Clear()

            For XX As Integer = 1 To rLbx_2.Items.Count
                c1 = rLbx_2.Items.Item(XX - 1).SubItems(1).Text
                val5 = rLbx_2.Items.Item(XX - 1).SubItems(3).Text
                c2 = rLbx_2.Items.Item(XX - 1).SubItems(4).Text
                Sql.CommandText = "insert into [cr_table5det2] (DOCUMENT, CODE_CLIENTE, COMPANY, VALOR1, OBSERV) values(@document, " + _
                                "@cliente, @company, @valor, @observ)"
                Sql.Parameters.Clear()
                ' DOCUMENT is stored with the company code in front, which the SUBSTRING in the
                ' load query removes again.
                Sql.Parameters.AddWithValue("@document", codempresa + c1)
                Sql.Parameters.AddWithValue("@cliente", codempresa + "_" + code_client)
                Sql.Parameters.AddWithValue("@company", codempresa)
                Sql.Parameters.AddWithValue("@valor", val5)
                Sql.Parameters.AddWithValue("@observ", c2)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
                Sql.Parameters.Clear()
            Next

            datConnection.Close()
            mensajefin = av_112
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The form closes after a successful save; declining the prompt only closes the
            ' connection.
            Me.Close()
        Else
            datConnection.Close()
        End If
        Cursor = Cursors.Default
        Exit Sub
Err_:
        Cursor = Cursors.Default
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " + Err.Description)
    End Sub
    ''' <summary>
    ''' Compares every pair of rows by product code without stopping at the first match; thanks to
    ''' Option Compare Text, "ab12" and "AB12" count as duplicates.
    ''' </summary>
    Private Sub verduplicado()
        duplicado = "NO"
        For i As Integer = 1 To rLbx_2.Items.Count
            identico = rLbx_2.Items.Item(i - 1).SubItems(1).Text
            For j As Integer = (i + 1) To rLbx_2.Items.Count
                If identico = rLbx_2.Items.Item(j - 1).SubItems(1).Text Then
                    duplicado = "SI"
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Deletes every stored price for the client after confirmation; it refuses when the screen
    ''' list is empty.
    ''' </summary>
    Private Sub anular()
        On Error GoTo Err_
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        tabla = "[cr_table5det2]"
        Mensaje = aviso34 : Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            conexionppal()
            Sql.CommandText = "Delete from " + tabla + " WHERE CODE_CLIENTE = @cliente AND COMPANY = @company"
            Sql.Parameters.Clear()
            Sql.Parameters.AddWithValue("@cliente", codempresa + "_" + code_client)
            Sql.Parameters.AddWithValue("@company", codempresa)
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Close()
            Sql.Parameters.Clear()
            datConnection.Close()
            MsgBox(aviso33 + " " + code_client, MsgBoxStyle.Information, "CalvaTo")
            Me.Close()
        End If
        Exit Sub
Err_:
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " + Err.Description)

    End Sub
    ''' <summary>
    ''' Opens the help page through Explorer; if the shell call fails, the handler shows a message
    ''' instead.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo Err_
        Shell("explorer " + "http://www.pos-ayuda.example")
        Exit Sub
Err_:   MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    ''' <summary>
    ''' The buttons call the same methods as the Alt+A, Alt+X and F1 shortcuts.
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
