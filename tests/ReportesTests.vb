Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports ClosedXML.Excel
Imports CalvaTo.Module1

' Reports (REPORTES, inicio Alt+R): the reports run into the grid and the chart, the Excel and text
' exports, the printed report, the column filter, the order keys and the DETALLE drill-down.
Public Class ReportesTests
    ''' <summary>
    ''' Entrar and Conexion both point at this catalog, so Documentos, inserted once, are shared by
    ''' every test of the class.
    ''' </summary>
    Private Const Catalogo As String = "reportes"

    ' Documents of March 2024 as the selling and buying jobs save them: a cash invoice and a credit
    ' invoice of the client APTO 2 (with a serial on its line), a credit purchase of product 102
    ' from the supplier 900555111 with a debit note of 10,000 + VAT, a payment and a collection, a
    ' cash movement into CAJA, and an order to deliver.
    Private Const Documentos As String = "
INSERT INTO cr_table7 (DOC_COMP, COMPANY, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, CAMPO1, TOTAL_FACT, DCTO, VALT1, [NOW]) VALUES (1, 'CR001', 'POS', '2', 'ad', '20240305 10:00', '0', 'CAJA', 11900, 0, 19, '20240305 10:00')
INSERT INTO cr_table7 (DOC_COMP, COMPANY, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, CAMPO1, TOTAL_FACT, DCTO, VALT1, [NOW]) VALUES (2, 'CR001', 'POS', '2', 'ad', '20240320 11:00', '30', 'CAJA', 20000, 0, 0, '20240320 11:00')
INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR7, DATO2, IVA_PTO) VALUES (1, 'CR001', '2', 'CR001101', 10000, 1, '', 19)
INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR7, DATO2, IVA_PTO) VALUES (2, 'CR001', '2', 'CR001102', 5000, 4, '356000111', 0)
INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, VALOR1, PROVEEDOR, BANK, FORMA_PAGO, OBSERV, VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M, CUFE, TIPO, USUARIO, ESTADO, [NOW]) VALUES (1, 'CR001', 'FP-77', 0, '900555111', 'CAJA', '30', '', 19, 0, 0, 60000, '20240302', '', 'C', 'admin@calvato.co', '1', '20240302 09:00')
INSERT INTO cr_table16det (DOCUMENT, COMPANY, PTO, CANT, PRECIO, VALOR3) VALUES (1, 'CR001', '102', 10, 3000, 0)
INSERT INTO cr_table19 (DOC_COMP, COMPANY, FECHAPAGO, BANK, TIP_COMP, USUARIO, [NOW]) VALUES (1, 'CR001', '20240310', 'CR001BANCO1', '900555111', 'admin', '20240310')
INSERT INTO cr_table19det (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO) VALUES (1, 'CR001', 1, 20000, 0, 0, 0, 0, 'C')
INSERT INTO cr_table17 (DOC_COMP, COMPANY, ANNUL, PROVEEDOR, IVA, TOTAL_ND) VALUES (1, 'CR001', '', '900555111', 19, 11900)
INSERT INTO cr_table17det (DOCUMENT, COMPANY, COMPRA, PTO, PRECIO, CANT) VALUES (1, 'CR001', '1', 'CR001102', 10000, 1)
INSERT INTO cr_table8 (DOC_COMP, COMPANY, FECHAPAGO, BANK, NIT_CLIENT, USUARIO, [NOW]) VALUES (1, 'CR001', '20240325', 'CR001BANCO1', '2', 'admin', '20240325')
INSERT INTO cr_table8det (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5) VALUES (1, 'CR001', 2, 5000, 0, 0, 0, 0)
INSERT INTO cr_table14 (DOC_COMP, COMPANY, VALOR, OBSERV, BANK, FECHA_FRA) VALUES (1, 'CR001', 100000, 'APORTE', 'CR001CAJA', '20240315')
INSERT INTO cr_table22 (DOC_COMP, COMPANY, FECHA_PED, VENDEDOR, CLIENTE, FORMA_PAGO, TOTAL_PED) VALUES (7, 'CR001', '20240310', 'ad', '2', '0', 20000)
INSERT INTO cr_table22det (DOCUMENT, COMPANY, PTO, VALOR1, VALOR7, FECHA_ENTREGA, ENTREGADO) VALUES (1, 'CR001', 'CR001101', 10000, 2, '20240315', '')"

    <Fact>
    Public Sub ASalesReportListsTheInvoicesOfThePeriodTheMonthlyOneDrawsItsChartAndEscCancels()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_64, "VENTAS POR FACTURA", "2024-03-01", "2024-03-31")
                       ' PROGRESS stays up while the report runs.
                       Ctl(Of Button)(rep, "Button4").PerformClick()
                       Assert.NotNull(Abierto("PROGRESS"))
                       Terminar(rep)
                       ' Terminar returns only after Button4 is enabled again, by which time
                       ' PROGRESS has closed.
                       Assert.Null(Abierto("PROGRESS"))
                       Dim grid = Ctl(Of DataGridView)(rep, "DataGridView1")
                       Assert.Equal({"1", "2"}, Columna(grid, 0))
                       Assert.Equal("CLIENTE", grid.Columns(4).HeaderText)
                       ' TOTAL_FACT of the cash invoice and of the credit invoice.
                       Assert.Equal({"11900", "20000"}, Columna(grid, 5))
                       ' Lb_8 holds the number of rows followed by av_68.
                       Assert.Equal("2" & av_68, Ctl(Of Label)(rep, "Lb_8").Text)
                       ' No dates are passed, so TB_3 and TB_4 keep the range set above.
                       Seleccionar(rep, av_64, av_456)
                       Correr(rep)
                       Dim chart = CType(rep, CalvaTo.REPORTES).Chart1
                       Assert.True(chart.Visible)
                       Assert.Equal("2024", chart.Series.Single().Name)
                       Assert.Equal(30.0, chart.Series(0).Points(2).YValues(0))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       ' Esc cancels a running report and leaves the grid empty. This report runs for a few
                       ' milliseconds, so a run may end before Esc reaches it; then the user runs it again.
                       For intento = 1 To 10
                           ' Each attempt starts a run and sends Esc at once; a run that ends
                           ' first leaves no cancel message and the loop tries again, up to ten
                           ' times.
                           Ctl(Of Button)(rep, "Button4").PerformClick()
                           Tecla(rep, Keys.Escape)
                           Terminar(rep)
                           If Mensajes.Contains("Task cancelled!") Then Exit For
                       Next
                       Assert.Contains("Task cancelled!", Mensajes)
                       ' A cancelled run leaves the grid with no data source.
                       Assert.Null(Ctl(Of DataGridView)(rep, "DataGridView1").DataSource)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltEWritesTheGridToAnExcelWorkbook()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_64, "VENTAS POR FACTURA", "2024-03-01", "2024-03-31")
                       Correr(rep)
                       ' Registered before the key: Alt+E shows PasarAExcel modally and Tecla does
                       ' not return until it closes, while the timer still ticks inside the
                       ' dialog's loop.
                       AlAbrir(Function(f) f.Name = "PasarAExcel", Sub(f) Ctl(Of Button)(f, "BtnYes").PerformClick())
                       Tecla(rep, Keys.E Or Keys.Alt)
                       ' The workbook lands in the working folder; Single needs exactly one file
                       ' whose name matches.
                       Dim archivo = Directory.GetFiles(Carpeta, "*Excel*VENTAS POR FACTURA*.xlsx").Single()
                       Using libro As New XLWorkbook(archivo)
                           Dim hoja = libro.Worksheet(1)
                           ' Row 1 holds the headers, so the second invoice is row 3 and the last
                           ' used row is 3: one header and two invoices.
                           Assert.Equal("N° FACTURA", hoja.Cell("A1").GetString())
                           Assert.Equal("CLIENTE DE PRUEBA", hoja.Cell("E3").GetString())
                           Assert.Equal("20000", hoja.Cell("F3").GetString())
                           Assert.Equal(3, hoja.LastRowUsed().RowNumber())
                       End Using
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltIPrintsTheGridWithItsHeadersFromThePreview()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       ' This report takes no dates.
                       Seleccionar(rep, av_61, "CUENTAS X COBRAR")
                       Correr(rep)
                       AlAbrir(Function(f) f.Text = "Print" AndAlso f.Controls.OfType(Of Button).Any(Function(b) b.Text = "OK"),
                               Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick())
                       AlAbrir(Function(f) TypeOf f Is PrintPreviewDialog,
                               Sub(f)
                                   ' The button is pressed once the preview shows the pages, as the user does.
                                   Esperar(500)
                                   Dim barra = f.Controls.OfType(Of ToolBar).Single()
                                   ' OnButtonClick is protected, so it is reached by reflection;
                                   ' button 0 of the preview's toolbar prints.
                                   GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(barra, {New ToolBarButtonClickEventArgs(barra.Buttons(0))})
                                   f.Close()
                               End Sub)
                       ' Taken before printing so that TextoImpreso only looks at PDFs written
                       ' afterwards.
                       Dim antes = Impresos()
                       Tecla(rep, Keys.I Or Keys.Alt)
                       Dim texto = TextoImpreso(antes, "CUENTAS X COBRAR")
                       Assert.Contains("CUENTAS X COBRAR", texto)
                       Assert.Contains("SALDO", texto)
                       ' pdftotext -layout pads columns with spaces, hence " +"; the credit
                       ' invoice of 20,000 less the 5,000 collected leaves 15,000.
                       Assert.Matches("CLIENTE DE PRUEBA +20,000.00 +5,000.00 +15,000.00", texto)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheCashAndBankBalanceCountsTheReceiptsAndPaymentsOfEachBank()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_66, "SALDO EN CAJA Y BANCOS", "2024-03-01", "2024-03-31")
                       Correr(rep)
                       Dim filas = Ctl(Of DataGridView)(rep, "DataGridView1").Rows.Cast(Of DataGridViewRow)
                       ' The bank shows without its company prefix: CR001BANCO1 becomes BANCO1.
                       Dim banco = filas.Single(Function(r) r.Cells(0).Value.ToString() = "BANCO1")
                       ' Cell 4 holds the 5,000 collected into the bank and cell 8 the 20,000 paid
                       ' out of it.
                       Assert.Equal({"5000", "20000"}, {banco.Cells(4).Value.ToString(), banco.Cells(8).Value.ToString()})
                       ' CAJA: the cash invoice and the movement in (the credit purchase moves no money).
                       Assert.Equal("111900", filas.Single(Function(r) r.Cells(0).Value.ToString() = "CAJA").Cells(12).Value.ToString())
                   End Sub)
    End Sub

    <Fact>
    Public Sub F2FiltersTheRowsByTheCurrentColumnUntilAltQ()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_64, "VENTAS POR FACTURA", "2024-03-01", "2024-03-31")
                       Correr(rep)
                       Dim grid = Ctl(Of DataGridView)(rep, "DataGridView1")
                       ' F2 filters on the current cell's column, and column 6 is PLAZO (DÍAS).
                       grid.CurrentCell = grid(6, 0)
                       Tecla(grid, Keys.F2)
                       Dim filtro = Abierto("FILTRO")
                       Assert.Equal("PLAZO (DÍAS)", Ctl(Of Label)(filtro, "rLb_1").Text)
                       Dim texto = Ctl(Of TextBox)(filtro, "TB_1")
                       texto.Text = "30"
                       ' Only the credit invoice has a term of 30, so invoice 2 alone remains.
                       Tecla(texto, Keys.Enter)
                       Assert.Equal({"2"}, Columna(grid, 0))
                       ' The count in Lb_8 follows the filter.
                       Assert.Equal("1" & av_68, Ctl(Of Label)(rep, "Lb_8").Text)
                       ' Alt+Q goes to FILTRO itself, which then closes.
                       Tecla(filtro, Keys.Q Or Keys.Alt)
                       Assert.Null(Abierto("FILTRO"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltYWritesTheGridToATextFile()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_64, "VENTAS POR FACTURA", "2024-03-01", "2024-03-31")
                       Correr(rep)
                       ' The key goes to the grid, not the form.
                       Tecla(Ctl(Of DataGridView)(rep, "DataGridView1"), Keys.Y Or Keys.Alt)
                       Dim archivo = Directory.GetFiles(Carpeta, "*Texto*VENTAS POR FACTURA*.txt").Single()
                       Dim lineas = File.ReadAllLines(archivo)
                       ' One header line and one line per invoice.
                       Assert.Equal(3, lineas.Length)
                       Assert.StartsWith("N° FACTURA" & vbTab & "SERIE" & vbTab & "FECHA", lineas(0))
                       ' Unlike the grid's 20000, the text file writes amounts with thousands
                       ' separators and two decimals, between tabs.
                       Assert.Contains(vbTab & "CLIENTE DE PRUEBA" & vbTab & "20,000.00" & vbTab & "30", lineas(2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltTMarksAPendingOrderDeliveredAndAltRReopensIt()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_64, "PEDIDOS PENDIENTES X FACTURAR", "2024-03-01", "2024-03-31")
                       Correr(rep)
                       Dim grid = Ctl(Of DataGridView)(rep, "DataGridView1")
                       ' Only the order numbered 7 is pending.
                       Assert.Equal({"7"}, Columna(grid, 0))
                       grid.CurrentCell = grid(0, 0)
                       ' Queued first: the Alt+T question is a message box that the timer answers
                       ' from the queue, and with nothing queued a box without OK gets No.
                       Responder("Yes")
                       Tecla(grid, Keys.T Or Keys.Alt)
                       ' This Valor takes no parameters; cr_table22det has one row, so the scalar
                       ' is its ENTREGADO.
                       Assert.Equal("t", Valor("SELECT ENTREGADO FROM cr_table22det"))
                       ' The delivered order is reached again through another report of the same
                       ' class to be reopened.
                       Seleccionar(rep, av_64, "PEDIDOS INGRESADOS")
                       Correr(rep)
                       grid.CurrentCell = grid(0, 0)
                       Responder("Yes")
                       Tecla(grid, Keys.R Or Keys.Alt)
                       ' Alt+R puts ENTREGADO back to empty, leaving the shared data as Documentos
                       ' set it.
                       Assert.Equal("", Valor("SELECT ENTREGADO FROM cr_table22det"))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensTheDetailOfARowAndAPurchaseInPedido()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       Seleccionar(rep, av_61, "CUENTAS X PAGAR")
                       Correr(rep)
                       Dim grid = Ctl(Of DataGridView)(rep, "DataGridView1")
                       ' PAGOS holds the payment and the debit note with its VAT.
                       Assert.Equal({"PROVEEDOR DE PRUEBA", "60000", "31900", "28100"}, {2, 3, 4, 5}.Select(Function(c) grid(c, 0).Value.ToString()))
                       grid.CurrentCell = grid(0, 0)
                       ' A double-click on the current row opens DETALLE for that supplier.
                       DobleClic(grid)
                       Dim detalle = Abierto("DETALLE")
                       Dim filas = Ctl(Of DataGridView)(detalle, "DataGridView1")
                       ' Column 2 is not checked.
                       Assert.Equal({"COMPRA", "1", "60000", "31900", "28100"}, {0, 1, 3, 4, 5}.Select(Function(c) filas(c, 0).Value.ToString()))
                       filas.CurrentCell = filas(0, 0)
                       ' Double-clicking the purchase row opens it in PEDIDO as a COMPRA, with its
                       ' number in TextBox52.
                       DobleClic(filas)
                       Dim pedido = CType(Abierto("PEDIDO"), CalvaTo.PEDIDO)
                       Assert.Equal("COMPRA", pedido.nameform)
                       Assert.Equal("1", Ctl(Of TextBox)(pedido, "TextBox52").Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DatesInTheWrongOrderOrNotDatesGiveNoRows()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       ' The dates are reversed, so no invoice falls in the range and no error is
                       ' raised.
                       Seleccionar(rep, av_64, "VENTAS POR FACTURA", "2024-03-31", "2024-03-01")
                       Correr(rep)
                       Assert.Empty(Columna(Ctl(Of DataGridView)(rep, "DataGridView1"), 0))
                       Assert.Equal("0" & av_68, Ctl(Of Label)(rep, "Lb_8").Text)
                       ' An impossible date shows aviso6 and clears the field.
                       Escribir(Ctl(Of TextBox)(rep, "TB_3"), "2024-02-31")
                       Assert.Contains(aviso6, Mensajes)
                       Assert.Equal("", Ctl(Of TextBox)(rep, "TB_3").Text)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AReportWithNoRowsShowsAnEmptyGrid()
        EnPrograma(Sub()
                       Dim rep = Reportes()
                       ' No document falls in that year, so the report comes back empty.
                       Seleccionar(rep, av_432, av_433, "2023-01-01", "2023-12-31")
                       Correr(rep)
                       Dim grid = Ctl(Of DataGridView)(rep, "DataGridView1")
                       ' The columns are still built when there are no rows.
                       Assert.Equal(12, grid.Columns.Count)
                       Assert.Empty(Columna(grid, 0))
                       Assert.Equal("0" & av_68, Ctl(Of Label)(rep, "Lb_8").Text)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    ' Logs in, puts the documents into the catalog once, and opens REPORTES with Alt+R.
    Private Function Reportes() As Form
        Entrar(Catalogo)
        ' Documents are inserted only while cr_table7 is empty, so a test that changes them, as
        ' the Alt+T one does, must put them back for the others.
        If Valor("SELECT COUNT(*) FROM cr_table7") = "0" Then Ejecutar(Documentos)
        ' Alt+R on the start form opens REPORTES.
        Tecla(Abierto("inicio"), Keys.R Or Keys.Alt)
        Return Abierto("REPORTES")
    End Function

    ' Chooses the class (CB_1, left as the user does), the report (CB_2) and the dates.
    Private Sub Seleccionar(rep As Form, clase As String, reporte As String, Optional desde As String = "", Optional hasta As String = "")
        ' CB_1 goes through Escribir so its Enter and Leave handling runs before the report is
        ' chosen in CB_2.
        Escribir(Ctl(Of ComboBox)(rep, "CB_1"), clase)
        Ctl(Of ComboBox)(rep, "CB_2").SelectedItem = reporte
        ' An empty date leaves that field as it was.
        If desde <> "" Then Escribir(Ctl(Of TextBox)(rep, "TB_3"), desde)
        If hasta <> "" Then Escribir(Ctl(Of TextBox)(rep, "TB_4"), hasta)
    End Sub

    ' GENERAR REPORTE, then waits for the report.
    Private Sub Correr(rep As Form)
        Ctl(Of Button)(rep, "Button4").PerformClick()
        Terminar(rep)
    End Sub

    Private Sub Terminar(rep As Form)
        ' Polls every 50 ms until Button4 is enabled again, giving up after 30 seconds without
        ' failing; the assertions that follow then fail instead.
        Dim fin = DateTime.Now.AddSeconds(30)
        Do
            Esperar(50)
        Loop Until Ctl(Of Button)(rep, "Button4").Enabled OrElse DateTime.Now > fin
        ' A further 200 ms lets the events still pending after the button returns run.
        Esperar(200)
    End Sub

    Private Function Columna(grid As DataGridView, c As Integer) As String()
        ' Each cell is read with ToString, so a cell with no value would throw; a grid with no
        ' rows gives an empty array.
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(c).Value.ToString()).ToArray()
    End Function

    ' Acts once on the next form that matches, even inside a modal dialog's loop.
    Private Sub AlAbrir(cual As Func(Of Form, Boolean), accion As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, also inside a modal dialog's message loop;
        ' it stops before acting, so the action runs once, and keeps ticking until some visible
        ' form matches.
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso cual(x))
                                   If f Is Nothing Then Exit Sub
                                   reloj.Stop()
                                   accion(f)
                               End Sub
        reloj.Start()
    End Sub

    Private Function Conexion() As SqlConnection
        ' The caller owns the open connection; Ejecutar and Valor dispose it through their Using.
        Dim c As New SqlConnection("data source=" & Servidor & ";initial catalog=" & Catalogo & ";user id=sa;password=clave")
        c.Open()
        Return c
    End Function

    Private Sub Ejecutar(texto As String)
        ' Documentos runs as one batch in a single command.
        Using c = Conexion(), cmd As New SqlCommand(texto, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Valor(texto As String) As String
        Using c = Conexion(), cmd As New SqlCommand(texto, c)
            ' The scalar comes back as text, with "" for no row or a NULL, so COUNT(*) compares as
            ' "0".
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function
End Class
