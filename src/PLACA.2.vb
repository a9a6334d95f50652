' Runs a point-of-sale screen where a code typed into TB_1 is looked up and turned into either a
' new order or an invoice, then printed as a ticket. Load fills the CB_39 list and the tax rate.
' Leaving TB_1 runs spProcedimiento119, whose first column picks the path: sav_opti_pedido when it
' is 0, otherwise sav_opti_factura with the amounts read back. Both save paths ask for
' confirmation, call imp, and clear the form. Each PrintPage queries the database again and draws
' the matching layout. Option Compare Text makes every string test below case-insensitive, so "S",
' "factura" and "13S" also match lower-case data.
Option Compare Text
Public Class PLACA
    Public nameform As String
    ''' <summary>
    ''' Route and codes carried from the TB_1 lookup into the save routines; se_factura_O_ped holds
    ''' "S", "P" or "" and imprime_ped_fact tells PrintPage which ticket layout to draw.
    ''' </summary>
    Public cliente_cod, pto_cod, se_factura_O_ped, imprime_ped_fact As String
    Public val_total As Double
    Public precio_ind As Double
    Public pedido_nume As Integer
    Public anchopapel As Integer
    Public altopapel As Integer
    ''' <summary>
    ''' Fonts reused across print calls; each is replaced through nuevaFuente so only one live
    ''' instance per field exists at a time.
    ''' </summary>
    Public pFont, pFont2, pFont0 As Font
    ''' <summary>
    ''' Scratch rectangle and its coordinates, overwritten before every block drawn in PrintPage.
    ''' </summary>
    Public R As Rectangle
    Public TextWidht, TextHeight, PictWidth, PictHeight As Integer
    Public izq, arr, ancho, alto, arr2 As Integer
    Public angulo, let1 As Integer
    Public tipoletra As String
    Public conCuadro As String
    Public formato_texto As String
    Public alineado As String
    ''' <summary>
    ''' Guard for CB_39_SelectedIndexChanged: the handler only queries when this is already True.
    ''' </summary>
    Public cargados As Boolean
    Private Sub PLACA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CB_39.Items.Clear()
        conexionppal()
        ' Rows come back in SEL order, and each row overwrites CB_39.Text and porc_iva. The combo
        ' therefore ends on the last row, with that row's rate.
        Sql.CommandText = "  select TIP_CONS,[IVA] FROM [cr_table30] WHERE COMPANY =  @camp1 ORDER BY SEL ASC"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader is open, because the shared Sql command is
        ' reused by every query in this form and leftover parameters would be sent again.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_39.Items.Clear()
            While recSet.Read
                CB_39.Items.Add(recSet.Item(0))
                CB_39.Text = recSet.Item(0)
                porc_iva = recSet.Item(1)
            End While
        End If
        recSet.Close()
        datConnection.Close()
        TB_1.Focus()
    End Sub
    Private Sub PLACA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Alt Or Keys.X
                If Button3.Visible Then
                End If
            Case Keys.F1
            ' Empty cases consume these key combinations without any action.
            Case Keys.Alt Or Keys.Space Or Keys.MButton Or Keys.ShiftKey
            Case Keys.Alt Or Keys.I
                If Button10.Visible Then
                End If
            Case Keys.Alt Or Keys.L
                ' SuppressKeyPress stops the L from also reaching the focused text box.
                e.SuppressKeyPress = True
                Call limpiar()
            Case Keys.Alt Or Keys.Q
                Me.Close()
        End Select
    End Sub
    Private Sub TB_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_1.KeyPress
        ' Enter is turned into Tab, so moving to the next control fires TB_1_Leave, which does the
        ' lookup and save.
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub TB_1_Leave(sender As Object, e As EventArgs) Handles TB_1.Leave
        On Error GoTo control
        se_factura_O_ped = ""
        ' Codes of 0 to 2 characters skip the lookup; se_factura_O_ped stays "" and nothing is
        ' saved.
        If TB_1.Text <> "" And TB_1.Text.Length > 2 Then
            Call conexionppal()
            Sql.CommandText = "EXEC [spProcedimiento119] @camp1, @camp2"

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' Column 0 decides the route: 0 means no existing record and a new order is
                ' created; any other value is kept as the order number for the invoice.
                pedido_nume = recSet(0)
                If pedido_nume = 0 Then
                    se_factura_O_ped = "P"
                Else
                    ' Columns 5, 6, 7, 2 and 8 feed the invoice: total, point code, client code,
                    ' unit price and the value shown in TB_10.
                    val_total = recSet(5)
                    Lb_15.Text = FormatNumber(val_total, 2)
                    pto_cod = recSet.Item(6)
                    cliente_cod = recSet.Item(7)
                    precio_ind = recSet(2)
                    se_factura_O_ped = "S"
                    TB_10.Text = recSet(8)
                End If

            End If
            recSet.Close()
            datConnection.Close()
        End If
        ' The flag is reset before the save call so a later Leave starts from an empty route. When
        ' the procedure returned no row, neither branch runs.
        If se_factura_O_ped = "S" Then
            se_factura_O_ped = ""
            Call sav_opti_factura()
        Else
            If se_factura_O_ped = "P" Then
                se_factura_O_ped = ""
                ' The last character picks the point code. For "ABC123" the final "3" is numeric,
                ' giving codempresa & "0"; for "ABC12X" it gives codempresa & "1".
                If IsNumeric(Mid(TB_1.Text, Len(TB_1.Text), 1)) Then
                    pto_cod = codempresa & "0"
                Else
                    pto_cod = codempresa & "1"
                End If
                cliente_cod = "1"
                Call sav_opti_pedido()
            End If
        End If
        Exit Sub
control:
        ' Error path: clears parameters, then closes the reader and connection only when they are
        ' open, so the shared objects are usable on the next call.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("Error " + Err.Description)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call limpiar()
    End Sub
    Private Sub CB_39_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_39.SelectedIndexChanged
        ' cargados is dropped while the query runs, so a change raised during the update does not
        ' start a second query; it is put back to True at the end.
        If CB_39.Text <> "" And cargados Then
            cargados = False
            conexionppal()
            Sql.CommandText = "  select [IVA],[#COPIAS] FROM [cr_table30] WHERE COMPANY =  @camp1 and TIP_CONS = @camp2 ORDER BY SEL ASC"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                ' With several matching rows the last one wins for both porc_iva and copias, the
                ' copy count imp loops on.
                While recSet.Read
                    porc_iva = recSet.Item(0)
                    copias = recSet.Item(1)
                End While
            End If
            recSet.Close()
            datConnection.Close()
            cargados = True
        End If
    End Sub
    Private Sub sav_opti_pedido()
        'GUARDAR
        On Error GoTo controlerrores
        ' The length test reads MaxLength, the box's limit, not the typed length that TB_1_Leave
        ' checks.
        If TB_1.Text <> "" And TB_1.MaxLength > 2 Then
            Estilo = vbYesNo + vbQuestion + vbDefaultButton1
            Mensaje = aviso14
            Título = aviso13
            ' Nothing is saved unless the user answers Yes.
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                '/// grabar maestro
                Call conexionppal()
                ' EXEC passes arguments by position in this text, so the procedure receives
                ' @campFinal before @camp14. The Add calls below bind by name, so their order does
                ' not matter.
                Sql.CommandText = "EXEC [spProcedimiento67TEMP3] @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp12, @camp13, @campFinal, @camp14, @camp15, @camp16"

                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_10.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                ' Mid keeps the first two characters of usuario, or fewer if it is shorter.
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = cliente_cod
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = ""
                ' Builds one comma-separated list: "1S", then the point code, fixed zeros and
                ' ones, today's date as yyyy/MM/dd, an empty item and "2SFT1". With pto_cod "E10"
                ' it starts "1SE10,0,0,0,0,0,1,0,".
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1S" & pto_cod & ",0,0,0,0,0,1,0," & Format(Date.Today, "yyyy/MM/dd") & ",,0,2SFT1"
                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(Date.Today, "yyyy/MM/dd")
                Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = porc_iva.ToString

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ' The first column of the procedure's result is appended to the saved-number
                    ' message.
                    mensajefin = "guardado el número " + recSet.Item(0)
                End If
                recSet.Close()
                datConnection.Close()
                ' With pregunta_imp equal to "P_I" the user chooses whether to print. Any other
                ' value prints straight away. The form is cleared in both cases.
                If pregunta_imp = "P_I" Then
                    Mensaje = aviso27
                    Estilo = vbApplicationModal + vbYesNo + vbQuestion + vbDefaultButton2
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        imprime_ped_fact = "PEDIDO"
                        Call imp()
                    End If
                Else
                    imprime_ped_fact = "PEDIDO"
                    Call imp()
                End If
                Call limpiar()
            End If
        End If
        Exit Sub
controlerrores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("Error " + Err.Description)
    End Sub
    Private Sub sav_opti_factura()
        On Error GoTo controlerrores
        If TB_1.Text <> "" And TB_1.MaxLength > 2 Then
            Estilo = vbYesNo + vbQuestion + vbDefaultButton1
            Mensaje = aviso14
            Título = aviso13
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                Call conexionppal()
                Sql.CommandText = "EXEC [spProcedimiento52TEMP] @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp12, @camp13, @camp14, @camp15, @camp16, @campFinal"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                ' val_total is a Double sent through a VarChar parameter, so its text form reaches
                ' the procedure.
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = val_total
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_10.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = "Caja.Gral"
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = cliente_cod
                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(Date.Today, "yyyy/MM/dd")
                Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = porc_iva
                Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = "0"
                ' Comma list mixing the lookup values: for pto_cod "E10", price 2500, order 37 and
                ' code "ABC123" it gives "1SE10,2500,1,37,,ABC123,0,2SFT1". ToString uses the
                ' current culture, so the decimal separator of a fractional price follows the
                ' machine settings.
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1S" & pto_cod & "," & precio_ind.ToString & ",1," & pedido_nume.ToString & ",," & TB_1.Text & ",0,2SFT1"

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ' Same saved-number message as the order path, taken from column 0 of the
                    ' procedure's result.
                    mensajefin = "guardado el número " + recSet.Item(0)
                End If
                recSet.Close()
                datConnection.Close()
                ' Same print decision as the order path, but "factura" selects the invoice layout
                ' in PrintPage.
                If pregunta_imp = "P_I" Then
                    Mensaje = aviso27
                    Estilo = vbApplicationModal + vbYesNo + vbQuestion + vbDefaultButton2
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        imprime_ped_fact = "factura"
                        Call imp()
                    End If
                Else
                    imprime_ped_fact = "factura"
                    Call imp()
                End If
                Call limpiar()
            End If
        End If
        Exit Sub
controlerrores:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        MsgBox("Error " + Err.Description)
    End Sub
    Private Sub imp()
        Try
            Dim pagesetup As New Printing.PageSettings()
            ' Paper settings come from the page setup dialog, so a size picked there reaches every
            ' PrintPage call.
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
            Dim conta As Integer = 0
            If TextBox52.Text = "" Then
prinnet:
                ' Each Print call raises PrintPage once and produces one ticket. copias comes from
                ' the CB_39 change handler. When copias is 0 the loop body never runs.
                While conta <> copias
                    PrintDocument1.Print()
                    conta += 1
                End While
            Else
                ' When TextBox52 holds text, printing needs the "13S" code inside permisos plus a
                ' Yes answer. Otherwise nothing is printed.
                If InStr(1, permisos, "13S") > 0 Then
                    Mensaje = av_139
                    Estilo = vbApplicationModal + vbYesNo + vbQuestion + vbDefaultButton2
                    Título = av_140
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        ' Jumps back into the copy loop, with conta still 0, so the full number of
                        ' copies is printed.
                        GoTo prinnet
                    End If
                End If
            End If
        Catch ex As Exception
            ' PrintPage opens its own reader and connection, so an exception during Print can
            ' leave them open; they are closed here before the message.
            If recSet.IsClosed = False Then recSet.Close()
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            MsgBox("Printing Operation Failed" + vbCrLf + ex.Message)
        End Try
    End Sub
    Private Sub limpiar()
        ' Clears the code, the TB_10 field and the display labels, then returns focus to TB_1 for
        ' the next entry.
        TB_1.Text = ""
        TB_10.Text = ""
        Lb_13.Text = ""
        Lb_15.Text = ""
        Lb_18.Text = ""
        TB_1.Focus()
    End Sub
    ''' <summary>
    ''' Disposes the previous font before returning a new one, so each assignment of the form pFont
    ''' = nuevaFuente(pFont, ...) replaces rather than leaks the old Font. A Nothing argument is
    ''' accepted for the first call.
    ''' </summary>
    Private Function nuevaFuente(anterior As Font, familia As String, tamano As Single, estilo As FontStyle) As Font
        If anterior IsNot Nothing Then anterior.Dispose()
        Return New Font(familia, tamano, estilo)
    End Function
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Inicializo las medidas de mi papel
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height
        Dim orillas As StringFormat
        orillas = New StringFormat()

        ' The ticket data is queried again for TB_1.Text on every page, so every copy shows what
        ' the database holds at print time.
        Call conexionppal()
        If imprime_ped_fact = "factura" Then
            ' The invoice layout reads spProcedimiento120; the order layout below reads
            ' spProcedimiento121.
            Sql.CommandText = "[spProcedimiento120] @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Without a row nothing is drawn, but the reader and connection are still closed at
            ' the end and a blank page is still produced.
            If recSet.HasRows Then
                recSet.Read()
                ' orillas is one shared StringFormat. Its alignment stays in force for every later
                ' DrawString that passes it until it is changed. Calls that omit it draw
                ' left-aligned.
                orillas.Alignment = StringAlignment.Center
                pFont2 = nuevaFuente(pFont2, "Arial", 14, FontStyle.Bold)
                izq = 0
                arr = 10
                ancho = 287
                alto = 30
                ' Every block sits at x 0 and is 287 units wide, in the Graphics default page
                ' units. Only the top and height change, and blocks are drawn in any order since
                ' each has its own position.
                R = New Rectangle(izq, arr, ancho, alto)
                ' The white outline marks the block without showing on white paper.
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(4), pFont2, Brushes.Black, R, orillas)

                izq = 0
                arr = 130
                ancho = 287
                alto = 50
                pFont2 = nuevaFuente(pFont2, "Arial", 22, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The entered code is printed large in the middle of the ticket.
                e.Graphics.DrawString(TB_1.Text, pFont2, Brushes.Black, R, orillas)

                izq = 0
                arr = 40
                ancho = 287
                alto = 60
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(1), pFont, Brushes.Black, R, orillas)

                izq = 0
                arr = 110
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(6) + recSet(0).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 170
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Ingreso " + recSet(11).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 190
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Salida   " + recSet(8).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 210
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Mid keeps the first 8 characters of column 12. A value such as
                ' "01:23:45.1234567" prints as "01:23:45", matching the HH:MM:SS label.
                e.Graphics.DrawString("Duración: => HH:MM:SS " + Mid(recSet(12).ToString, 1, 8), pFont, Brushes.Black, R)

                izq = 0
                arr = 230
                ancho = 287
                alto = 20
                ' The total is right-aligned. Alignment is set back to Center before the footer
                ' below.
                orillas.Alignment = StringAlignment.Far
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The printed total is the val_total read in TB_1_Leave, not a value from this
                ' query.
                e.Graphics.DrawString(FormatNumber(val_total, 2), pFont, Brushes.Black, R, orillas)

                izq = 0
                arr = 260
                ancho = 287
                alto = 30
                pFont = nuevaFuente(pFont, "Arial", 7, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Column 2 is printed in 7-point text inside a 30-unit box, so longer text wraps
                ' within it.
                e.Graphics.DrawString(recSet(2).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 290
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Cajero: " + recSet(16).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 310
                ancho = 287
                alto = 20
                orillas.Alignment = StringAlignment.Center
                pFont = nuevaFuente(pFont, "Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The footer is centered because orillas was set to Center just above.
                e.Graphics.DrawString("www.puntodeventa.example", pFont, Brushes.Black, R, orillas)
            End If
        Else
            Sql.CommandText = "[spProcedimiento121] @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                orillas.Alignment = StringAlignment.Center
                pFont2 = nuevaFuente(pFont2, "Arial", 14, FontStyle.Bold)
                izq = 0
                arr = 70
                ancho = 287
                alto = 30
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' In the order layout the header starts at y 70, leaving the top band free for the
                ' barcode drawn later.
                e.Graphics.DrawString(recSet(4), pFont2, Brushes.Black, R, orillas)

                izq = 0
                arr = 220
                ancho = 287
                alto = 50
                pFont2 = nuevaFuente(pFont2, "Arial", 22, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(TB_1.Text, pFont2, Brushes.Black, R, orillas)

                izq = 0
                arr = 100
                ancho = 287
                alto = 50
                pFont = nuevaFuente(pFont, "Arial", 9, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Column 5 is centered in a 50-unit box, so it can wrap over several lines.
                e.Graphics.DrawString(recSet(5), pFont, Brushes.Black, R, orillas)

                izq = 0
                arr = 150
                ancho = 287
                alto = 60
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(1), pFont, Brushes.Black, R, orillas)


                izq = 0
                arr = 270
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Ingreso " + recSet(8).ToString, pFont, Brushes.Black, R)

                Dim convertedFont As Font
                Dim pfc As New Drawing.Text.PrivateFontCollection
                ' The barcode is drawn only when this font file exists. Without it the ticket
                ' prints without a barcode and with no message.
                If System.IO.File.Exists("C:\Fuentes\fre3of9x.ttf") Then
                    pfc.AddFontFile("C:\Fuentes\fre3of9x.ttf")
                    ' Takes the first family in the collection, which is the one just added from
                    ' the file.
                    Dim fontFam As FontFamily = pfc.Families(0)
                    convertedFont = New Font(fontFam, 42)
                    izq = 0
                    arr = 20
                    ancho = 287
                    alto = 40
                    orillas.Alignment = StringAlignment.Center
                    R = New Rectangle(izq, arr, ancho, alto)
                    ' The code is wrapped in asterisks before being drawn in the loaded font. The
                    ' rectangle is not outlined, unlike the other blocks.
                    e.Graphics.DrawString("*" + TB_1.Text + "*", convertedFont, Brushes.Black, R, orillas)
                    convertedFont.Dispose()
                End If
                ' The collection is disposed after the font made from it, which was disposed
                ' inside the If.
                pfc.Dispose()
                izq = 0
                arr = 290
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Ubicación " + recSet(11).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 310
                ancho = 287
                alto = 140
                pFont = nuevaFuente(pFont, "Arial", 7, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Column 3 gets a 140-unit box in 7-point text, the largest area on the order
                ' ticket.
                e.Graphics.DrawString(recSet(3).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 450
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Cajero: " + recSet(12).ToString, pFont, Brushes.Black, R)

                izq = 0
                arr = 470
                ancho = 287
                alto = 20
                pFont = nuevaFuente(pFont, "Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The footer reuses orillas, still set to Center from the barcode or header block.
                e.Graphics.DrawString("www.puntodeventa.example", pFont, Brushes.Black, R, orillas)
            End If
        End If
        ' Runs after either layout and also when no row was found, so the connection opened at the
        ' top of this handler is always closed.
        recSet.Close()
        datConnection.Close()
        ' One page per Print call; copies come from the loop in imp, not from extra pages.
        e.HasMorePages = False
    End Sub
End Class
