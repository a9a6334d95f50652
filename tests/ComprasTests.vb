Imports System.Data.SqlClient

' Buying and stock: PEDIDO in its purchase modes (SubMenu_3), CODIGOS and BARCODE.
Public Class ComprasTests
    ''' <summary>
    ''' Every query run through Valor and every Entrar call in these tests uses this catalog.
    ''' </summary>
    Private Const Catalogo As String = "compras"

    ''' <summary>
    ''' Runs one statement on a new connection and returns the first column of the first row, or
    ''' Nothing when there is no row. The seeding INSERTs also go through here, and their result is
    ''' ignored.
    ''' </summary>
    Private Shared Function Valor(sql As String, ParamArray args() As Object) As Object
        Using cn As New SqlConnection("data source=" & Servidor & ";initial catalog=" & Catalogo & ";user id=sa;password=clave")
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                ' Arguments are bound by position, so args(0) fills @p0 and args(1) fills @p1. A
                ' placeholder in the SQL with no matching argument makes SQL Server reject the
                ' statement.
                For i = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' PEDIDO in the mode of SubMenu_3's key (Alt+3 on the menu, then Alt+key).
    Private Shared Function Abrir(atajo As Keys) As Form
        ' The two presses must come in this order, because SubMenu_3 is reached from inicio and
        ' PEDIDO from SubMenu_3. In the tests below, atajo D1 gives an order, D2 a purchase, D3 a
        ' return, D4 an adjustment and D6 a transfer.
        Tecla(Abierto("inicio"), Keys.D3 Or Keys.Alt)
        Tecla(Abierto("SubMenu_3"), atajo Or Keys.Alt)
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>
    ''' Chooses the product through TB_16, then types the values. Linea(p, "GRAVADO", "2", "5000")
    ''' writes 2 in TB_8 and 5000 in TB_9, while Linea(p, "GRAVADO", "4") writes only 4, in TB_9.
    ''' </summary>
    Private Shared Sub Linea(p As Form, producto As String, ParamArray valores() As String)
        Buscar(p, "TB_16", producto)
        ' Any count other than two maps to TB_9 alone. With three values only the first is typed,
        ' and with none valores(0) throws.
        Dim cajas = If(valores.Length = 2, {"TB_8", "TB_9"}, {"TB_9"})
        For i = 0 To cajas.Length - 1
            Escribir(Ctl(Of TextBox)(p, cajas(i)), valores(i))
        Next
    End Sub

    ' A purchase from the test supplier of the lines given (product, quantity, cost, ...), saved
    ' with Alt+A without printing; its number stays in TextBox52. Returns PEDIDO.
    Private Shared Function Comprar(ParamArray lineas() As String) As Form
        ' The arguments are read as flat triples of product, quantity and cost. For example,
        ' ("CAMISA","2","15000","GORRA","1","10000") gives two lines. A length that is not a
        ' multiple of three throws on lineas(i + 1) or lineas(i + 2).
        Dim p = Abrir(Keys.D2)
        Buscar(p, "TB_14", "PROVEEDOR")
        ' TB_1 holds the supplier's invoice number; in the first test the "777" typed here is
        ' found again as FACTURA.
        Escribir(Ctl(Of TextBox)(p, "TB_1"), "501")
        ' In purchase mode CB_31 is the payment term, later read as FORMA_PAGO, and "0" is the
        ' cash case paired with the CAJA account.
        Ctl(Of ComboBox)(p, "CB_31").Text = "0"
        Ctl(Of ComboBox)(p, "CB_30").Text = "CAJA"
        For i = 0 To lineas.Length - 1 Step 3
            Linea(p, lineas(i), lineas(i + 1), lineas(i + 2))
        Next
        ' The answers are queued before the key that raises the prompts. The second one, "No",
        ' declines printing; the first test answers "Yes" there and gets a printout.
        Responder("Yes", "No", "OK", "Yes")
        Tecla(p, Keys.A Or Keys.Alt)
        Return p
    End Function

    ''' <summary>
    ''' ISNULL turns a product with no movements into 0, so CDbl never receives DBNull. The view is
    ''' queried with the company prepended (CR001101), whereas the plain tables store PTO as '101'.
    ''' </summary>
    Private Shared Function Existencia(producto As String) As Double
        Return CDbl(Valor("SELECT ISNULL(SUM(CANT), 0) FROM cr_view1 WHERE PTO = @p0", producto))
    End Function

    <Fact>
    Public Sub APurchaseWithTwoLinesRaisesTheStockAndPrints()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' Stock is read before buying, so the checks test the change rather than an
                       ' absolute level the catalog may already differ on.
                       Dim gravado = Existencia("CR001101"), excluido = Existencia("CR001102")
                       Dim p = Abrir(Keys.D2)
                       Buscar(p, "TB_14", "PROVEEDOR")
                       Escribir(Ctl(Of TextBox)(p, "TB_1"), "777")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(p, "CB_30").Text = "CAJA"
                       ' The totals follow from 2 × 5000 + 3 × 2000 = 16000, the VALOR1 expected
                       ' below.
                       Linea(p, "GRAVADO", "2", "5000")
                       Linea(p, "EXCLUIDO", "3", "2000")
                       Responder("Yes", "Yes", "OK", "Yes")
                       ' The save key runs inside Imprimir, so the printout titled COMPRA A
                       ' PROVEEDOR is captured as impreso.
                       Dim impreso = Imprimir(Sub() Tecla(p, Keys.A Or Keys.Alt), "COMPRA A PROVEEDOR")
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       ' The saved purchase number is read back from TextBox52 and used as
                       ' DOC_COMP in the query.
                       Dim numero = CType(p, CalvaTo.PEDIDO).TextBox52.Text
                       Assert.Equal(16000.0, Valor("SELECT VALOR1 FROM cr_table16 WHERE COMPANY = 'CR001' AND TIPO = 'C' AND DOC_COMP = @p0 AND PROVEEDOR = '900555111' AND FACTURA = '777'", numero))
                       Assert.Equal(gravado + 2, Existencia("CR001101"))
                       Assert.Equal(excluido + 3, Existencia("CR001102"))
                       Assert.Contains("Compra No. " & numero, impreso)
                       Assert.Contains("PRODUCTO EXCLUIDO", impreso)
                       Assert.Contains("19,040.00", impreso)
                   End Sub)
    End Sub

    <Fact>
    Public Sub APurchaseLoadedByNumberIsVoidedAndRecovered()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim p = Comprar("GRAVADO", "5", "4000")
                       Dim numero = CType(p, CalvaTo.PEDIDO).TextBox52.Text
                       ' Stock is read after the purchase, so stock - 5 is the level before buying
                       ' and the void must undo exactly the 5 units.
                       Dim stock = Existencia("CR001101")
                       ' Alt+L switches to loading by number, and typing the number then pressing
                       ' Enter brings the saved lines back.
                       Tecla(p, Keys.L Or Keys.Alt)
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = numero
                       Tecla(caja, Keys.Enter)
                       ' Column 1 of the first row holds the product code, 101 for GRAVADO.
                       Assert.Equal("101", Ctl(Of ListView)(p, "rLbx_2").Items(0).SubItems(1).Text)
                       ' The second answer is the reason for voiding, given before Alt+X asks for
                       ' it.
                       Responder("Yes", "Proveedor equivocado", "OK")
                       Tecla(p, Keys.X Or Keys.Alt)
                       ' ANNUL 'S' marks the voided purchase, and its 5 units leave the stock.
                       Assert.Equal("S", Valor("SELECT ANNUL FROM cr_table16 WHERE COMPANY = 'CR001' AND TIPO = 'C' AND DOC_COMP = @p0", numero))
                       Assert.Equal(stock - 5, Existencia("CR001101"))
                       ' Button1 recovers the voided purchase whose number is in TextBox52,
                       ' putting the stock back to where it stood after buying.
                       caja.Text = numero
                       Responder("Yes", "OK")
                       Clic(Ctl(Of Button)(p, "Button1"))
                       Assert.Equal(stock, Existencia("CR001101"))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub APurchaseOrderKeepsItsSupplierAndIsLoadedByNumber()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim p = Abrir(Keys.D1)
                       Buscar(p, "TB_14", "PROVEEDOR")
                       ' In order mode a term of 30 is set and no invoice number is typed; the
                       ' query below finds the order by this term.
                       Ctl(Of ComboBox)(p, "CB_31").Text = "30"
                       Buscar(p, "TB_16", "SERVICIO")
                       ' TB_8 is written directly here, unlike Linea's one-value case, which fills
                       ' only TB_9.
                       Escribir(Ctl(Of TextBox)(p, "TB_8"), "6")
                       Responder("Yes", "No", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       ' The newest order for this supplier and term is taken as the one just
                       ' saved. ToString is needed because Valor returns Object.
                       Dim numero = Valor("SELECT MAX(DOC_COMP) FROM cr_table29 WHERE COMPANY = 'CR001' AND PROVEEDOR = '900555111' AND FORMA_PAGO = '30'")
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = numero.ToString()
                       Tecla(caja, Keys.Enter)
                       Assert.Equal("900555111", Ctl(Of Label)(p, "Lb_12").Text)
                       ' Column 3 shows the quantity formatted with two decimals.
                       Assert.Equal("6.00", Ctl(Of ListView)(p, "rLbx_2").Items(0).SubItems(3).Text)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AReturnToTheSupplierTakesTheStockOutAndIsLoadedByNumber()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim compra = CType(Comprar("EXCLUIDO", "4", "2500"), CalvaTo.PEDIDO).TextBox52.Text
                       Dim stock = Existencia("CR001102")
                       ' PEDIDO is closed first so that the Abierto inside Abrir meets only the
                       ' return-mode form.
                       Abierto("PEDIDO").Close()
                       Dim p = Abrir(Keys.D3)
                       Dim tb1 = Ctl(Of TextBox)(p, "TB_1")
                       ' Entering the purchase number in TB_1 loads that purchase, and its
                       ' supplier name appears in TB_14.
                       tb1.Text = compra
                       Tecla(tb1, Keys.Enter)
                       Assert.Equal("PROVEEDOR DE PRUEBA", Ctl(Of TextBox)(p, "TB_14").Text)
                       Linea(p, "EXCLUIDO", "1", "2500")
                       Responder("Yes", "No", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       Assert.Equal(stock - 1, Existencia("CR001102"))
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       ' The return number is found by joining the note header to the detail lines
                       ' that point at this purchase.
                       caja.Text = Valor("SELECT MAX(A17.DOC_COMP) FROM cr_table17 A17, cr_table17det B17 WHERE A17.DOCUMENT = B17.DOCUMENT AND B17.COMPRA = @p0", compra).ToString()
                       ' Another terminal saved a note under the same number at the same time.
                       Valor("INSERT INTO cr_table17 (DOC_COMP, COMPANY, ANNUL, PROVEEDOR, IVA, TOTAL_ND) VALUES (@p0, 'CR001', '', '900555111', 19, 11900) " &
                             "INSERT INTO cr_table17det (DOCUMENT, COMPANY, COMPRA, PTO, PRECIO, CANT) SELECT MAX(DOCUMENT), 'CR001', '999', 'CR001101', 10000, 1 FROM cr_table17", CInt(caja.Text))
                       ' The seeded note shares DOC_COMP with the real return but refers to
                       ' purchase 999. Loading must still show a single row, and that row must be
                       ' from this purchase. MAX(DOCUMENT) ties the seeded detail to the header
                       ' inserted just before it.
                       Tecla(caja, Keys.Enter)
                       Assert.Equal(1, Ctl(Of ListView)(p, "rLbx_2").Items.Count)
                       Assert.Equal(compra, Ctl(Of ListView)(p, "rLbx_2").Items(0).SubItems(1).Text)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AProductCompositionIsSavedChangedAndDeleted()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' The composition form is PEDIDO reached through SubMenu_1 key 3, not
                       ' through Abrir. Its lines carry only a quantity, which lands in TB_9.
                       Tecla(Abierto("inicio"), Keys.D1 Or Keys.Alt)
                       Tecla(Abierto("SubMenu_1"), Keys.D3 Or Keys.Alt)
                       Dim p = Abierto("PEDIDO")
                       Buscar(p, "TB_14", "SERVICIO")
                       Linea(p, "GRAVADO", "2")
                       Linea(p, "EXCLUIDO", "1")
                       Responder("Yes", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       ' Looking up SERVICIO again reloads its saved composition, which must have
                       ' the two lines.
                       Buscar(p, "TB_14", "SERVICIO")
                       Dim lineas = Ctl(Of ListView)(p, "rLbx_2")
                       Assert.Equal(2, lineas.Items.Count)
                       ' The second line is taken off the list itself, so saving must rewrite the
                       ' detail from what the list holds.
                       lineas.Items.RemoveAt(1)
                       Responder("OK", "Yes", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       ' After the change a single detail row remains, and deleting with Alt+X
                       ' below removes it as well.
                       Assert.Equal(1, CInt(Valor("SELECT COUNT(*) FROM cr_table5det WHERE DOCUMENT = 'CR001103'")))
                       Buscar(p, "TB_14", "SERVICIO")
                       Responder("Yes", "OK")
                       Tecla(p, Keys.X Or Keys.Alt)
                       Assert.Equal(0, CInt(Valor("SELECT COUNT(*) FROM cr_table5det WHERE DOCUMENT = 'CR001103'")))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ATransferMovesTheLinesBetweenWarehouses()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim p = Abrir(Keys.D6)
                       ' In transfer mode CB_31 is the source warehouse and CB_45 the destination,
                       ' stored as BODSAL and BODENT.
                       Ctl(Of ComboBox)(p, "CB_31").Text = "1"
                       Ctl(Of ComboBox)(p, "CB_45").Text = "2"
                       Linea(p, "GRAVADO", "4")
                       Responder("Yes", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       Assert.Equal(4.0, Valor("SELECT CANT FROM cr_table20 WHERE COMPANY = 'CR001' AND PTO = '101' AND BODSAL = '1' AND BODENT = '2'"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnAdjustmentTakesStockOutOfAWarehouse()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim stock = Existencia("CR001102")
                       Dim p = Abrir(Keys.D4)
                       ' The observation in TB_10 is saved as OBSERV, and the query below uses it
                       ' to find this adjustment.
                       Escribir(Ctl(Of TextBox)(p, "TB_10"), "Conteo fisico")
                       ' A negative quantity is stored as is (-2) and lowers the stock by 2 in
                       ' warehouse 1.
                       Linea(p, "EXCLUIDO", "-2")
                       Responder("Yes", "OK")
                       Tecla(p, Keys.A Or Keys.Alt)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       Assert.Equal(-2.0, Valor("SELECT CANT FROM cr_table18 WHERE COMPANY = 'CR001' AND PTO = '102' AND BODEGA = '1' AND OBSERV = 'Conteo fisico'"))
                       Assert.Equal(stock - 2, Existencia("CR001102"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub SerialNumbersOfAPurchaseLineAreSavedAndARepeatedOneIsRefused()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim p = Comprar("EXCLUIDO", "2", "3000")
                       Dim numero = CType(p, CalvaTo.PEDIDO).TextBox52.Text
                       Dim lineas = Ctl(Of ListView)(p, "rLbx_2")
                       lineas.Items(0).Selected = True
                       DobleClic(lineas)
                       Dim codigos = Abierto("CODIGOS")
                       ' The serials contain the purchase number, so each run uses fresh ones. The
                       ' third serial repeats the first, and the list must keep only two.
                       For Each serial In {"SN-" & numero & "-1", "SN-" & numero & "-2", "SN-" & numero & "-1"}
                           Escribir(Ctl(Of TextBox)(codigos, "TB_37"), serial)
                       Next
                       Assert.Equal(2, Ctl(Of ListView)(codigos, "rLbx_2").Items.Count)
                       Responder("Yes", "OK")
                       Tecla(codigos, Keys.A Or Keys.Alt)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       ' Both serials are stored against the purchase number and the line's
                       ' product 102.
                       Assert.Equal(2, CInt(Valor("SELECT COUNT(*) FROM cr_table16det2 WHERE COMPANY = 'CR001' AND DOC_COMP = @p0 AND PTO = '102' AND CODE1 LIKE 'SN-%'", numero)))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheInventoryCountKeepsTheScannedCodesUntilDeleted()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' A code is seeded as if it came from a purchase, so the inventory count
                       ' has a known code to accept.
                       Valor("INSERT INTO cr_table16det2 (DOC_COMP, COMPANY, PTO, CODE1, CODE2, USUARIO) VALUES (1, 'CR001', '101', 'IMEI-777', '', 'admin@calvato.co')")
                       ' CODIGOS is opened again through SubMenu_3 key 7 before each of the save,
                       ' load and delete steps.
                       Dim abrir = Function()
                                       Tecla(Abierto("inicio"), Keys.D3 Or Keys.Alt)
                                       Tecla(Abierto("SubMenu_3"), Keys.D7 Or Keys.Alt)
                                       Return Abierto("CODIGOS")
                                   End Function
                       Dim codigos = abrir()
                       ' NO-EXISTE has no stored purchase code and stays out of the list, so only
                       ' IMEI-777 makes the count of 1.
                       Escribir(Ctl(Of TextBox)(codigos, "TB_37"), "NO-EXISTE")
                       Escribir(Ctl(Of TextBox)(codigos, "TB_37"), "IMEI-777")
                       Assert.Equal(1, Ctl(Of ListView)(codigos, "rLbx_2").Items.Count)
                       Responder("Yes", "OK")
                       Tecla(codigos, Keys.A Or Keys.Alt)
                       Assert.Equal(1, CInt(Valor("SELECT COUNT(*) FROM cr_table23 WHERE COMPANY = 'CR001' AND CODE1 = 'IMEI-777'")))
                       codigos = abrir()
                       ' Button1 loads the codes already counted, and column 1 of the first row
                       ' holds the code.
                       Clic(Ctl(Of Button)(codigos, "Button1"))
                       Assert.Equal("IMEI-777", Ctl(Of ListView)(codigos, "rLbx_2").Items(0).SubItems(1).Text)
                       ' Saving the codes loaded with Button1 does not store them again.
                       Responder("Yes", "OK")
                       Tecla(codigos, Keys.A Or Keys.Alt)
                       Assert.Equal(1, CInt(Valor("SELECT COUNT(*) FROM cr_table23 WHERE COMPANY = 'CR001' AND CODE1 = 'IMEI-777'")))
                       codigos = abrir()
                       Clic(Ctl(Of Button)(codigos, "Button1"))
                       Responder("Yes", "OK")
                       ' The check counts every row of CR001, not just this code, so deleting must
                       ' empty the whole count.
                       Tecla(codigos, Keys.X Or Keys.Alt)
                       Assert.Equal(0, CInt(Valor("SELECT COUNT(*) FROM cr_table23 WHERE COMPANY = 'CR001'")))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    ' The page size, the number of images and the words of each PDF printed by the action (pdfinfo,
    ' pdfimages, pdftotext).
    Private Shared Function Hojas(accion As Action, cuantas As Integer) As List(Of String)
        ' Files printed before the action are excluded. The loop polls every 500 ms for up to 30
        ' seconds, rebuilding the whole list each pass, so a PDF still being written is read again
        ' on the next pass. If time runs out, fewer entries come back and the caller's comparison
        ' fails.
        Dim antes = Impresos()
        accion()
        Dim hechas As New List(Of String)
        Dim fin = DateTime.Now.AddSeconds(30)
        Do While hechas.Count < cuantas And DateTime.Now < fin
            Esperar(500)
            hechas.Clear()
            For Each f In Impresos().Except(antes)
                Dim info = Salida("pdfinfo", f), imagenes = Salida("pdfimages", "-list " & f)
                ' Only pages of 288 x 79 pts are kept: 400 × 110 hundredths of an inch is 4 × 72 =
                ' 288 by 1.1 × 72 = 79.2 pts. The image count is the pdfimages -list lines minus
                ' its two header lines and the empty piece after the final newline. Splitting on
                ' an empty char array splits on any whitespace, so the text becomes words joined
                ' by single spaces.
                If info.Contains("288 x 79 pts") Then hechas.Add(info.Split({vbLf}, StringSplitOptions.None).First(Function(l) l.StartsWith("Page size")) & " images " & (imagenes.Split(vbLf).Length - 3) &
                                                          " " & String.Join(" ", TextoPdf(f).Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)))
            Next
        Loop
        Return hechas
    End Function

    Private Shared Function Salida(programa As String, argumentos As String) As String
        ' Output is read to its end before waiting, so a child whose output fills the pipe cannot
        ' stall the wait.
        Dim p = Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim texto = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return texto
    End Function

    <Fact>
    Public Sub LabelsOfAPurchaseArePrintedWithTheirQrCodeForCR024()
        EnPrograma(Sub()
                       ' The test logs in with a user other than the one in the other tests, here
                       ' for company CR024, whose paper and product codes are being tested.
                       Entrar(Catalogo, "etiquetas@calvato.co")
                       ' A product whose code holds a letter.
                       Valor("INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, VALOR3, UND_MED, ACTIVO, REFERENCIA, IVA, TIP_IMPUESTO) VALUES ('CR024A7', 'GORRA ROJA', 'CR024', '', 10000, 9000, 'GENERAL', 6000, 'UND', '1', '', 19, '01')")
                       ' Two CAMISA and one GORRA make three units and so three labels, which is
                       ' why Hojas waits for three files.
                       Dim p = Comprar("CAMISA", "2", "15000", "GORRA", "1", "10000")
                       Tecla(p, Keys.I Or Keys.Alt)
                       Dim etiquetas = Abierto("BARCODE")
                       Assert.Equal("104", Ctl(Of ListView)(etiquetas, "rLbx_2").Items(0).SubItems(1).Text)
                       ' One label (two QR codes side by side) per unit, on the paper of coment_fra:
                       ' 400 x 110 hundredths of an inch, the name under each code up to its "_"
                       ' ("GORRA ROJA" holds none).
                       Dim hechas = Hojas(Sub() Tecla(etiquetas, Keys.I Or Keys.Alt), 3)
                       Dim hoja = "Page size:       288 x 79 pts images 2 "
                       ' The files are sorted first, because the order in which the PDFs are found
                       ' is not fixed.
                       Assert.Equal({hoja & "CAMISA CAMISA", hoja & "CAMISA CAMISA", hoja & "GORRA ROJA GORRA ROJA"}, hechas.OrderBy(Function(h) h))
                       ' codetoprint begins with the product code after the company prefix (A7
                       ' from CR024A7), followed by "_", so the letter in the code survives.
                       Assert.StartsWith("A7_", CType(etiquetas, CalvaTo.BARCODE).codetoprint)
                       ' After printing, BARCODE is no longer open.
                       Assert.Null(Abierto("BARCODE"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub APurchaseWithoutSupplierIsRefusedAndNothingIsSaved()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       ' The total row count is taken before the attempt, so a refused save must
                       ' leave it unchanged.
                       Dim compras = CInt(Valor("SELECT COUNT(*) FROM cr_table16"))
                       Dim p = Abrir(Keys.D2)
                       Escribir(Ctl(Of TextBox)(p, "TB_1"), "501")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(p, "CB_30").Text = "CAJA"
                       Linea(p, "SERVICIO", "1", "5000")
                       ' No answers are queued, and the required-field message must be the only
                       ' one raised.
                       Tecla(p, Keys.A Or Keys.Alt)
                       Assert.Equal({"El campo Código del proveedor es obligatorio."}, Mensajes)
                       Assert.Equal(compras, CInt(Valor("SELECT COUNT(*) FROM cr_table16")))
                   End Sub)
    End Sub
End Class
