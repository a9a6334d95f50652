' Looks up the code typed into TB_1 when focus leaves it and, based on the first column of that
' lookup, saves either a pedido record (first column 0) or a factura record through stored
' procedures, then prints a ticket and clears the form. Control runs TB_1_Leave, then
' sav_opti_pedido or sav_opti_factura, then imp, then PrintDocument1_PrintPage, then limpiar. The
' lookup's values travel between these steps in the public fields rather than as arguments. All
' database work shares one command, reader and connection: each step fills, runs, clears and
' closes them in turn, so the parameters must be cleared after every execute and the reader closed
' before the next query. Option Compare Text makes every string comparison here ignore case,
' including the "S", "P" and "factura" flags.
Option Compare Text
Public Class PLACA
    Public nameform As String
    ''' <summary>
    ''' TB_1_Leave fills cliente_cod and pto_cod, and the save procedures pass them on.
    ''' se_factura_O_ped holds "S" or "P" only between the lookup and the save call, and is reset to
    ''' "" before either save runs.
    ''' </summary>
    Public cliente_cod, pto_cod, se_factura_O_ped As String
    ''' <summary>
    ''' Set to "PEDIDO" or "factura" just before imp. PrintPage uses the factura layout only when
    ''' this is "factura" and the other layout for any other value.
    ''' </summary>
    Public imprime_ped_fact As String
    ''' <summary>
    ''' Both are filled only in the factura path of the lookup. val_total comes from column 5 and is
    ''' shown in Lb_15 and printed as the ticket total; precio_ind comes from column 2.
    ''' </summary>
    Public val_total, precio_ind As Double
    Public pedido_nume, anchopapel, altopapel As Integer
    Public pFont, pFont2, pFont0 As Font
    Public R As Rectangle
    Public TextWidht, TextHeight As Integer
    Public PictWidth, PictHeight As Integer
    ''' <summary>
    ''' Position and size of the box being drawn. PrintPage sets all four before each new Rectangle,
    ''' so no box inherits the previous one's values.
    ''' </summary>
    Public izq, arr, ancho, alto, arr2, angulo As Integer
    Public let1 As Integer
    Public tipoletra, conCuadro As String
    Public formato_texto, alineado As String
    ''' <summary>
    ''' Re-entry guard for CB_39_SelectedIndexChanged, which queries only while this is True and
    ''' turns it off during its own query.
    ''' </summary>
    Public cargados As Boolean
    Private Sub PLACA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CB_39.Items.Clear()
        conexionppal()
        ' Rows arrive in SEL order, and each row adds its TIP_CONS to CB_39 and also overwrites
        ' the selected text and porc_iva. After the loop, the last row is selected and porc_iva
        ' holds its IVA. With no rows, CB_39 stays empty and porc_iva keeps its earlier value.
        Sql.CommandText = "  select TIP_CONS,[IVA] FROM [cr_table30] WHERE COMPANY =  @camp1 ORDER BY SEL ASC"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Sql is shared by every query in the form, so its parameters are cleared as soon as the
        ' command has run, ready for the next query's own set.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_39.Items.Clear()
            Do While recSet.Read
                CB_39.Items.Add(recSet(0))
                CB_39.Text = recSet(0)
                porc_iva = recSet(1)
            Loop
        End If
        recSet.Close()
        datConnection.Close()
        TB_1.Focus()
    End Sub

    Private Sub PLACA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim band As Boolean = True
        ' Only Alt+L and Alt+Q act here. Alt+L suppresses the key press so no character reaches
        ' the focused control, then clears the form. Alt+Q closes the form.
        Select Case e.KeyData
            Case Keys.Alt Or Keys.X
                If Button3.Visible = True Then band = False
            Case Keys.F1
                band = False
            Case Keys.Alt Or Keys.D4
                band = False
            Case Keys.Alt Or Keys.I
                If Button10.Visible = True Then band = False
            Case Keys.Alt Or Keys.L
                e.SuppressKeyPress = True
                limpiar()
            Case Keys.Alt Or Keys.Q
                Me.Close()
        End Select
    End Sub

    Private Sub TB_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TB_1.KeyPress
        ' Enter is turned into Tab. Handled stops the Enter character itself, and the Tab moves
        ' focus out of TB_1, which raises TB_1.Leave and starts the lookup.
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub TB_1_Leave(sender As Object, e As EventArgs) Handles TB_1.Leave
        ' Any failure from here on jumps to ssql50, which undoes the shared database state before
        ' reporting.
        On Error GoTo ssql50
        se_factura_O_ped = ""
        ' Only text of three or more characters is looked up, so "AB" does nothing. If the
        ' procedure returns no row, the flag stays "" and neither save runs.
        If TB_1.Text <> "" And Len(TB_1.Text) > 2 Then
            conexionppal()
            Sql.CommandText = "EXEC [spProcedimiento119] @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                pedido_nume = recSet(0)
                ' A first column of 0 means the code has no open record, so a pedido is created.
                ' Any other value means a factura is issued against that record.
                If pedido_nume = 0 Then
                    se_factura_O_ped = "P"
                Else
                    ' Column mapping used by the factura save: 5 is the total, 6 the point code, 7
                    ' the client, 2 the unit price and 8 the text placed in TB_10.
                    val_total = recSet(5)
                    Lb_15.Text = FormatNumber(val_total, 2)
                    pto_cod = recSet(6)
                    cliente_cod = recSet(7)
                    precio_ind = recSet(2)
                    se_factura_O_ped = "S"
                    TB_10.Text = recSet(8)
                End If
            End If
            recSet.Close()
            datConnection.Close()
        End If
        ' The reader and connection are already closed here, so the save can open its own. The
        ' flag is cleared first so a later Leave cannot reuse a stale value.
        If se_factura_O_ped = "S" Then
            se_factura_O_ped = ""
            sav_opti_factura()
        ElseIf se_factura_O_ped = "P" Then
            se_factura_O_ped = ""
            ' The last character decides the point code. For example, "ABC123" ends in "3", which
            ' is numeric, so pto_cod becomes codempresa & "0"; "ABC12D" gives codempresa & "1".
            If IsNumeric(Mid(TB_1.Text, Len(TB_1.Text), 1)) = True Then
                pto_cod = codempresa & "0"
            Else
                pto_cod = codempresa & "1"
            End If
            ' A pedido always goes to client "1", because no lookup row supplies one on this path.
            cliente_cod = "1"
            sav_opti_pedido()
        End If
        Exit Sub
ssql50:
        ' Clears the parameters and closes the reader and connection only if they are still open,
        ' so the next query starts from a clean command whichever step failed.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        MsgBox("Error " & Err.Description)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        limpiar()
    End Sub

    Private Sub CB_39_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_39.SelectedIndexChanged
        ' cargados is False until something sets it to True, and the handler sets it to False
        ' again while it runs. Selection changes made during form load therefore do not trigger
        ' this query.
        If CB_39.Text <> "" And cargados = True Then
            cargados = False
            conexionppal()
            Sql.CommandText = "  select [IVA],[#COPIAS] FROM [cr_table30] WHERE COMPANY =  @camp1 and TIP_CONS = @camp2 ORDER BY SEL ASC"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                ' If more than one row matches, the last row in SEL order decides both porc_iva
                ' and copias. copias is the number of copies imp prints.
                Do While recSet.Read
                    porc_iva = recSet(0)
                    copias = recSet(1)
                Loop
            End If
            recSet.Close()
            datConnection.Close()
            cargados = True
        End If
    End Sub
    Private Sub sav_opti_pedido()
        On Error GoTo ssql40
        ' Asks for confirmation. vbDefaultButton2 makes No the default button, so pressing Enter
        ' on the dialog cancels the save.
        If TB_1.Text <> "" And TB_1.MaxLength > 2 Then
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2 ' Define tipo de mensaje. 
            Mensaje = aviso14    ' Configura mensaje. 
            Título = aviso13    ' Configura título. 
            Respuesta = MsgBox(Mensaje, Estilo, Título) ' Muestra los botones. 
            If Respuesta = vbYes Then
                conexionppal()
                ' The procedure receives its arguments by position in this EXEC text, so the order
                ' here decides which procedure argument gets which value, not the parameter names.
                ' @campFinal is twelfth in this call.
                Sql.CommandText = "EXEC [spProcedimiento67TEMP3] @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp12, @camp13, @campFinal, @camp14, @camp15, @camp16"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_10.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = cliente_cod
                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = ""
                ' With pto_cod "010", this becomes "1S010,0,0,0,0,0,1,0," followed by today's
                ' date, then ",,0,2SFT1". The fields are separated by commas inside a single
                ' string argument.
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1S" & pto_cod & ",0,0,0,0,0,1,0," & Format(Date.Today, "yyyy/MM/dd") & ",,0,2SFT1"
                ' In a .NET custom date format, "/" stands for the current culture's date
                ' separator, so the text follows that culture rather than always using a slash.
                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(Date.Today, "yyyy/MM/dd")
                Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = "0"
                Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = porc_iva.ToString
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ' The first column of the first returned row is kept in the shared mensajefin.
                    ' If there is no row, mensajefin keeps its previous text.
                    mensajefin = "guardado el número " & recSet(0)
                End If
                recSet.Close()
                datConnection.Close()
                ' When pregunta_imp is "P_I" the user is asked before printing, and No skips
                ' printing. Any other value prints without asking.
                If pregunta_imp = "P_I" Then
                    Mensaje = aviso27
                    Estilo = vbYesNo + vbExclamation + vbDefaultButton2 + vbApplicationModal
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título) ' Muestra los botones. 
                    If Respuesta = vbYes Then
                        imprime_ped_fact = "PEDIDO"
                        imp()
                    End If
                Else
                    imprime_ped_fact = "PEDIDO"
                    imp()
                End If
                ' limpiar must come after imp, because PrintPage queries again using TB_1.Text.
                ' Clearing first would look up an empty code.
                limpiar()
            End If
        End If
        Exit Sub
ssql40:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        MsgBox("Error " & Err.Description)
    End Sub
    Private Sub sav_opti_factura()
        On Error GoTo ssql40
        If TB_1.Text <> "" And TB_1.MaxLength > 2 Then
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2 ' Define tipo de mensaje. 
            Mensaje = aviso14    ' Configura mensaje. 
            Título = aviso13    ' Configura título. 
            Respuesta = MsgBox(Mensaje, Estilo, Título) ' Muestra los botones. 
            If Respuesta = vbYes Then
                conexionppal()
                ' Same positional rule as the pedido call, but here @campFinal is last
                ' (fifteenth), and val_total and cliente_cod sit in different places.
                Sql.CommandText = "EXEC [spProcedimiento52TEMP] @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp12, @camp13, @camp14, @camp15, @camp16, @campFinal"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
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
                ' The invariant culture keeps a "." decimal point, because a comma would split the
                ' field. For example, pto_cod "P1", precio_ind 1500.5, pedido_nume 42 and TB_1
                ' "ABC123" give "1SP1,1500.5,1,42,,,ABC123,0,2SFT1".
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = "1S" & pto_cod & "," & precio_ind.ToString(Globalization.CultureInfo.InvariantCulture) & ",1," & pedido_nume.ToString & ",,," & TB_1.Text & ",0,2SFT1"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    mensajefin = "guardado el número " & recSet(0)
                End If
                recSet.Close()
                datConnection.Close()
                If pregunta_imp = "P_I" Then
                    Mensaje = aviso27
                    Estilo = vbYesNo + vbExclamation + vbDefaultButton2 + vbApplicationModal
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título) ' Muestra los botones. 
                    If Respuesta = vbYes Then
                        imprime_ped_fact = "factura"
                        imp()
                    End If
                Else
                    imprime_ped_fact = "factura"
                    imp()
                End If
                ' As in the pedido path, clearing runs after printing so PrintPage still sees the
                ' code in TB_1.
                limpiar()
            End If
        End If
        Exit Sub
ssql40:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        MsgBox("Error " & Err.Description)
    End Sub
    Private Sub imp()
        Try
            Dim pgSetting As New Printing.PageSettings
            ' The page settings from PageSetupDialog1 are applied on every print, so its chosen
            ' page (or, when none was chosen, pgSetting's defaults) governs the layout.
            PrintDocument1.DefaultPageSettings = If(PageSetupDialog1.PageSettings, pgSetting)
            ' Print is called once per copy, and each call raises PrintPage for a single page.
            ' copias 2 prints twice; copias 0 ends the loop before any print.
            Dim i As Integer = 0
            ' An empty TextBox52 prints directly. Otherwise printing also needs "13S" in permisos
            ' and a Yes answer, and if either is missing nothing is printed and no message
            ' appears.
            If TextBox52.Text = "" Then
                Do Until i = copias
                    PrintDocument1.Print()
                    i = i + 1
                Loop
            Else
                ' vbTextCompare makes the search ignore case, and the marker may appear anywhere
                ' in permisos.
                If InStr(1, permisos, "13S", vbTextCompare) > 0 Then
                    Mensaje = av_139
                    Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                    Título = av_140
                    Respuesta = MsgBox(Mensaje, Estilo, Título) ' Muestra los botones. 
                    If Respuesta = vbYes Then
                        Do Until i = copias
                            PrintDocument1.Print()
                            i = i + 1
                        Loop
                    End If
                End If
            End If
        Catch Ex As Exception
            ' PrintPage runs inside Print and uses the shared reader and connection, so a failure
            ' part way through can leave them open. Both are closed here before reporting.
            If recSet.IsClosed = False Then recSet.Close()
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            MsgBox("Printing Operation Failed" & Chr(13) + Chr(10) & Ex.Message)
        End Try
    End Sub
    Private Sub limpiar()
        ' Clears only the visible inputs and labels. The public fields keep their values, and each
        ' save path in TB_1_Leave assigns the ones it uses before saving.
        TB_1.Text = ""
        TB_10.Text = ""
        Lb_13.Text = ""
        Lb_15.Text = ""
        Lb_18.Text = ""
        TB_1.Focus()
    End Sub
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' These values are read from the page settings that imp applied before calling Print.
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height
        ' NoClip: libgdiplus (Mono) clips text drawn into a box of a printer page at the wrong
        ' place and drops it, so on the ticket the boxes only lay the text out.
        Dim format As New StringFormat(StringFormatFlags.NoClip)
        Dim sinRecorte As New StringFormat(StringFormatFlags.NoClip)
        ' The ticket data is queried again on every page, using TB_1.Text. Each copy therefore
        ' re-reads the database, and TB_1 must still hold the code.
        conexionppal()
        If imprime_ped_fact = "factura" Then
            ' There is no EXEC here: SQL Server still runs a procedure call without it when the
            ' call is the first statement of the batch.
            Sql.CommandText = "[spProcedimiento120] @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' With no row, nothing is drawn, but the page still ends and is printed blank.
            If recSet.HasRows Then
                recSet.Read()
                ' format is a single object shared by every centred box, so changing its Alignment
                ' affects every later DrawString that uses it until it is changed again.
                format.Alignment = StringAlignment.Center
                pFont2 = New Font("Arial", 14, FontStyle.Bold)
                izq = 0
                arr = 10
                ancho = 287
                alto = 30
                R = New Rectangle(izq, arr, ancho, alto)
                ' The frame is drawn with a white pen, so it does not show on white paper; only
                ' R's bounds matter, as the layout box for the text.
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Blocks are not drawn top to bottom. Only each arr value decides where a block
                ' lands, so moving a block means editing its arr and alto.
                e.Graphics.DrawString(recSet(4), pFont2, Brushes.Black, R, format)
                izq = 0
                arr = 130
                ancho = 287
                alto = 50
                pFont2 = New Font("Arial", 22, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(TB_1.Text, pFont2, Brushes.Black, R, format)
                izq = 0
                arr = 40
                ancho = 287
                alto = 60
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(1), pFont, Brushes.Black, R, format)
                izq = 0
                arr = 110
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' sinRecorte keeps the default near alignment, so these lines start at the left
                ' edge of the 287-wide box.
                e.Graphics.DrawString(recSet(6) + recSet(0).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 170
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Ingreso " + recSet(11).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 190
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Salida   " + recSet(8).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 210
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' Mid keeps the first eight characters, so a duration read as "01:23:45.1230000"
                ' prints as "01:23:45".
                e.Graphics.DrawString("Duración: => HH:MM:SS " + Mid(recSet(12).ToString(), 1, 8), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 230
                ancho = 287
                alto = 20
                ' The total is right-aligned. format stays at Far until it is set back to Center
                ' before the footer.
                format.Alignment = StringAlignment.Far
                pFont = New Font("Arial", 10, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The total printed is val_total from the earlier lookup, not a column of this
                ' query.
                e.Graphics.DrawString(FormatNumber(val_total, 2), pFont, Brushes.Black, R, format)
                izq = 0
                arr = 260
                ancho = 287
                alto = 30
                pFont = New Font("Arial", 7, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(2).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 290
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Cajero: " + recSet(16).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 310
                ancho = 287
                alto = 20
                format.Alignment = StringAlignment.Center
                pFont = New Font("Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("www.ticketpark.example", pFont, Brushes.Black, R, format)

            End If
        Else
            ' Any value of imprime_ped_fact other than "factura" prints this second layout, which
            ' uses different column numbers from the same kind of call.
            Sql.CommandText = "[spProcedimiento121] @camp1, @camp2"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                format.Alignment = StringAlignment.Center
                pFont2 = New Font("Arial", 14, FontStyle.Bold)
                izq = 0
                arr = 70
                ancho = 287
                alto = 30
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(4), pFont2, Brushes.Black, R, format)
                izq = 0
                arr = 220
                ancho = 287
                alto = 50
                pFont2 = New Font("Arial", 22, FontStyle.Bold)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                ' The code itself is printed large, in 22-point bold and centred, below the two
                ' header blocks.
                e.Graphics.DrawString(TB_1.Text, pFont2, Brushes.Black, R, format)
                izq = 0
                arr = 100
                ancho = 287
                alto = 50
                pFont = New Font("Arial", 9, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(5), pFont, Brushes.Black, R, format)
                izq = 0
                arr = 150
                ancho = 287
                alto = 60
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(1), pFont, Brushes.Black, R, format)
                izq = 0
                arr = 270
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Hora Ingreso " + recSet(8).ToString(), pFont, Brushes.Black, R, sinRecorte)
                Dim objFuente As Font
                Dim cllFuentes As New Drawing.Text.PrivateFontCollection
                ' This text is printed in a font loaded from a file. If the file is missing, that
                ' part is skipped and the rest of the ticket still prints.
                If System.IO.File.Exists("C:\Fuentes\fre3of9x.ttf") Then
                    cllFuentes.AddFontFile("C:\Fuentes\fre3of9x.ttf")

                    ' Only one file was added to the collection, so its first family is the font
                    ' just loaded.
                    Dim fontFamilies As FontFamily = cllFuentes.Families(0)
                    objFuente = New Font(fontFamilies, 42)
                    izq = 0
                    arr = 20
                    ancho = 287
                    alto = 40
                    format.Alignment = StringAlignment.Center
                    R = New Rectangle(izq, arr, ancho, alto)
                    ' The code is wrapped in asterisks, so "ABC123" is drawn as "*ABC123*".
                    e.Graphics.DrawString("*" & TB_1.Text & "*", objFuente, Brushes.Black, R, format)
                    ' The font and the collection are disposed on every page, because a new
                    ' collection is built each time PrintPage runs.
                    objFuente.Dispose()

                End If
                cllFuentes.Dispose()
                izq = 0
                arr = 290
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 10, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Ubicación " + recSet(11).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 310
                ancho = 287
                alto = 140
                pFont = New Font("Arial", 7, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString(recSet(3).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 450
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("Cajero: " + recSet(12).ToString(), pFont, Brushes.Black, R, sinRecorte)
                izq = 0
                arr = 470
                ancho = 287
                alto = 20
                pFont = New Font("Arial", 8, FontStyle.Regular)
                R = New Rectangle(izq, arr, ancho, alto)
                e.Graphics.DrawRectangle(Pens.White, R)
                e.Graphics.DrawString("www.ticketpark.example", pFont, Brushes.Black, R, format)
            End If
        End If

        ' Both branches end here, so the reader and connection close whichever layout was printed.
        recSet.Close()
        datConnection.Close()
        ' Each Print call produces exactly one page; imp gets more copies by calling Print again.
        e.HasMorePages = False
    End Sub
End Class
