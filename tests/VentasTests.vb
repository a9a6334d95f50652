Imports System.Data.SqlClient

' Selling: invoices, orders, credit notes, change and prices, through PEDIDO as
' SubMenu_2 opens it.
Public Class VentasTests
    ''' <summary>
    ''' Database name that Leer puts in its connection string and that Abrir and
    ''' PricesAreChangedWhileBuying pass to Entrar, so the tests' queries and the program read the
    ''' same catalog.
    ''' </summary>
    Private Const Catalogo As String = "ventas"

    Private Shared Function Leer(sql As String, ParamArray valores() As Object) As DataTable
        Using cn As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Catalogo & ";User ID=sa;Password=clave")
            Dim cmd As New SqlCommand(sql, cn)
            ' With no values the loop does not run and the statement is sent with no parameters.
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Dim t As New DataTable()
            cn.Open()
            t.Load(cmd.ExecuteReader())
            Return t
        End Using
    End Function

    ''' <summary>Logs in and opens PEDIDO from SubMenu_2's button.</summary>
    Private Shared Function Abrir(boton As String, Optional correo As String = "admin@calvato.co") As Form
        ' Log in first, so that the menus below exist, then open PEDIDO through the start menu and
        ' SubMenu_2. The button picks the document kind: in these tests CBTf4 writes invoices to
        ' cr_table7, CBTf21 writes orders to cr_table22, and CBTf5 and CBTf8 write notes to
        ' cr_table9 and cr_table34.
        Entrar(Catalogo, correo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), boton))
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>A product line: search, pick, quantity (and price where the price box is open).</summary>
    Private Shared Sub Linea(f As Form, producto As String, cantidad As String, Optional precio As String = Nothing)
        ' The product search box comes first, then the quantity box TB_8; the price box TB_9 is
        ' typed into only when a price is given.
        Buscar(f, "TB_16", producto)
        Escribir(Ctl(Of TextBox)(f, "TB_8"), cantidad)
        If precio IsNot Nothing Then Escribir(Ctl(Of TextBox)(f, "TB_9"), precio)
    End Sub

    Private Shared Function SinErrores() As Boolean
        ' True when no collected message starts with "error" in any letter case, including when
        ' there are no messages at all. Other warnings do not count as errors.
        Return Not Mensajes.Any(Function(m) m.StartsWith("error", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>A cash invoice of the test client with these lines (product, quantity); its number.</summary>
    Private Shared Function Facturar(f As Form, ParamArray lineas() As String) As Integer
        ' Fills in the same header as the first test: the PRUEBA customer, "0" in CB_31 and CAJA
        ' in CB_30. AnInvoiceWithoutLinesOrWithoutItsBankIsRefused shows that a save without CB_30
        ' is refused.
        Buscar(f, "TB_14", "PRUEBA")
        Ctl(Of ComboBox)(f, "CB_31").Text = "0"
        Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
        ' The arguments are read in pairs (product, quantity). An odd count makes lineas(i + 1)
        ' run past the end of the array and throw.
        For i = 0 To lineas.Length - 1 Step 2
            Linea(f, lineas(i), lineas(i + 1))
        Next
        ' The "Yes" answer is given before Alt+A, which saves the invoice.
        Responder("Yes")
        Tecla(f, Keys.A Or Keys.Alt)
        ' The new invoice's number is taken as the highest POS number of company CR001, so it must
        ' be the newest in that series. If no POS invoice exists, MAX returns DBNull and CInt
        ' throws.
        Return CInt(Leer("SELECT MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'POS'").Rows(0)(0))
    End Function

    ''' <summary>Types a document number into TextBox52 and presses Enter.</summary>
    Private Shared Sub Cargar(f As Form, numero As Integer)
        ' TextBox52 holds the document number. Enter loads that document into the form, as the
        ' following assertions on its lines and totals show.
        Dim tb = Ctl(Of TextBox)(f, "TextBox52")
        tb.Text = numero.ToString()
        Tecla(tb, Keys.Enter)
    End Sub

    <Fact>
    Public Sub AnInvoiceWithTwoLinesIsSavedWithItsTotalsAndPrinted()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Buscar(f, "TB_14", "PRUEBA")
                       ' Picking PRUEBA fills Lb_12 with the customer code "2", the same value the
                       ' order and note tests find in the CLIENTE column.
                       Assert.Equal("2", Ctl(Of Label)(f, "Lb_12").Text)
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
                       Linea(f, "GRAVADO", "2")
                       ' The second product is picked with a double-click.
                       Buscar(f, "TB_16", "EXCLUIDO", conDobleClic:=True)
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "1")
                       Assert.Equal(2, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                       ' The asserted totals imply that GRAVADO sells at 10000 plus 19% and
                       ' EXCLUIDO at 5000 with no tax: 2 × 10000 × 1.19 = 23800, plus 5000, gives
                       ' 28800.
                       Assert.Equal(FormatNumber(28800, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       ' The printout state is taken before Alt+A so that TextoImpreso can look
                       ' for the text the save prints.
                       Dim antes = Impresos()
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Dim impreso = TextoImpreso(antes, "PRODUCTO GRAVADO")
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                       Dim cab = Leer("SELECT DOC_COMP, TIP_CONS, CLIENTE, TOTAL_FACT, VALT1 FROM cr_table7 WHERE COMPANY = 'CR001'")
                       ' Exactly one header is expected, so company CR001 must have no invoice at
                       ' the start of the test.
                       Assert.Equal(1, cab.Rows.Count)
                       Assert.Equal(28800.0, CDbl(cab.Rows(0)("TOTAL_FACT")))
                       ' ORDENPTOS keeps the entry order, so row 0 is the GRAVADO line and its
                       ' VALOR7 holds the quantity 2.
                       Dim det = Leer("SELECT PTO, VALOR1, VALOR7, IVA_PTO FROM cr_table7det ORDER BY ORDENPTOS")
                       Assert.Equal(2, det.Rows.Count)
                       Assert.Equal("CR001101", det.Rows(0)("PTO"))
                       Assert.Equal(2.0, CDbl(det.Rows(0)("VALOR7")))
                       Assert.Contains("PRODUCTO GRAVADO", impreso)
                       ' The printout shows the total with comma thousands separators and two
                       ' decimals.
                       Assert.True(impreso.Contains("28,800.00"), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub
    <Fact>
    Public Sub AnInvoiceIsLoadedByNumberReprintedEditedAndCleared()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       ' The invoice is saved first and then loaded back by its number, so
                       ' everything that follows works on stored data.
                       Dim n = Facturar(f, "GRAVADO", "2", "EXCLUIDO", "1")
                       Cargar(f, n)
                       Dim lineas = Ctl(Of ListView)(f, "rLbx_2")
                       Assert.Equal(2, lineas.Items.Count)
                       Assert.Equal("CLIENTE DE PRUEBA", Ctl(Of TextBox)(f, "TB_14").Text)
                       Assert.Equal(FormatNumber(28800, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       Dim antes = Impresos()
                       Responder("Yes")
                       Tecla(f, Keys.I Or Keys.Alt)
                       TextoImpreso(antes, "FACTURA DE VENTA POS No. " & n)
                       ' Selecting a row and typing into TB_8 changes that line's quantity; the
                       ' second row is then selected so that Delete removes EXCLUIDO.
                       lineas.Items(0).Selected = True
                       Escribir(Ctl(Of TextBox)(f, "TB_8"), "3")
                       lineas.Items(1).Selected = True
                       Tecla(lineas, Keys.Delete)
                       ' 3 × 10000 × 1.19 = 35700, and the deleted EXCLUIDO line no longer counts.
                       Assert.Equal(FormatNumber(35700, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       ' Two answers are given because saving a loaded invoice is expected to ask
                       ' twice.
                       Responder("OK", "Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                       ' The join on DOCUMENT checks that the edit rewrote invoice n in place: one
                       ' detail row with quantity 3 and the new total, with no new number.
                       Dim det = Leer("SELECT B.VALOR7, A.TOTAL_FACT FROM cr_table7 A, cr_table7det B WHERE B.DOCUMENT = A.DOCUMENT AND A.COMPANY = 'CR001' AND A.TIP_CONS = 'POS' AND A.DOC_COMP = @p0", n)
                       Assert.Equal(1, det.Rows.Count)
                       Assert.Equal(3.0, CDbl(det.Rows(0)(0)))
                       Assert.Equal(35700.0, CDbl(det.Rows(0)(1)))
                       Buscar(f, "TB_14", "PRUEBA")
                       Linea(f, "GRAVADO", "1")
                       ' Alt+L clears the form, emptying the lines and the customer box.
                       Tecla(f, Keys.L Or Keys.Alt)
                       Assert.Equal(0, lineas.Items.Count)
                       Assert.Equal("", Ctl(Of TextBox)(f, "TB_14").Text)
                       ' With no customer picked, the line takes the shop's default customer.
                       Linea(f, "GRAVADO", "1")
                       Assert.Equal("CONSUMIDOR FINAL", Ctl(Of TextBox)(f, "TB_14").Text)
                       Assert.Equal("222222222222", Ctl(Of Label)(f, "Lb_46").Text)
                       ' A number typed with a letter is refused when printing starts.
                       Ctl(Of TextBox)(f, "TextBox52").Text = "A1"
                       Tecla(f, Keys.I Or Keys.Alt)
                       Assert.Contains(aviso17, Mensajes)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AVoidedInvoiceIsRecovered()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Dim n = Facturar(f, "GRAVADO", "1")
                       Cargar(f, n)
                       ' Both answers are given before Alt+X: the confirmation and then the reason
                       ' for voiding, which is stored in CAUSE ANNUL.
                       Responder("Yes", "ERROR DE DIGITACION")
                       Tecla(f, Keys.X Or Keys.Alt)
                       ' A function rather than a value, so each call queries again and sees the
                       ' current state. ISNULL turns a cleared ANNUL into "" for the comparison
                       ' below.
                       Dim estado = Function() Leer("SELECT ISNULL(ANNUL, ''), [CAUSE ANNUL] FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'POS' AND DOC_COMP = @p0", n).Rows(0)
                       Assert.Equal("S", estado()(0))
                       Assert.Equal("ERROR DE DIGITACION", estado()(1))
                       Cargar(f, n)
                       ' Loading a voided invoice shows a message that includes the stored reason.
                       Assert.Contains(Mensajes, Function(m) m.Contains("ERROR DE DIGITACION"))
                       Responder("Yes")
                       ' Button1 on the loaded voided invoice clears ANNUL, which is the recovery
                       ' the test checks.
                       Clic(Ctl(Of Button)(f, "Button1"))
                       Assert.Equal("", estado()(0))
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub

    <Fact>
    Public Sub InvoicesAreNumberedPerSeriesAndTheLastOneMovesToAnotherSeries()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Dim a = Facturar(f, "GRAVADO", "1")
                       Dim b = Facturar(f, "EXCLUIDO", "1")
                       ' Consecutive saves in the POS series get consecutive numbers.
                       Assert.Equal(a + 1, b)
                       ' The expected FE number is read before the move. ISNULL makes an empty FE
                       ' series give 0, so the expected number is then 1.
                       Dim fe = CInt(Leer("SELECT ISNULL(MAX(DOC_COMP), 0) FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE'").Rows(0)(0)) + 1
                       Cargar(f, b)
                       Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "FE"
                       Responder("Yes")
                       ' Alt+T moves the loaded invoice to the series chosen in CB_39 and reports
                       ' the number it gets there.
                       Tecla(f, Keys.T Or Keys.Alt)
                       Assert.Contains("El nuevo consecutivo de esta venta es el " & fe, Mensajes)
                       Assert.Equal(1, Leer("SELECT COUNT(*) FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE' AND DOC_COMP = @p0", fe).Rows(0)(0))
                       Tecla(f, Keys.L Or Keys.Alt)
                       Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "POS"
                       ' After b moved to FE, the next POS invoice takes number b again, so moving
                       ' the last invoice frees its number.
                       Assert.Equal(b, Facturar(f, "GRAVADO", "1"))
                       Cargar(f, a)
                       Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "FE"
                       ' Invoice a is no longer the last POS invoice, so its move is refused with
                       ' av_225.
                       Tecla(f, Keys.T Or Keys.Alt)
                       Assert.Contains(av_225, Mensajes)
                       Tecla(f, Keys.L Or Keys.Alt)
                       ' A number that is not found leaves no invoice loaded, so Alt+T moves nothing.
                       Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "POS"
                       ' This loads the POS invoice re-issued as b in the step above, which has
                       ' one line.
                       Cargar(f, b)
                       Assert.Equal(1, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                       Cargar(f, 99999)
                       Assert.Contains(av_97, Mensajes)
                       Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "FE"
                       Responder("Yes")
                       Tecla(f, Keys.T Or Keys.Alt)
                       ' Invoice b is still in POS after the failed load and Alt+T, so the earlier
                       ' loaded invoice was not moved.
                       Assert.Equal(1, Leer("SELECT COUNT(*) FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'POS' AND DOC_COMP = @p0", b).Rows(0)(0))
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub

    <Fact>
    Public Sub CashGivesTheChangeStoredWithTheInvoice()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Buscar(f, "TB_14", "PRUEBA")
                       Linea(f, "GRAVADO", "1")
                       ' Alt+4 opens the CASH form with the amount due: one GRAVADO at 10000 ×
                       ' 1.19 = 11900, shown with no decimals.
                       Tecla(f, Keys.D4 Or Keys.Alt)
                       Dim caja = Abierto("CASH")
                       Assert.Equal(FormatNumber(11900, 0), Ctl(Of Label)(caja, "Lb_1").Text)
                       Dim pago = Ctl(Of TextBox)(caja, "TB_2")
                       pago.Text = "20000"
                       Tecla(pago, Keys.Enter)
                       ' The change is the amount paid minus the amount due: 20000 − 11900 = 8100.
                       Assert.Equal(FormatNumber(8100, 0), Ctl(Of Label)(caja, "Lb_3").Text)
                       ' Alt+Q leaves CASH. The header boxes are then filled on PEDIDO and the
                       ' invoice is saved.
                       Tecla(caja, Keys.Q Or Keys.Alt)
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' VALT3 of the newest header by DOCUMENT holds the amount paid, 20000, not
                       ' the change.
                       Assert.Equal(20000.0, CDbl(Leer("SELECT TOP 1 VALT3 FROM cr_table7 WHERE COMPANY = 'CR001' ORDER BY DOCUMENT DESC").Rows(0)(0)))
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnInvoiceWithoutLinesOrWithoutItsBankIsRefused()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       ' Counts every header in cr_table7, so any invoice saved by the refused
                       ' attempts would raise it.
                       Dim cuenta = Function() CInt(Leer("SELECT COUNT(*) FROM cr_table7").Rows(0)(0))
                       Dim antes = cuenta()
                       Buscar(f, "TB_14", "PRUEBA")
                       ' With a customer but no lines, saving is refused with av_105. No answer is
                       ' given beforehand.
                       Tecla(f, Keys.A Or Keys.Alt)
                       Assert.Contains(av_105, Mensajes)
                       Linea(f, "GRAVADO", "1")
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' CB_30 was left empty, so the refusal names the bank between aviso9 and
                       ' aviso10.
                       Assert.Contains(aviso9 & " BANCO " & aviso10, Mensajes)
                       Assert.Equal(antes, cuenta())
                   End Sub)
    End Sub

    <Fact>
    Public Sub DiscountAndWithholdingLowerTheTotalAndAnUnknownCustomerOffersItsForm()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Buscar(f, "TB_14", "PRUEBA")
                       Linea(f, "GRAVADO", "2")
                       Linea(f, "EXCLUIDO", "1")
                       Escribir(Ctl(Of TextBox)(f, "TB_42"), "10")
                       Escribir(Ctl(Of TextBox)(f, "TB_36"), "2.5")
                       ' The 10% discount applies to the 25000 subtotal (20000 + 5000), giving
                       ' 22500. Tax is 19% of the discounted GRAVADO part: 18000 × 0.19 = 3420.
                       Assert.Equal(FormatNumber(22500, 2), Ctl(Of Label)(f, "Lb_43").Text)
                       Assert.Equal(FormatNumber(3420, 2), Ctl(Of Label)(f, "Lb_18").Text)
                       ' 22500 + 3420 = 25920, less a 2.5% withholding on 22500 (562.5), gives
                       ' 25357.5.
                       Assert.Equal(FormatNumber(25357.5, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       ' Clearing the withholding box takes the withholding off the total again.
                       Escribir(Ctl(Of TextBox)(f, "TB_36"), "")
                       Assert.Equal(FormatNumber(25920, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       Tecla(f, Keys.L Or Keys.Alt)
                       ' A customer stored without NIT brings its own discount all the same.
                       Leer("INSERT INTO cr_table2 (DOCUMENT, NAME, APTO, COMPANY, TIPO, DCTO_CCIAL, ACTIVO) VALUES ('CR001_77', 'CLIENTE SIN NIT', '77', 'CR001', 'D', 7, '1')")
                       Buscar(f, "TB_14", "SIN NIT")
                       Assert.Equal(FormatNumber(7, 2), Ctl(Of TextBox)(f, "TB_42").Text)
                       Tecla(f, Keys.L Or Keys.Alt)
                       ' The "Yes" is given before searching for an unknown name, so the program
                       ' goes on to the CLIENTE form. Its nameform is "USUARIOS", and newClient
                       ' carries the typed name.
                       Responder("Yes")
                       Buscar(f, "TB_14", "NADIE")
                       Dim cliente = CType(Abierto("CLIENTE"), CalvaTo.CLIENTE)
                       Assert.Equal("USUARIOS", cliente.nameform)
                       Assert.Equal("NADIE", newClient)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AProductWithoutStockIsNotSoldWhereStockIsControlled()
        EnPrograma(Sub()
                       ' The setting is changed before Abrir logs in, and the login uses a
                       ' different user.
                       Leer("UPDATE cr_table1 SET TIP_INV = 'C' WHERE COMPANY = 'CR024'")
                       Dim f = Abrir("CBTf4", "etiquetas@calvato.co")
                       Buscar(f, "TB_14", "PRUEBA")
                       Linea(f, "GRAVADO", "1")
                       ' The product line is refused with av_245 and nothing is added to the list.
                       Assert.Contains(av_245, Mensajes)
                       Assert.Equal(0, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub F8ChangesTheLastLineWhereTheBusinessAllowsIt()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4", "precios@calvato.co")
                       Buscar(f, "TB_14", "PRUEBA")
                       Linea(f, "GRAVADO", "3")
                       ' The answer 12000 is given before F8 and becomes the new price of the last
                       ' line.
                       Responder("12000")
                       Tecla(f, Keys.F8)
                       Dim fila = Ctl(Of ListView)(f, "rLbx_2").Items(0)
                       ' Sub-items 3, 4 and 5 are quantity, price and line total: 3 × 12000 =
                       ' 36000, and 36000 × 1.19 = 42840.
                       Assert.Equal(FormatNumber(3, 2), fila.SubItems(3).Text)
                       Assert.Equal(FormatNumber(12000, 2), fila.SubItems(4).Text)
                       Assert.Equal(FormatNumber(36000, 2), fila.SubItems(5).Text)
                       Assert.Equal(FormatNumber(42840, 2), Ctl(Of Label)(f, "Lb_15").Text)
                   End Sub)
    End Sub
    <Fact>
    Public Sub AnOrderIsSavedLoadedPrintedAndVoided()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf21")
                       Buscar(f, "TB_14", "PRUEBA")
                       ' An order line is entered with its price typed in TB_9: 2 × 10000 = 20000.
                       Linea(f, "GRAVADO", "2", "10000")
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' The order number is the highest DOC_COMP of company CR001 in cr_table22,
                       ' the order table.
                       Dim n = CInt(Leer("SELECT MAX(DOC_COMP) FROM cr_table22 WHERE COMPANY = 'CR001'").Rows(0)(0))
                       Cargar(f, n)
                       Assert.Equal(1, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                       Dim impreso = Imprimir(Sub() Tecla(f, Keys.I Or Keys.Alt), "PEDIDO No. " & n)
                       Assert.Contains("20,000.00", impreso)
                       Responder("Yes", "CLIENTE CANCELA")
                       Tecla(f, Keys.X Or Keys.Alt)
                       Dim cab = Leer("SELECT ANNUL, TOTAL_PED, CLIENTE FROM cr_table22 WHERE COMPANY = 'CR001' AND DOC_COMP = @p0", n).Rows(0)
                       Assert.Equal("S", cab(0))
                       ' Voiding marks ANNUL and keeps the stored total of 20000 and customer "2".
                       Assert.Equal(20000.0, CDbl(cab(1)))
                       Assert.Equal("2", cab(2))
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub
    <Fact>
    Public Sub CreditAndDebitNotesTakeTheInvoiceLinesAndAreVoided()
        EnPrograma(Sub()
                       ' One invoice with the same two lines as the first test is shared by both
                       ' notes.
                       Dim n = Facturar(Abrir("CBTf4"), "GRAVADO", "2", "EXCLUIDO", "1")
                       ' Each entry names the menu button, header table, total column and printed
                       ' title of one note kind. The detail table is the header name with "det"
                       ' added.
                       For Each nota In {New With {.Boton = "CBTf5", .Tabla = "cr_table9", .Total = "TOTAL_NC", .Titulo = "NOTA CRÉDITO"},
                                         New With {.Boton = "CBTf8", .Tabla = "cr_table34", .Total = "TOTAL_ND", .Titulo = "NOTA DÉBITO"}}
                           ' PEDIDO is closed before it is opened again from the menu, so Abierto
                           ' finds the form for the new note. The first pass closes the invoice
                           ' form.
                           Abierto("PEDIDO").Close()
                           Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                           Clic(Ctl(Of Button)(Abierto("SubMenu_2"), nota.Boton))
                           Dim f = Abierto("PEDIDO")
                           Dim factura = Ctl(Of TextBox)(f, "TB_1")
                           factura.Text = n.ToString()
                           Responder("Yes")
                           ' Enter on the invoice number box TB_1 copies the invoice's two lines
                           ' and its 28800 total into the note.
                           Tecla(factura, Keys.Enter)
                           Assert.Equal(2, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                           Assert.Equal(FormatNumber(28800, 2), Ctl(Of Label)(f, "Lb_15").Text)
                           Ctl(Of ComboBox)(f, "CB_51").SelectedIndex = 0
                           Responder("Yes")
                           Tecla(f, Keys.A Or Keys.Alt)
                           ' The newest header by DOCUMENT is taken as the note just saved. Its
                           ' DOCUMENT links it to the detail rows.
                           Dim cab = Leer("SELECT TOP 1 DOC_COMP, CLIENTE, " & nota.Total & ", DOCUMENT FROM " & nota.Tabla & " WHERE COMPANY = 'CR001' ORDER BY DOCUMENT DESC").Rows(0)
                           Assert.Equal("2", cab(1))
                           Assert.Equal(28800.0, CDbl(cab(2)))
                           Dim det = Leer("SELECT FACTURA, PTO FROM " & nota.Tabla & "det WHERE DOCUMENT = @p0", cab(3))
                           Assert.Equal(2, det.Rows.Count)
                           ' Each detail row keeps the invoice number it came from in FACTURA.
                           Assert.Equal(n.ToString(), det.Rows(0)(0))
                           ' Printed from DIALOGO1 right after the save, then again from the note loaded by its number.
                           Dim impreso = Imprimir(Sub() Clic(Ctl(Of Button)(Abierto("DIALOGO1"), "CBTf1")), nota.Titulo & " No. " & cab(0).ToString())
                           ' " +" allows any run of spaces between the printed columns.
                           Assert.Matches("PRODUCTO GRAVADO +2 +10,000.00 +20,000.00", impreso)
                           Assert.Matches("TOTAL " & nota.Titulo & " +28,800.00", impreso)
                           Cargar(f, CInt(cab(0)))
                           Assert.Equal(FormatNumber(28800, 2), Ctl(Of Label)(f, "Lb_15").Text)
                           ' Voiding asks for confirmation and then the reason, and both answers
                           ' are given before Alt+X.
                           Responder("Yes", "DEVOLUCION ERRADA")
                           Tecla(f, Keys.X Or Keys.Alt)
                           Assert.Equal("S", Leer("SELECT ANNUL FROM " & nota.Tabla & " WHERE DOCUMENT = @p0", cab(3)).Rows(0)(0))
                           Cargar(f, CInt(cab(0)))
                           impreso = Imprimir(Sub()
                                                  Tecla(f, Keys.I Or Keys.Alt)
                                                  Clic(Ctl(Of Button)(Abierto("DIALOGO1"), "CBTf1"))
                                              End Sub, nota.Titulo & " No. " & cab(0).ToString())
                           Assert.Contains("ANULADA", impreso)
                           Assert.Contains("PRODUCTO EXCLUIDO", impreso)
                       Next
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub

    <Fact>
    Public Sub PricesAreChangedWhileBuying()
        EnPrograma(Sub()
                       Entrar(Catalogo, "pedidos@calvato.co")
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf4"))
                       ' This path opens PEDIDO for purchases through SubMenu_3, not SubMenu_2, so
                       ' Abrir is not used.
                       Clic(Ctl(Of Button)(Abierto("SubMenu_3"), "CBTf11"))
                       Dim f = Abierto("PEDIDO")
                       Responder("Yes")
                       Buscar(f, "TB_14", "PROVEEDOR")
                       ' A purchase cost of 7000 is entered for GRAVADO, and the CHANGE_PRICES
                       ' form opens after the line is added.
                       Linea(f, "GRAVADO", "5", "7000")
                       Dim precios = Abierto("CHANGE_PRICES")
                       Escribir(Ctl(Of TextBox)(precios, "TB_4"), "15000")
                       Escribir(Ctl(Of TextBox)(precios, "TB_9"), "13000")
                       Responder("Yes")
                       ' Alt+A saves the two new prices in TB_4 and TB_9, which are read back from
                       ' the product's VALOR1 and VALOR2.
                       Tecla(precios, Keys.A Or Keys.Alt)
                       Dim producto = Leer("Select VALOR1, VALOR2 from cr_table5 WHERE DOCUMENT = 'CR020101'").Rows(0)
                       Assert.Equal(15000.0, CDbl(producto(0)))
                       Assert.Equal(13000.0, CDbl(producto(1)))
                       Assert.True(SinErrores())
                   End Sub)
    End Sub
End Class
