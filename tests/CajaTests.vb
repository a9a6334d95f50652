Imports System.Data.SqlClient

' Cash, banks and payroll: PEDIDO in the modes of SubMenu_4.
Public Class CajaTests
    ''' <summary>
    ''' This is both the catalog Entrar logs into and the one Db opens, so the assertions query the
    ''' database the session works on.
    ''' </summary>
    Private Const Catalogo As String = "caja"

    ''' <summary>Logs in and opens PEDIDO through SubMenu_4's button.</summary>
    Private Shared Function Abrir(boton As String) As Form
        ' Logs in only when the main form is not open, so one test can open PEDIDO in several
        ' modes in one session, as the loan test does with CBTf9 and then CBTf10.
        If Abierto("inicio") Is Nothing Then Entrar(Catalogo)
        ' CBTf21 opens SubMenu_4, whose button then picks the mode PEDIDO opens in, such as CBTf6
        ' for receipts or CBTf14 for cash movements.
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf21"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_4"), boton))
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>Types a name into a search field, presses Enter and picks the first row found (double-click, or Enter).</summary>
    Private Shared Sub Buscar(p As Form, campo As String, texto As String, Optional conEnter As Boolean = False)
        Escribir(Ctl(Of TextBox)(p, campo), texto)
        ' Enter runs the search that fills rrLbx_3; at least one row must be found, or Items(0)
        ' throws and the test fails.
        Tecla(Ctl(Of TextBox)(p, campo), Keys.Enter)
        Dim lista = Ctl(Of ListView)(p, "rrLbx_3")
        lista.Items(0).Selected = True
        ' The payroll test picks the employee with Enter; every other search double-clicks.
        If conEnter Then Tecla(lista, Keys.Enter) Else DobleClic(lista)
    End Sub

    Private Shared Sub Elegir(p As Form, combo As String, texto As String)
        Dim cb = Ctl(Of ComboBox)(p, combo)
        ' FindStringExact gives -1 when no item matches, which clears the selection; with "" it
        ' selects an empty item only if the combo has one.
        cb.SelectedIndex = cb.FindStringExact(texto)
    End Sub

    ''' <summary>The row of rLbx_1 for a pending document (number and kind), or Nothing.</summary>
    Private Shared Function Fila(p As Form, numero As String, Optional tipo As String = Nothing) As ListViewItem
        ' Column 1 holds the document number and the last column its kind; with tipo omitted the
        ' kind is not checked. Nothing means the document is no longer pending, which several
        ' tests assert.
        Return Ctl(Of ListView)(p, "rLbx_1").Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.SubItems(1).Text = numero AndAlso (tipo Is Nothing OrElse i.SubItems(i.SubItems.Count - 1).Text = tipo))
    End Function

    ''' <summary>Selects a pending document in rLbx_1 and presses Enter on it.</summary>
    Private Shared Sub Pendiente(p As Form, numero As String, Optional tipo As String = Nothing)
        ' A missing row throws here, so a document absent from rLbx_1 fails the test at this
        ' point.
        Fila(p, numero, tipo).Selected = True
        Tecla(Ctl(Of ListView)(p, "rLbx_1"), Keys.Enter)
    End Sub

    Private Shared Sub Campos(p As Form, ParamArray pares() As String)
        ' Names and values alternate, field first; an odd count makes pares(i + 1) run past the
        ' end and throw.
        For i = 0 To pares.Length - 1 Step 2
            Escribir(Ctl(Of TextBox)(p, pares(i)), pares(i + 1))
        Next
    End Sub

    Private Shared Sub Grabar(p As Form, ParamArray respuestas() As String)
        ' Answers are given before Alt+A, in the order the save's dialogs ask for them; Alt+A is
        ' the save key of PEDIDO.
        Responder(respuestas)
        Tecla(p, Keys.Alt Or Keys.A)
        Esperar()
    End Sub

    Private Shared Sub SinError()
        ' Null messages are skipped and the prefix is matched without regard to case, so "Error"
        ' and "ERROR" fail the test too.
        Assert.DoesNotContain(Mensajes, Function(m) m IsNot Nothing AndAlso m.StartsWith("error", StringComparison.OrdinalIgnoreCase))
    End Sub

    Private Shared Function Db(sql As String) As Object
        Using c As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Catalogo & ";User ID=sa;Password=clave")
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                ' Returns the first column of the first row, or Nothing for an insert batch or an
                ' empty result; a NULL column comes back as DBNull.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A credit invoice of the test customer (APTO 2), as selling leaves it.</summary>
    Private Shared Sub Factura(numero As Integer, total As Double)
        ' The detail row attaches through MAX(DOCUMENT) to the header inserted just before it, so
        ' the two statements must run in one batch with no other insert between them.
        Db("INSERT INTO cr_table7 (DOC_COMP, COMPANY, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, TOTAL_FACT, DCTO, VALT1, VALT2) VALUES (" & numero & ", 'CR001', 'POS', '2', '1', GETDATE(), '30', " & total & ", 0, 0, 0) " &
           "INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR7) SELECT MAX(DOCUMENT), 'CR001', '2', 'CR001101', " & total & ", 1 FROM cr_table7")
    End Sub

    ''' <summary>A credit purchase from the test supplier, as buying leaves it.</summary>
    Private Shared Sub Compra(numero As Integer, total As Double)
        ' A purchase of kind C, which the payment tests look up in rLbx_1 by number and kind C.
        Db("INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, PROVEEDOR, BANK, FORMA_PAGO, VAL_TOTAL, FECHA_M, TIPO, TIP_CONS) VALUES (" & numero & ", 'CR001', 'FP-" & numero & "', '900555111', 'CAJA', '30', " & total & ", GETDATE(), 'C', '')")
    End Sub

    <Fact>
    Public Sub AReceiptPaysAnInvoiceAndIsPrinted()
        EnPrograma(Sub()
                       Factura(1, 100000)
                       Dim p = Abrir("CBTf6")
                       Buscar(p, "TB_14", "CLIENTE")
                       Pendiente(p, "1")
                       ' Picking the pending invoice puts its balance in TB_5, formatted with
                       ' thousands separators and two decimals.
                       Assert.Equal("100,000.00", Ctl(Of TextBox)(p, "TB_5").Text)
                       ' The other amount fields are zeroed so only TB_5 carries an amount.
                       Campos(p, "TB_5", "100000", "TB_6", "0", "TB_7", "0", "TB_8", "0", "TB_9", "0", "TB_22", "0")
                       Elegir(p, "CB_30", "CAJA")
                       ' Imprimir captures the printed text of the document titled RECIBO DE CAJA,
                       ' produced while the save runs.
                       Dim recibo = Imprimir(Sub() Grabar(p, "Yes", "Yes"), "RECIBO DE CAJA")
                       Assert.Contains("CLIENTE DE PRUEBA", recibo)
                       ' The amount is also printed in words.
                       Assert.Contains("CIEN MIL", recibo)
                       ' The cash box is saved with the company code in front: CAJA is chosen and
                       ' CR001CAJA is stored.
                       Assert.Equal(100000.0, Db("SELECT B.VR_1 FROM cr_table8 A, cr_table8det B WHERE A.DOCUMENT = B.DOCUMENT AND A.NIT_CLIENT = '2' AND B.FACTURA = 1 AND B.TIP_CONS = 'POS' AND A.BANK = 'CR001CAJA'"))
                       Buscar(p, "TB_14", "CLIENTE")
                       ' Once fully paid, invoice 1 drops out of the customer's pending list.
                       Assert.Null(Fila(p, "1"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ARequiredFieldLeftEmptyIsRefusedAndNothingIsSaved()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf14")
                       ' With no CB_30 chosen, the save must stop at the required-field check.
                       Campos(p, "TB_5", "-40000", "TB_10", "SIN CAJA")
                       Grabar(p, "Yes")
                       Assert.Contains("El campo Caja o banco es obligatorio.", Mensajes)
                       ' COUNT(*) comes back boxed as an Integer, so it compares equal to 0.
                       Assert.Equal(0, Db("SELECT COUNT(*) FROM cr_table14 WHERE OBSERV = 'SIN CAJA'"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ACashMovementIsSavedLoadedVoidedAndRecovered()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf14")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_5", "-25000", "TB_10", "PAPELERIA")
                       Grabar(p, "Yes")
                       ' A negative value records money leaving the box; the row is found by its
                       ' note, box and value.
                       Dim numero = Db("SELECT DOC_COMP FROM cr_table14 WHERE OBSERV = 'PAPELERIA' AND BANK = 'CR001CAJA' AND VALOR = -25000")
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = numero.ToString()
                       Tecla(caja, Keys.Enter)
                       Assert.Equal("-25,000.00", Ctl(Of TextBox)(p, "TB_5").Text)
                       ' Yes confirms voiding and the second answer fills the reason asked for;
                       ' Alt+X is the void key.
                       Responder("Yes", "ERROR DE DIGITACION")
                       Tecla(p, Keys.Alt Or Keys.X)
                       Assert.Equal("S", Db("SELECT ANNUL FROM cr_table14 WHERE DOC_COMP = " & numero))
                       caja.Text = numero.ToString()
                       Responder("Yes")
                       Clic(Ctl(Of Button)(p, "Button1"))
                       ' Recovering leaves ANNUL as an empty string, not NULL, because a DBNull
                       ' would not equal "".
                       Assert.Equal("", Db("SELECT ANNUL FROM cr_table14 WHERE DOC_COMP = " & numero))
                       SinError()
                       ' Logged in local-only, the movement is voided in the company's database: the
                       ' local server holds invoices only.
                       CerrarTodo()
                       Entrar(Catalogo, soloLocal:=True)
                       ' Abrir does not log in again here, since the local-only session just
                       ' opened leaves inicio open.
                       p = Abrir("CBTf14")
                       caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = numero.ToString()
                       Tecla(caja, Keys.Enter)
                       Responder("Yes", "ERROR DE DIGITACION")
                       Tecla(p, Keys.Alt Or Keys.X)
                       Assert.Equal("S", Db("SELECT ANNUL FROM cr_table14 WHERE DOC_COMP = " & numero))
                       SinError()
                   End Sub)
    End Sub
    <Fact>
    Public Sub AReceiptLargerThanTheDebtLeavesTheInvoiceWithACreditBalance()
        EnPrograma(Sub()
                       Factura(2, 100000)
                       Dim p = Abrir("CBTf6")
                       Buscar(p, "TB_14", "CLIENTE")
                       Pendiente(p, "2")
                       Campos(p, "TB_5", "150000", "TB_6", "0", "TB_7", "0", "TB_8", "0", "TB_9", "0", "TB_22", "0")
                       Elegir(p, "CB_30", "CAJA")
                       Grabar(p, "Yes", "No")
                       Buscar(p, "TB_14", "CLIENTE")
                       ' Paying 150,000 against 100,000 leaves the invoice listed with -50,000 in
                       ' column 5, a balance in the customer's favour.
                       Assert.Equal("-50,000.00", Fila(p, "2").SubItems(5).Text)
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnInvoiceFullyCreditedWithItsVatIsNoLongerPending()
        EnPrograma(Sub()
                       Factura(3, 47600)
                       ' A credit note of one unit at 40,000 with 19% VAT credits 40,000 × 1.19 =
                       ' 47,600, exactly the invoice total, so invoice 3 is no longer pending.
                       Db("INSERT INTO cr_table9 (DOC_COMP, COMPANY, CLIENTE, TOTAL_NC) VALUES (1, 'CR001', '2', 47600) " &
                          "INSERT INTO cr_table9det (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_5, TIP_CONS, IVA_PTO) SELECT MAX(DOCUMENT), 'CR001', '3', 'CR001101', 40000, 1, 'POS', 19 FROM cr_table9")
                       Dim p = Abrir("CBTf6")
                       Buscar(p, "TB_14", "CLIENTE")
                       Assert.Null(Fila(p, "3"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub APaymentPaysAPurchase()
        EnPrograma(Sub()
                       Compra(1, 80000)
                       ' A debit note on the purchase of 10,000 plus 19% VAT.
                       Db("INSERT INTO cr_table17 (DOC_COMP, COMPANY, ANNUL, PROVEEDOR, IVA, TOTAL_ND) VALUES (1, 'CR001', '', '900555111', 19, 11900) " &
                          "INSERT INTO cr_table17det (DOCUMENT, COMPANY, COMPRA, PTO, PRECIO, CANT) SELECT MAX(DOCUMENT), 'CR001', '1', 'CR001101', 10000, 1 FROM cr_table17")
                       Dim p = Abrir("CBTf19")
                       Buscar(p, "TB_14", "PROVEEDOR")
                       ' The pending balance nets the debit note: 80,000 − (10,000 + 19%) = 80,000
                       ' − 11,900 = 68,100.
                       Assert.Equal("68,100.00", Fila(p, "1", "C").SubItems(5).Text)
                       Pendiente(p, "1", "C")
                       Campos(p, "TB_5", "30000", "TB_6", "0", "TB_7", "0", "TB_8", "0", "TB_9", "0")
                       Elegir(p, "CB_30", "BANCO1")
                       Grabar(p, "Yes", "No")
                       ' In cr_table19 the supplier's NIT is kept in TIP_COMP, and BANCO1 is
                       ' stored as CR001BANCO1.
                       Assert.Equal(30000.0, Db("SELECT B.VR_1 FROM cr_table19 A, cr_table19det B WHERE A.DOCUMENT = B.DOCUMENT AND A.TIP_COMP = '900555111' AND B.COMPRA = 1 AND B.TIPO = 'C' AND A.BANK = 'CR001BANCO1'"))
                       Buscar(p, "TB_14", "PROVEEDOR")
                       ' A payment of 30,000 brings the balance from 68,100 down to 38,100.
                       Assert.Equal("38,100.00", Fila(p, "1", "C").SubItems(5).Text)
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ALoanAndItsRepayment()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf9")
                       Buscar(p, "TB_14", "CLIENTE")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_8", "1200000", "TB_41", "12", "TB_7", "1", "TB_9", "100000", "TB_10", "PRESTAMO CLIENTE")
                       Grabar(p, "Yes")
                       ' The loan is saved against the customer as CR001_2, which is the company
                       ' code joined to the customer's id.
                       Assert.Equal(1200000.0, Db("SELECT VALOR FROM cr_table32 WHERE EMPLEADO = 'CR001_2' AND CUOTAS = 12 AND BANK = 'CR001CAJA'"))
                       ' Its number typed again without loading it: nothing is saved, and the user is told why.
                       Buscar(p, "TB_14", "CLIENTE")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_8", "500000", "TB_41", "5", "TB_7", "1", "TB_9", "100000", "TB_10", "PRESTAMO REPETIDO")
                       Ctl(Of TextBox)(p, "TextBox52").Text = Db("SELECT DOC_COMP FROM cr_table32 WHERE EMPLEADO = 'CR001_2' AND CUOTAS = 12").ToString()
                       Grabar(p, "OK", "Yes")
                       Assert.Contains(av_335, Mensajes)
                       ' CUOTAS = 5 identifies the refused loan, since the first one has 12.
                       Assert.Equal(0, Db("SELECT COUNT(*) FROM cr_table32 WHERE CUOTAS = 5"))
                       p = Abrir("CBTf10")
                       Buscar(p, "TB_14", "CLIENTE")
                       Pendiente(p, "1")
                       ' Picking loan 1 shows its full 1,200,000 as the balance to repay.
                       Assert.Equal("1,200,000.00", Ctl(Of TextBox)(p, "TB_5").Text)
                       Campos(p, "TB_5", "100000", "TB_6", "12000", "TB_7", "0")
                       Elegir(p, "CB_30", "CAJA")
                       Grabar(p, "Yes")
                       ' Interest is kept apart from the repayment in INTERES, and only the
                       ' 100,000 repayment lowers the balance.
                       Assert.Equal(12000.0, Db("SELECT B.INTERES FROM cr_table33 A, cr_table33det B WHERE A.DOCUMENT = B.DOCUMENT AND A.EMPLEADO = 'CR001_2' AND B.ABONO = 100000"))
                       Buscar(p, "TB_14", "CLIENTE")
                       ' Column 8 holds the remaining balance: 1,200,000 − 100,000 = 1,100,000;
                       ' the 12,000 of interest does not count against it.
                       Assert.Equal("1,100,000.00", Fila(p, "1").SubItems(8).Text)
                       ' With no loan picked, a repayment is added as loan 0 once the user agrees.
                       Responder("Yes")
                       ' Typing the amount with no loan picked raises the question that the Yes
                       ' given above answers.
                       Campos(p, "TB_5", "50000", "TB_6", "0", "TB_7", "0")
                       Assert.Equal("0", Ctl(Of ListView)(p, "rLbx_2").Items(0).SubItems(1).Text)
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ATransferFromCashToBank()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf11")
                       Elegir(p, "CB_30", "CAJA")
                       Elegir(p, "CB_39", "BANCO1")
                       Campos(p, "TB_5", "300000", "TB_10", "CONSIGNACION")
                       Grabar(p)
                       ' A transfer writes two rows with the same note: the amount leaves the cash
                       ' box as -300,000 and enters BANCO1 as +300,000.
                       Assert.Equal(-300000.0, Db("SELECT VALOR FROM cr_table14 WHERE OBSERV = 'CONSIGNACION' AND BANK = 'CR001CAJA'"))
                       Assert.Equal(300000.0, Db("SELECT VALOR FROM cr_table14 WHERE OBSERV = 'CONSIGNACION' AND BANK = 'CR001BANCO1'"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnExpenseIsSaved()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf5")
                       ' Sets CB_39 to its empty entry, or to none, before the supplier is
                       ' searched.
                       Elegir(p, "CB_39", "")
                       Buscar(p, "TB_14", "PROVEEDOR")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_40", "FV-77", "TB_10", "ARRIENDO LOCAL")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "30"
                       ' The account search on TB_16 for GASTOS yields account CR0011, which the
                       ' detail row is checked for below.
                       Buscar(p, "TB_16", "GASTOS")
                       Campos(p, "TB_9", "800000")
                       Dim impreso = Imprimir(Sub() Grabar(p, "Yes", "Yes"), "COMPROBANTE DE GASTO")
                       ' This is a regular expression: " +" allows any run of spaces between the
                       ' note and its amount in the printed line.
                       Assert.Matches("ARRIENDO LOCAL +800,000.00", impreso)
                       ' TIPO G marks an expense; its detail row carries the account, amount and
                       ' note.
                       Assert.Equal(800000.0, Db("SELECT A.VAL_TOTAL FROM cr_table16 A, cr_table16det3 B WHERE A.DOCUMENT = B.DOCUMENT AND A.TIPO = 'G' AND A.PROVEEDOR = '900555111' AND A.FACTURA = 'FV-77' AND B.CUENTA = 'CR0011' AND B.VR_1 = 800000 AND B.OBSERV = 'ARRIENDO LOCAL'"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub APayrollIsSavedWithThePeriodDatesOfF8AndF9()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf5")
                       Responder("Yes")
                       Buscar(p, "TB_14", "EMPLEADO", True)
                       Buscar(p, "TB_16", "SALARIO")
                       ' 15 × 43,333 = 649,995, the amount the print and the database must show;
                       ' CANTIDAD is checked below as 15.
                       Campos(p, "TB_10", "QUINCENA", "TB_5", "100", "TB_8", "15", "TB_9", "43333", "TB_6", "2024-05-01 08:00", "TB_56", "2024-05-15 17:00")
                       Responder("2024-05-02 08:00")
                       ' F8 and F9 each ask for a date; the answers replace the start and end
                       ' typed into TB_6 and TB_56, as the saved 2 and 16 May show.
                       Tecla(p, Keys.F8)
                       Responder("2024-05-16 17:00")
                       Tecla(p, Keys.F9)
                       Elegir(p, "CB_30", "CAJA")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "0"
                       Campos(p, "TB_40", "NE-1")
                       ' An expense under the number the payroll takes: the payroll's print leaves it out.
                       Dim n = Db("SELECT ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table16 WHERE COMPANY = 'CR001' AND TIP_CONS = 'NE'")
                       Db("INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, PROVEEDOR, BANK, FORMA_PAGO, VAL_TOTAL, FECHA_M, TIPO, TIP_CONS) VALUES (" & n & ", 'CR001', 'FV-1', '900555111', 'CAJA', '0', 5000, GETDATE(), 'G', '') " &
                          "INSERT INTO cr_table16det3 (DOCUMENT, COMPANY, FACTURA, CUENTA, VR_1, OBSERV) SELECT MAX(DOCUMENT), 'CR001', 'FV-1', 'CR0011', 5000, 'CAFETERIA' FROM cr_table16")
                       Dim impreso = Imprimir(Sub() Grabar(p, "Yes", "OK", "Yes"), "NÓMINA ELECTRÓNICA")
                       Assert.Matches("QUINCENA +649,995.00", impreso)
                       Assert.DoesNotContain("CAFETERIA", impreso)
                       ' Rows of TIPO E and TIP_CONS NE are payroll; account NOMIN1 with CANTIDAD
                       ' 15 identifies the line just saved.
                       Dim sql = "FROM cr_table16 A, cr_table16det3 B WHERE A.DOCUMENT = B.DOCUMENT AND A.TIPO = 'E' AND A.TIP_CONS = 'NE' AND A.PROVEEDOR = '80012345' AND B.CUENTA = 'NOMIN1' AND B.CANTIDAD = 15"
                       Assert.Equal(New DateTime(2024, 5, 2, 8, 0, 0), Db("SELECT B.FECHA_HORA_INI " & sql))
                       Assert.Equal(New DateTime(2024, 5, 16, 17, 0, 0), Db("SELECT B.FECHA_HORA_FIN " & sql))
                       Assert.Equal(649995.0, Db("SELECT B.VR_1 " & sql))
                       ' Loaded again by its number, the line shows its saved amount and the total adds it.
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = Db("SELECT A.DOC_COMP " & sql).ToString()
                       Tecla(caja, Keys.Enter)
                       Assert.Equal("649,995.00", Ctl(Of ListView)(p, "rrLbx_5").Items(0).SubItems(7).Text)
                       ' Lb_15 shows the document total, here the single line's 649,995.
                       Assert.Equal("649,995.00", Ctl(Of Label)(p, "Lb_15").Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub APayrollAdjustmentTakesThePayrollLinesAndIsPrinted()
        EnPrograma(Sub()
                       ' A saved payroll NE-5 whose one line is 12 × 50,000 = 600,000 at 100
                       ' percent.
                       Db("INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, PROVEEDOR, BANK, FORMA_PAGO, VAL_TOTAL, FECHA_M, TIPO, TIP_CONS) VALUES (5, 'CR001', 'NE-5', '80012345', 'CAJA', '0', 600000, GETDATE(), 'E', 'NE') " &
                          "INSERT INTO cr_table16det3 (DOCUMENT, COMPANY, FACTURA, CUENTA, VR_1, OBSERV, CANTIDAD, VR_UND, PORCENT, FECHA_HORA_INI, FECHA_HORA_FIN) SELECT MAX(DOCUMENT), 'CR001', 'NE-5', 'NOMIN1', 600000, 'QUINCENA', 12, 50000, 100, '20240501 08:00', '20240515 17:00' FROM cr_table16")
                       Dim p = Abrir("CBTf12")
                       Elegir(p, "CB_39", "NE")
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(p, "TB_1"), "5")
                       ' Enter on TB_1 loads payroll 5 and brings its lines into the adjustment.
                       Tecla(Ctl(Of TextBox)(p, "TB_1"), Keys.Enter)
                       Ctl(Of ComboBox)(p, "CB_51").SelectedIndex = 0
                       Elegir(p, "CB_30", "CAJA")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "0"
                       Dim impreso = Imprimir(Sub() Grabar(p, "Yes", "OK", "Yes"), "NOTA DE AJUSTE DE NÓMINA")
                       ' The printed line carries the loaded line's note, quantity, unit value and
                       ' amount, separated by runs of spaces.
                       Assert.Matches("SALARIO BASICO +QUINCENA +12 +50,000.00 +600,000.00", impreso)
                       Assert.Contains("EMPLEADO DE PRUEBA", impreso)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AdvancesFromACustomerAndToASupplier()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf7")
                       Buscar(p, "TB_14", "CLIENTE")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_5", "70000", "TB_10", "ANTICIPO OBRA")
                       Responder("Yes", "No")
                       ' Button4 triggers the save here, with the answers queued just before it.
                       Clic(Ctl(Of Button)(p, "Button4"))
                       ' An advance is a receipt line with FACTURA 0, tied to no invoice.
                       Assert.Equal(70000.0, Db("SELECT B.VR_1 FROM cr_table8 A, cr_table8det B WHERE A.DOCUMENT = B.DOCUMENT AND A.NIT_CLIENT = '2' AND B.FACTURA = 0 AND A.OBSERV = 'ANTICIPO OBRA'"))
                       p = Abrir("CBTf8")
                       Buscar(p, "TB_14", "PROVEEDOR")
                       Elegir(p, "CB_30", "BANCO1")
                       Campos(p, "TB_5", "90000", "TB_10", "ANTICIPO MERCANCIA")
                       Responder("Yes", "No")
                       Clic(Ctl(Of Button)(p, "Button4"))
                       ' Likewise, the supplier's advance is a payment line with COMPRA 0.
                       Assert.Equal(90000.0, Db("SELECT B.VR_1 FROM cr_table19 A, cr_table19det B WHERE A.DOCUMENT = B.DOCUMENT AND A.TIP_COMP = '900555111' AND B.COMPRA = 0 AND A.OBSERV = 'ANTICIPO MERCANCIA'"))
                       SinError()
                   End Sub)
    End Sub
End Class
