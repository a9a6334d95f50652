Imports System.Data.SqlClient
Imports CalvaTo.Module1

' More selling: car park plates, the agenda, advances applied to invoices, invoice notes.
Public Class Ventas2Tests
    ''' <summary>
    ''' Tests selling flows through the UI: car park plates in PLACA, the appointment grid in AGENDA
    ''' and ADD_TURNO, advances crossed against invoices in the CRUCE_CL form, and notes filed on
    ''' invoices. Filas is how each test sets up and checks the database. It runs any SQL through
    ''' ExecuteReader and returns every row as a fresh object array sized to the column count. The
    ''' INSERTs that seed data therefore come back as an empty list. Helpers log in as the needed
    ''' user and open the form through menu buttons; the tests then drive keys and answers and
    ''' compare what Filas reads with what the forms and Mensajes show.
    ''' </summary>
    Private Shared Function Filas(catalogo As String, sql As String) As List(Of Object())
        Dim r As New List(Of Object())
        Using c As New SqlConnection("data source=" & Servidor & ";initial catalog=" & catalogo & ";user id=sa;password=clave")
            c.Open()
            Using lector = New SqlCommand(sql, c).ExecuteReader()
                While lector.Read()
                    Dim v(lector.FieldCount - 1) As Object
                    lector.GetValues(v)
                    r.Add(v)
                End While
            End Using
        End Using
        Return r
    End Function

    Private Shared Sub SinErrores()
        ' Lower-casing first means "error" anywhere in a message, in any case, fails the test.
        Assert.DoesNotContain(Mensajes, Function(m) m.ToLower().Contains("error"))
    End Sub

    Private Shared Function Agenda(catalogo As String) As DataGridView
        Entrar(catalogo, "agenda@calvato.co")
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf21"))
        Return Ctl(Of DataGridView)(Abierto("AGENDA"), "DataGridView1")
    End Function

    ' Puts the cursor on a cell of the agenda (row = slot - 1, column = employee).
    Private Shared Sub Celda(grilla As DataGridView, fila As Integer, columna As Integer, Optional doble As Boolean = False)
        ' The DataGridView indexer takes the column first, so the arguments are swapped here.
        grilla.CurrentCell = grilla(columna, fila)
        If doble Then
            ' OnCellDoubleClick is protected, so it is found with NonPublic or Instance flags and
            ' invoked to raise CellDoubleClick as a user's double-click would.
            grilla.GetType().GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grilla, {New DataGridViewCellEventArgs(columna, fila)})
            Esperar()
        End If
    End Sub

    Private Shared Function Placas(catalogo As String) As Form
        Entrar(catalogo, "placas@calvato.co")
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf7"))
        Return Abierto("PLACA")
    End Function

    <Fact>
    Public Sub APlateEntersWithAnOrderAndLeavesWithAnInvoiceAndTickets()
        EnPrograma(Sub()
                       Dim placa = Placas("ventas2_placa")
                       ' Impresos is read just before each entry, and TextoImpreso is then given
                       ' that state and the text to look for in a printout.
                       Dim antes = Impresos()
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "ABC123")
                       ' The first entry of a plate, confirmed Yes, must print entry ticket No. 1
                       ' and create one order whose O_COMPRA is the plate, with product CR0080.
                       Assert.Contains("ABC123", TextoImpreso(antes, "TIQUETE DE INGRESO No. 1"))
                       Dim pedido = Filas("ventas2_placa", "select A.DOC_COMP, B.PTO, B.ENTREGADO from cr_table22 A, cr_table22det B where A.DOCUMENT = B.DOCUMENT and A.COMPANY = 'CR008' and A.O_COMPRA = 'ABC123'")
                       Assert.Single(pedido)
                       Assert.Equal("CR0080", pedido(0)(1))

                       antes = Impresos()
                       Responder("Yes")
                       ' The same plate entered again is treated as the exit. It must print a
                       ' ticket with the exit time and create an invoice whose DATO2 is the plate.
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "ABC123")
                       Dim ticket = TextoImpreso(antes, "Hora Salida")
                       Assert.Contains("ABC123", ticket)
                       Assert.Contains("3,570.00", ticket)
                       Dim factura = Filas("ventas2_placa", "select A.DOC_COMP, A.TOTAL_FACT, B.VALOR1, B.VALOR5 from cr_table7 A, cr_table7det B where A.DOCUMENT = B.DOCUMENT and A.COMPANY = 'CR008' and B.DATO2 = 'ABC123'")
                       Assert.Single(factura)
                       ' The total 3,570 is the line value 3,000 plus 19 percent (3,000 × 1.19 =
                       ' 3,570).
                       Assert.Equal(3570.0, CDbl(factura(0)(1)))
                       Assert.Equal(3000.0, CDbl(factura(0)(2)))
                       ' The exit must mark the order line for CR0080 as delivered with "t".
                       Assert.Equal("t", Filas("ventas2_placa", "select ENTREGADO from cr_table22det where PTO = 'CR0080'")(0)(0))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub APlateIsSavedOnlyWhenConfirmedAndALetterAtTheEndIsAMotorcycle()
        EnPrograma(Sub()
                       Dim placa = Placas("ventas2_placa")
                       Responder("No")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "XYZ12A")
                       ' Answering No must leave no order for the plate.
                       Assert.Empty(Filas("ventas2_placa", "select DOCUMENT from cr_table22 where O_COMPRA = 'XYZ12A'"))
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "XYZ12A")
                       ' With Yes, a plate ending in a letter gets product CR0081 instead of the
                       ' CR0080 used for ABC123.
                       Assert.Equal("CR0081", Filas("ventas2_placa", "select B.PTO from cr_table22 A, cr_table22det B where A.DOCUMENT = B.DOCUMENT and A.O_COMPRA = 'XYZ12A'").Single()(0))
                       SinErrores()
                   End Sub)
    End Sub

    ' Books the cell's slot for the test client and the service, as ADD_TURNO does with Alt+A.
    Private Shared Sub Reservar(grilla As DataGridView, fila As Integer, columna As Integer)
        Celda(grilla, fila, columna, doble:=True)
        Dim turno = Abierto("ADD_TURNO")
        ' The client is looked up with CLIENTE and the service with SERVICIO before Alt+A is
        ' confirmed with Yes.
        Buscar(turno, "TB_14", "CLIENTE")
        Buscar(turno, "TB_16", "SERVICIO")
        Responder("Yes")
        Tecla(turno, Keys.A Or Keys.Alt)
    End Sub

    ''' <summary>
    ''' HORA holds the company plus the slot number, and EMPLEADO the column's employee. For
    ''' example, row 0 in column 1 gives HORA CR0021 and employee 01, and row 2 in column 2 gives
    ''' CR0023 and 02.
    ''' </summary>
    Private Const Citas = "select HORA, EMPLEADO, CLIENTE, PTO from cr_table25 where COMPANY = 'CR002' order by HORA"

    <Fact>
    Public Sub AnAppointmentIsBookedMovedInvoicedAndCancelled()
        EnPrograma(Sub()
                       Dim grilla = Agenda("ventas2_agenda")
                       Assert.StartsWith("[01]", grilla.Columns(1).HeaderText)
                       Reservar(grilla, 0, 1)
                       ' Booking row 0 in column 1 must store client CR002_2 and service CR002103
                       ' and show the client's name in that cell.
                       Assert.Equal({"CR0021", "01", "CR002_2", "CR002103"}, Filas("ventas2_agenda", Citas).Single().Cast(Of String)())
                       Assert.Contains("CLIENTE DE PRUEBA", grilla(1, 0).Value.ToString())

                       Celda(grilla, 0, 1)
                       Tecla(grilla, Keys.Control Or Keys.X)
                       Celda(grilla, 2, 2)
                       ' Cut and paste to row 2 in column 2 must move the same appointment, not
                       ' copy it, and empty the old cell.
                       Tecla(grilla, Keys.Control Or Keys.V)
                       Assert.Equal({"CR0023", "02"}, Filas("ventas2_agenda", Citas).Single().Take(2).Cast(Of String)())
                       Assert.Equal("", grilla(1, 0).Value.ToString())

                       Celda(grilla, 2, 2)
                       ' Alt+F on the appointment must open PEDIDO as an invoice, filled in with
                       ' the client and the service's code 103.
                       Tecla(grilla, Keys.F Or Keys.Alt)
                       Dim pedido = CType(Abierto("PEDIDO"), CalvaTo.PEDIDO)
                       Assert.Equal("FACTURA", pedido.nameform)
                       Assert.Equal("CLIENTE DE PRUEBA", pedido.TB_14.Text)
                       Assert.Equal("103", pedido.rLbx_2.Items(0).SubItems(1).Text)
                       pedido.CB_31.Text = "0"
                       pedido.CB_30.Text = "CAJA"
                       ' Only the withholding boxes that are shown are set to 0.
                       For Each retencion In {pedido.TB_36, pedido.TB_37, pedido.TB_38}
                           If retencion.Visible Then Escribir(retencion, "0")
                       Next
                       Responder("Yes")
                       Tecla(pedido, Keys.A Or Keys.Alt)
                       ' Exactly one invoice row must exist, for client 2 with the appointment's
                       ' service.
                       Assert.Equal({"2", "CR002103"}, Filas("ventas2_agenda", "select A.CLIENTE, B.PTO from cr_table7 A, cr_table7det B where B.DOCUMENT = A.DOCUMENT and A.COMPANY = 'CR002'").Single().Cast(Of String)())
                       pedido.Close()

                       Celda(grilla, 2, 2, doble:=True)
                       Dim turno = Abierto("ADD_TURNO")
                       Assert.Equal("CLIENTE DE PRUEBA", Ctl(Of TextBox)(turno, "TB_14").Text)
                       Responder("Yes")
                       ' Alt+X in the reopened ADD_TURNO, confirmed Yes, must delete the
                       ' appointment.
                       Tecla(turno, Keys.X Or Keys.Alt)
                       Assert.Empty(Filas("ventas2_agenda", Citas))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnAppointmentNeedsAClientAndIsNotMovedOntoAnOccupiedSlot()
        EnPrograma(Sub()
                       Dim grilla = Agenda("ventas2_agenda2")
                       Celda(grilla, 1, 1, doble:=True)
                       ' Saving without a client must give a message starting with aviso9 and
                       ' store nothing.
                       Tecla(Abierto("ADD_TURNO"), Keys.A Or Keys.Alt)
                       Assert.Contains(aviso9 & " ", Mensajes.Last())
                       Assert.Empty(Filas("ventas2_agenda2", Citas))
                       Abierto("ADD_TURNO").Close()

                       Reservar(grilla, 0, 1)
                       Reservar(grilla, 0, 2)
                       Celda(grilla, 0, 1)
                       Tecla(grilla, Keys.Control Or Keys.X)
                       Celda(grilla, 0, 2)
                       ' Pasting onto the occupied column 2 must be refused with av_120, and both
                       ' appointments must keep their employees.
                       Tecla(grilla, Keys.Control Or Keys.V)
                       Assert.Equal(av_120, Mensajes.Last())
                       Assert.Equal({"01", "02"}, Filas("ventas2_agenda2", Citas).Select(Function(f) CStr(f(1))).OrderBy(Function(x) x))

                       ' A block of two slots, selected bottom-up, pasted on the last row would run past the day's slots.
                       Celda(grilla, 1, 1, doble:=True)
                       Dim turno = Abierto("ADD_TURNO")
                       Buscar(turno, "TB_14", "CONSUMIDOR")
                       Buscar(turno, "TB_16", "SERVICIO")
                       Responder("Yes")
                       Tecla(turno, Keys.A Or Keys.Alt)
                       Celda(grilla, 1, 1)
                       ' Row 1 is the current cell and row 0 is added to the selection, giving a
                       ' two-slot block selected bottom-up. Pasted on the last row, its second
                       ' slot would fall after the day's last slot.
                       grilla(1, 0).Selected = True
                       Tecla(grilla, Keys.Control Or Keys.X)
                       Celda(grilla, grilla.Rows.Count - 1, 1)
                       Tecla(grilla, Keys.Control Or Keys.V)
                       Assert.Equal(av_120, Mensajes.Last())
                       ' The refusal must leave the three stored appointments exactly as they
                       ' were.
                       Assert.Equal({"CR0021 01", "CR0021 02", "CR0022 01"}, Filas("ventas2_agenda2", Citas).Select(Function(f) CStr(f(0)) & " " & CStr(f(1))).OrderBy(Function(x) x))
                       SinErrores()
                   End Sub)
    End Sub

    Private Shared Function Pedido(boton As String, Optional menu As String = "CBTf3", Optional submenu As String = "SubMenu_2") As CalvaTo.PEDIDO
        Clic(Ctl(Of Button)(Abierto("inicio"), menu))
        ' An empty boton skips the submenu, for menu buttons that open PEDIDO directly.
        If boton <> "" Then Clic(Ctl(Of Button)(Abierto(submenu), boton))
        Return CType(Abierto("PEDIDO"), CalvaTo.PEDIDO)
    End Function

    ' An invoice on credit (No. 7, 50,000) and an advance (No. 3, 20,000) of the test client.
    Private Shared Sub FacturaYAnticipo(catalogo As String)
        Filas(catalogo, "insert into cr_table7 (DOC_COMP, COMPANY, ANNUL, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, TOTAL_FACT) values (7, 'CR001', '', 'POS', '2', 'ad', GETDATE(), '30', 50000)")
        Filas(catalogo, "insert into cr_table8 (DOC_COMP, COMPANY, ANNUL, FECHAPAGO, BANK, NIT_CLIENT, USUARIO) values (3, 'CR001', '', GETDATE(), 'CR001CAJA', '2', 'admin@calvato.co')")
        ' The detail takes max(DOCUMENT) from cr_table8 so that it attaches to the advance header
        ' just inserted.
        Filas(catalogo, "insert into cr_table8det (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) select max(DOCUMENT), 'CR001', 0, 20000, 0, 0, 0, 0, 0, '' from cr_table8")
    End Sub

    ' CRUCE_CL: the client, its advance (Enter, Yes) and its invoice (Enter); returns the form.
    Private Shared Function CruceDelCliente(catalogo As String) As CalvaTo.PEDIDO
        Entrar(catalogo)
        FacturaYAnticipo(catalogo)
        Dim cruce = Pedido("CBTf6")
        Assert.True(cruce.TB_14.Visible AndAlso cruce.rLbx_1.Visible AndAlso cruce.TB_5.Visible AndAlso cruce.rLbx_2.Visible)
        Buscar(cruce, "TB_14", "CLIENTE")
        ' The list first offers advance No. 3; Enter, confirmed Yes, takes it. The list then
        ' offers invoice No. 7, and Enter takes that.
        Assert.Equal("3", cruce.rLbx_1.Items(0).SubItems(1).Text)
        cruce.rLbx_1.Items(0).Selected = True
        Responder("Yes")
        Tecla(cruce.rLbx_1, Keys.Enter)
        Assert.Equal("7", cruce.rLbx_1.Items(0).SubItems(1).Text)
        cruce.rLbx_1.Items(0).Selected = True
        Tecla(cruce.rLbx_1, Keys.Enter)
        Return cruce
    End Function

    <Fact>
    Public Sub AnAdvanceIsAppliedToAnInvoice()
        EnPrograma(Sub()
                       ' A credit note of 10,000 plus its VAT on the invoice.
                       Filas("ventas2_cruce", "insert into cr_table9 (DOC_COMP, COMPANY, ANNUL, CLIENTE, TOTAL_NC) values (1, 'CR001', '', '2', 11900)")
                       Filas("ventas2_cruce", "insert into cr_table9det (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_5, TIP_CONS, IVA_PTO) select max(DOCUMENT), 'CR001', '7', 'CR001101', 10000, 1, 'POS', 19 from cr_table9")
                       Dim cruce = CruceDelCliente("ventas2_cruce")
                       ' The offer is the invoice less the credit note: 50,000 − 11,900 (10,000
                       ' plus 19%) = 38,100.
                       Assert.Equal("38,100.00", cruce.TB_5.Text)
                       Escribir(cruce.TB_5, "20000")
                       Responder("Yes")
                       Tecla(cruce, Keys.A Or Keys.Alt)
                       ' Saving must store one crossing line that puts 20,000 of advance 3 against
                       ' POS invoice 7.
                       Dim fila = Filas("ventas2_cruce", "select C.FACTURA, C.TIP_CONS, C.VR_1, A.DOC_COMP from cr_table8det_cr C, cr_table8 A where A.DOCUMENT = C.DOCUMENT").Single()
                       Assert.Equal({"7", "POS"}, fila.Take(2).Cast(Of String)())
                       Assert.Equal(20000.0, CDbl(fila(2)))
                       Assert.Equal(3, CInt(fila(3)))

                       ' Typing the crossing's DOCUMENT into TextBox52 and pressing Enter loads it
                       ' again, with invoice 7 as its only line.
                       cruce.TextBox52.Text = Filas("ventas2_cruce", "select DOCUMENT from cr_table8det_cr").Single()(0).ToString()
                       Tecla(cruce.TextBox52, Keys.Enter)
                       Assert.Equal("7", cruce.rLbx_2.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
                       ' Alt+X gets Yes and a reason as its answers, and must annul the crossing
                       ' by setting ANNUL to "S".
                       Responder("Yes", "Anticipo devuelto")
                       Tecla(cruce, Keys.X Or Keys.Alt)
                       Assert.Equal("S", Filas("ventas2_cruce", "select ANNUL from cr_table8det_cr").Single()(0))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnAdvanceCoversNoMoreThanItsBalanceAndAnEmptyCrossingIsNotSaved()
        EnPrograma(Sub()
                       Dim cruce = CruceDelCliente("ventas2_cruce2")
                       ' 25,000 is more than the advance's 20,000, so it must be refused with
                       ' av_159 and no invoice line added.
                       Escribir(cruce.TB_5, "25000")
                       Assert.StartsWith(av_159, Mensajes.Last())
                       Assert.Empty(cruce.rLbx_2.Items)
                       ' Saving with no lines must give av_105 and write no crossing.
                       Tecla(cruce, Keys.A Or Keys.Alt)
                       Assert.Equal(av_105, Mensajes.Last())
                       Assert.Empty(Filas("ventas2_cruce2", "select DOCUMENT from cr_table8det_cr"))
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnAdvanceToASupplierIsOfferedWhatIsLeftOfAPurchaseAfterItsDebitNote()
        EnPrograma(Sub()
                       Const c = "ventas2_cruce_pv"
                       Entrar(c)
                       ' A purchase on credit of 92,582, a debit note on it of 16,200 plus 19% VAT, and an advance to the supplier.
                       Filas(c, "insert into cr_table16 (DOC_COMP, COMPANY, ANNUL, FACTURA, PROVEEDOR, BANK, FORMA_PAGO, VAL_TOTAL, FECHA_M, TIPO) values (1, 'CR001', '', 'FP-1', '900555111', 'CAJA', '30', 92582, GETDATE(), 'C')")
                       Filas(c, "insert into cr_table17 (DOC_COMP, COMPANY, ANNUL, PROVEEDOR, IVA, TOTAL_ND) values (1, 'CR001', '', '900555111', 19, 19278)")
                       Filas(c, "insert into cr_table17det (DOCUMENT, COMPANY, COMPRA, PTO, PRECIO, CANT) select max(DOCUMENT), 'CR001', '1', 'CR001101', 16200, 1 from cr_table17")
                       Filas(c, "insert into cr_table19 (DOC_COMP, COMPANY, ANNUL, FECHAPAGO, BANK, TIP_COMP, USUARIO) values (4, 'CR001', '', GETDATE(), 'CR001CAJA', '900555111', 'admin@calvato.co')")
                       Filas(c, "insert into cr_table19det (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO) select max(DOCUMENT), 'CR001', 0, 80000, 0, 0, 0, 0, 'C' from cr_table19")
                       Dim cruce = Pedido("CBTf6", "CBTf4", "SubMenu_3")
                       Buscar(cruce, "TB_14", "PROVEEDOR")
                       cruce.rLbx_1.Items(0).Selected = True
                       Responder("Yes")
                       Tecla(cruce.rLbx_1, Keys.Enter)
                       cruce.rLbx_1.Items(0).Selected = True
                       Tecla(cruce.rLbx_1, Keys.Enter)
                       ' The offer is the purchase less the debit note: 92,582 − 19,278 (16,200 ×
                       ' 1.19) = 73,304. The 80,000 advance is more than that, so the remaining
                       ' balance is offered.
                       Assert.Equal("73,304.00", cruce.TB_5.Text)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnInvoiceOffersWhatIsLeftOfTheCustomersAdvance()
        EnPrograma(Sub()
                       Entrar("ventas2_anticipo")
                       FacturaYAnticipo("ventas2_anticipo")
                       ' 5,000 of the 20,000 advance is already crossed against invoice 7, leaving
                       ' 15,000.
                       Filas("ventas2_anticipo", "insert into cr_table8det_cr (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO) select max(DOCUMENT), 'CR001', '7', 'POS', 5000, 'admin@calvato.co' from cr_table8")
                       Dim factura = Pedido("CBTf4")
                       Responder("Yes")
                       Buscar(factura, "TB_14", "CLIENTE")
                       Assert.Equal(av_248, Mensajes.Last())
                       ' Picking the client must announce the advance with av_248 and offer the
                       ' 15,000 left, both in the list and in Lb_47.
                       Assert.Equal("15,000.00", factura.rrLbx_4.Items.Cast(Of ListViewItem)().Single().SubItems(5).Text)
                       Assert.Equal("15,000.00", factura.Lb_47.Text)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ANoteIsFiledAgainstAnInvoiceAndLoaded()
        EnPrograma(Sub()
                       Entrar("ventas2_gestion")
                       Dim gestion = Pedido("", "CBTf7")
                       Assert.True(gestion.TB_1.Visible AndAlso gestion.TB_10.Visible)
                       ' Saving with an empty invoice number must ask for FACTURA No. between the
                       ' aviso9 and aviso10 texts.
                       Tecla(gestion, Keys.A Or Keys.Alt)
                       Assert.Equal(aviso9 & " FACTURA No. " & aviso10, Mensajes.Last())
                       Escribir(gestion.TB_1, "7")
                       Escribir(gestion.TB_10, "Promete pagar el viernes")
                       Responder("Yes")
                       Tecla(gestion, Keys.A Or Keys.Alt)
                       Assert.Equal({"7", "Promete pagar el viernes"}, Filas("ventas2_gestion", "select FACTURA, OBSERV from cr_table10 where COMPANY = 'CR001' and DOC_COMP = 1").Single().Cast(Of String)())
                       ' After a save the form clears TB_1, so the values checked below are loaded
                       ' back from note No. 1 and not left over from typing.
                       Assert.Equal("", gestion.TB_1.Text)

                       gestion.TextBox52.Text = "1"
                       Tecla(gestion.TextBox52, Keys.Enter)
                       Assert.Equal("7", gestion.TB_1.Text)
                       Assert.Equal("Promete pagar el viernes", gestion.TB_10.Text)
                       SinErrores()
                   End Sub)
    End Sub
End Class
