Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection

' Electronic documents with the tax authority: DIALOGO1 after a save, EVENTOS and REENVIO_RADIAN,
' through the generaxml_data stand-in and the stand-in service (stubs/ServiciosFE).
Public Class DianTests
    Private Const Catalogo As String = "dian"

    Private Shared Function Valor(sql As String, ParamArray parametros As Object()) As Object
        Using cn As New SqlConnection("data source = " & Servidor & "; initial catalog = " & Catalogo & "; user id = sa; password = clave")
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                ' Step 2 walks the name/value pairs: index i holds the parameter name and i + 1
                ' holds its value.
                For i = 0 To parametros.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(parametros(i)), parametros(i + 1))
                Next
                ' ADO.NET returns Nothing when no row comes back and DBNull.Value when the first
                ' column is NULL. The unreachable-service test relies on the DBNull case for an
                ' unset CUFE.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A zip holding a supplier's AttachedDocument with its invoice to the customer nit.</summary>
    Private Shared Function ZipFactura(numero As String, nit As String, formaPago As String) As String
        Dim cac = "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2"
        Dim cbc = "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2"
        ' The UUID is 90 "c" characters followed by the last six characters of the number, giving
        ' 96 characters in all. For "SETP990000101" that is 90 c's plus "000101", so each test
        ' number gets its own UUID. A number shorter than six characters makes Substring throw.
        Dim factura = "<Invoice xmlns=""urn:oasis:names:specification:ubl:schema:xsd:Invoice-2"" xmlns:cac=""" & cac & """ xmlns:cbc=""" & cbc & """>" &
            "<cbc:ID>" & numero & "</cbc:ID><cbc:UUID>" & New String("c"c, 90) & numero.Substring(numero.Length - 6) & "</cbc:UUID><cbc:IssueDate>2026-01-15</cbc:IssueDate>" &
            "<cac:AccountingSupplierParty><cac:Party><cac:PartyTaxScheme><cbc:RegistrationName>PROVEEDOR RADIAN SAS</cbc:RegistrationName>" &
            "<cbc:CompanyID>800111222</cbc:CompanyID></cac:PartyTaxScheme></cac:Party></cac:AccountingSupplierParty>" &
            "<cac:AccountingCustomerParty><cac:Party><cac:PartyTaxScheme><cbc:CompanyID>" & nit & "</cbc:CompanyID></cac:PartyTaxScheme></cac:Party></cac:AccountingCustomerParty>" &
            "<cac:PaymentMeans><cbc:ID>" & formaPago & "</cbc:ID></cac:PaymentMeans><cac:LegalMonetaryTotal><cbc:PayableAmount>119000.00</cbc:PayableAmount></cac:LegalMonetaryTotal></Invoice>"
        ' The invoice XML sits as CDATA text inside the Description of the wrapping
        ' AttachedDocument, and ParentDocumentID repeats the same number.
        Dim adjunto = "<AttachedDocument xmlns=""urn:oasis:names:specification:ubl:schema:xsd:AttachedDocument-2"" xmlns:cac=""" & cac & """ xmlns:cbc=""" & cbc & """>" &
            "<cbc:ParentDocumentID>" & numero & "</cbc:ParentDocumentID><cac:Attachment><cac:ExternalReference><cbc:Description><![CDATA[" & factura &
            "]]></cbc:Description></cac:ExternalReference></cac:Attachment></AttachedDocument>"
        ' ZipArchiveMode.Create refuses an existing file, so each number can be built only once
        ' per folder state. The duplicate test therefore builds one zip and loads that same path
        ' twice.
        Dim archivo = Path.Combine(CarpetaSinImagenes(), numero & ".zip")
        Using zip = ZipFile.Open(archivo, ZipArchiveMode.Create)
            ' The zip holds one entry, named "ad" plus the number plus ".xml". The writer is
            ' disposed before the archive, so the entry's bytes are flushed before the archive is
            ' closed.
            Using w As New StreamWriter(zip.CreateEntry("ad" & numero & ".xml").Open())
                w.Write(adjunto)
            End Using
        End Using
        Return archivo
    End Function

    ''' <summary>Picks the file in the form's open-file dialog once it shows, as the user types it and presses Open.</summary>
    Private Shared Sub Elegir(dialogo As FileDialog, archivo As String)
        ' Reads a private instance field of FileDialog by name through reflection. If a field name
        ' is absent, GetField returns Nothing and the call throws inside the Tick handler.
        Dim campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogo)
        ' A modal dialog holds the caller until it closes, so this timer must be started before
        ' the click that opens the dialog. It then ticks inside the dialog's message loop.
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   Dim forma = CType(campo("form"), Form)
                                   ' Ticks keep passing until the dialog's form exists and is
                                   ' visible. The timer is then stopped first, so the file name is
                                   ' typed and Open pressed only once.
                                   If forma Is Nothing OrElse Not forma.Visible Then Exit Sub
                                   reloj.Stop()
                                   CType(campo("fileNameComboBox"), ComboBox).Text = archivo
                                   CType(campo("openSaveButton"), Button).PerformClick()
                               End Sub
        reloj.Start()
    End Sub

    ''' <summary>Logs in and opens EVENTOS from the purchases menu (Alt+3, EVENTOS RADIAN).</summary>
    Private Shared Function AbrirEventos() As CalvaTo.EVENTOS
        ' Unlike AbrirVentas, this always logs in, so it expects no session to be open yet.
        Entrar(Catalogo)
        Tecla(Abierto("inicio"), Keys.D3 Or Keys.Alt)
        Clic(Ctl(Of Button)(Abierto("SubMenu_3"), "CBTf23"))
        Return CType(Abierto("EVENTOS"), CalvaTo.EVENTOS)
    End Function

    ''' <summary>
    ''' Arms the file pick first and only then presses Button11, which is the button expected to
    ''' show OpenFileDialog1.
    ''' </summary>
    Private Shared Sub CargarZip(eventos As CalvaTo.EVENTOS, archivo As String)
        Elegir(eventos.OpenFileDialog1, archivo)
        Clic(Ctl(Of Button)(eventos, "Button11"))
    End Sub

    Private Shared Function Fila(grid As DataGridView, numero As String) As Integer
        ' A row matches when its cells 1 and 2, joined, equal the number. For example, cells
        ' "SETP" and "990000101" match "SETP990000101". CStr turns an empty cell into "", and
        ' First throws InvalidOperationException when no row matches.
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) & CStr(r.Cells(2).Value) = numero).Index
    End Function

    ''' <summary>Double-clicks the received invoice's row, confirms and presses the send button (Button1).</summary>
    Private Shared Sub EnviarEvento(eventos As CalvaTo.EVENTOS, numero As String)
        Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
        ' Column 0 of the matching row becomes the current cell, so the double-click that follows
        ' acts on that invoice.
        grid.CurrentCell = grid(0, Fila(grid, numero))
        DobleClic(grid)
        Responder("Yes")
        Clic(Ctl(Of Button)(eventos, "Button1"))
    End Sub

    ''' <summary>Logs in and opens PEDIDO from the sales menu's button.</summary>
    Private Shared Function AbrirVentas(boton As String) As Form
        ' An already open main menu is reused, so the note test can open PEDIDO several times in
        ' one session without logging in again.
        If Abierto("inicio") Is Nothing Then Entrar(Catalogo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), boton))
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>An electronic invoice (series FE) of the test client for one product; its number.</summary>
    Private Shared Function FacturaElectronica(f As Form) As Integer
        Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "FE"
        Buscar(f, "TB_14", "PRUEBA")
        Ctl(Of ComboBox)(f, "CB_31").Text = "0"
        Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
        Buscar(f, "TB_16", "GRAVADO")
        Escribir(Ctl(Of TextBox)(f, "TB_8"), "2")
        ' The "Yes" answer is queued before Alt+A saves, because the save raises a confirmation.
        Responder("Yes")
        Tecla(f, Keys.A Or Keys.Alt)
        ' The new invoice's number is taken as the highest FE DOC_COMP for CR001. This holds only
        ' while nothing else saves FE invoices for that company during the test.
        Return CInt(Valor("SELECT MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE'"))
    End Function

    ''' <summary>Loads the document by its number and opens DIALOGO1 (the print button, Button10).</summary>
    Private Shared Function Dialogo(f As Form, numero As Integer) As Form
        Dim tb = Ctl(Of TextBox)(f, "TextBox52")
        tb.Text = numero.ToString()
        ' Enter in TextBox52 loads the typed document into the form before the print button is
        ' pressed.
        Tecla(tb, Keys.Enter)
        Clic(Ctl(Of Button)(f, "Button10"))
        Return Abierto("DIALOGO1")
    End Function

    ''' <summary>Runs an action during which the user accepts the print dialog and prints from the preview.</summary>
    Private Shared Sub Imprimiendo(accion As Action)
        ' Every 100 ms the handler scans the open forms, printing any preview and accepting any
        ' print dialog, for as long as the action runs.
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   ' OpenForms is copied to a list first, because closing a
                                   ' preview inside the loop would change the collection being
                                   ' enumerated.
                                   For Each x As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If TypeOf x Is PrintPreviewDialog Then
                                           ' Mono's preview has no working print button: its document prints as that button does.
                                           Dim documento = CType(x, PrintPreviewDialog).Document
                                           ' StandardPrintController prints without the progress
                                           ' window that the default controller shows, so no extra
                                           ' form appears that the tick would have to handle.
                                           documento.PrintController = New Drawing.Printing.StandardPrintController()
                                           documento.Print()
                                           x.Close()
                                       ElseIf x.GetType().Name = "DialogForm" AndAlso x.Controls.OfType(Of Button)().Any(Function(b) b.Text = "OK") Then
                                           x.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            ' Finally stops the timer even when an assertion in the action throws, so it cannot
            ' keep clicking during later tests.
            reloj.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AnInvoiceIsSentAcceptedItsCufeStoredAndItsQrWritten()
        EnPrograma(Sub() Imprimiendo(Sub()
                       ' The QR image is deleted first, so its presence at the end proves it was
                       ' written during this run.
                       File.Delete("C:\CalvaTo\CR001\LOGO2.png")
                       Dim f = AbrirVentas("CBTf4")
                       Dim n = FacturaElectronica(f)
                       ' The message concatenates series and number with no space: invoice 12
                       ' gives "documento FE12".
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente: documento FE" & n))
                       ' CBTf1 on DIALOGO1 sends the already accepted invoice again, and the reply
                       ' must say it was already received.
                       Clic(Ctl(Of Button)(Dialogo(f, n), "CBTf1"))
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 El documento FE" & n & " ya fue recibido"))
                       Assert.Contains("la Factura está en estado EXITOSA", Mensajes)
                       ' "4" is compared as a String with the returned object, so the column must
                       ' come back as text for Equal to pass.
                       Assert.Equal("4", Valor("SELECT ESTADO_CUFE FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE' AND DOC_COMP = @n", "@n", n))
                       ' A stored CUFE must be exactly 96 characters long.
                       Assert.Equal(96, CStr(Valor("SELECT CUFE FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE' AND DOC_COMP = @n", "@n", n)).Length)
                       Assert.True(File.Exists("C:\CalvaTo\CR001\LOGO2.png"))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    ''' <summary>PDF / CORREO (CBTf2) of DIALOGO1.</summary>
    Private Shared Sub PdfOCorreo(dialogo As Form)
        Clic(Ctl(Of Button)(dialogo, "CBTf2"))
    End Sub

    <Fact>
    Public Sub TheAcceptedInvoiceIsMadeAPdfThatTheServiceMails()
        EnPrograma(Sub() Imprimiendo(Sub()
                       File.Delete("C:\CalvaTo\CR001\Logo.jpg")
                       Dim f = AbrirVentas("CBTf4")
                       Dim n = FacturaElectronica(f)
                       Dim carpeta = Environment.GetEnvironmentVariable("CALVATO_CORREO")
                       ' The mail files present before sending are listed, so that
                       ' Except(antes).Single() finds exactly the one new mail. It fails if none
                       ' or two appear.
                       Dim antes = Directory.GetFiles(carpeta, "*.eml")
                       PdfOCorreo(Dialogo(f, n))
                       Assert.Contains("la Factura está en estado EXITOSA", Mensajes)
                       ' The series appears twice here, for example "documento FE FE12", as the
                       ' message is built.
                       Assert.Contains("El PDF del documento FE FE" & n & " fue enviado por correo a cliente@correo.co", Mensajes)
                       Dim correo = File.ReadAllText(Directory.GetFiles(carpeta, "*.eml").Except(antes).Single())
                       Assert.Contains("X-Envelope-To: cliente@correo.co", correo)
                       Assert.Contains("application/pdf", correo)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    <Fact>
    Public Sub ACreditOrDebitNoteIsSentAndItsCudeStoredAndItsPdfMailed()
        EnPrograma(Sub() Imprimiendo(Sub()
                       ' Credit and debit notes run through the same steps. For the debit note the
                       ' type used in the PDF name ("NDE") differs from the one in the reply
                       ' ("ND").
                       For Each nota In {New With {.Boton = "CBTf5", .Tipo = "NC", .Enviado = "NC", .Tabla = "cr_table9", .Nombre = "Nota Crédito", .Titulo = "NOTA CRÉDITO"},
                                         New With {.Boton = "CBTf8", .Tipo = "NDE", .Enviado = "ND", .Tabla = "cr_table34", .Nombre = "Nota Débito", .Titulo = "NOTA DÉBITO"}}
                           Dim n = FacturaElectronica(AbrirVentas("CBTf4"))
                           ' The invoice's PEDIDO is closed, so the next Abierto("PEDIDO") returns
                           ' the note's form and not the invoice's.
                           Abierto("PEDIDO").Close()
                           Dim f = AbrirVentas(nota.Boton)
                           Ctl(Of ComboBox)(f, "CB_39").SelectedItem = "FE"
                           Dim factura = Ctl(Of TextBox)(f, "TB_1")
                           factura.Text = n.ToString()
                           Responder("Yes")
                           Tecla(factura, Keys.Enter)
                           ' After the invoice number is entered with Enter, index 1 of CB_51 is
                           ' chosen before the note is saved with Alt+A.
                           Ctl(Of ComboBox)(f, "CB_51").SelectedIndex = 1
                           Responder("Yes")
                           Tecla(f, Keys.A Or Keys.Alt)
                           ' The note's number is the highest DOC_COMP in that note's own table
                           ' for CR001.
                           Dim numero = CInt(Valor("SELECT MAX(DOC_COMP) FROM " & nota.Tabla & " WHERE COMPANY = 'CR001'"))
                           Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente: documento " & nota.Enviado & numero))
                           Dim carpeta = Environment.GetEnvironmentVariable("CALVATO_CORREO")
                           Dim antes = Directory.GetFiles(carpeta, "*.eml")
                           ' No Dialogo call is made here; DIALOGO1 is expected to be open already
                           ' after the note's save.
                           PdfOCorreo(Abierto("DIALOGO1"))
                           Assert.Contains("la " & nota.Nombre & " está en estado EXITOSA", Mensajes)
                           Assert.Equal("4", Valor("SELECT ESTADO_CUFE FROM " & nota.Tabla & " WHERE COMPANY = 'CR001' AND DOC_COMP = @n", "@n", numero))
                           ' The PDF is the note handed over, with its lines and totals, mailed to the customer.
                           Dim pdf = TextoPdf("C:\CalvaTo\CR001\" & nota.Tipo & numero & "FE.pdf")
                           Assert.Contains(nota.Titulo & " No. " & numero, pdf)
                           ' These are regular expressions where " +" absorbs column padding. Two
                           ' units at 10,000.00 make 20,000.00, IVA is 3,800.00 (19% of 20,000),
                           ' and the total is 23,800.00.
                           Assert.Matches("PRODUCTO GRAVADO +2 +10,000.00 +20,000.00", pdf)
                           Assert.Matches("IVA +3,800.00", pdf)
                           Assert.Matches("TOTAL " & nota.Titulo & " +23,800.00", pdf)
                           Assert.Contains("X-Envelope-To: cliente@correo.co", File.ReadAllText(Directory.GetFiles(carpeta, "*.eml").Except(antes).Single()))
                           ' The note's form is closed before the next iteration, which opens a
                           ' new invoice.
                           f.Close()
                       Next
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    ''' <summary>Logs in and opens PEDIDO as GASTOS (expenses, support documents, payroll) from the cash menu.</summary>
    Private Shared Function AbrirGastos() As Form
        Entrar(Catalogo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf21"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_4"), "CBTf5"))
        Return Abierto("PEDIDO")
    End Function

    <Fact>
    Public Sub APayrollIsSentAndItsCuneStored()
        EnPrograma(Sub() Imprimiendo(Sub()
                       Dim f = AbrirGastos()
                       Dim serie = Ctl(Of ComboBox)(f, "CB_39")
                       ' The series is selected by exact text through FindStringExact rather than
                       ' by SelectedItem.
                       serie.SelectedIndex = serie.FindStringExact("NE")
                       Responder("Yes")
                       Buscar(f, "TB_14", "EMPLEADO")
                       Buscar(f, "TB_16", "SALARIO")
                       ' The array holds field names and values in alternating pairs, read two at
                       ' a time as Valor reads its parameters.
                       Dim campos = {"TB_10", "QUINCENA", "TB_5", "100", "TB_8", "15", "TB_9", "43333", "TB_6", "2026-05-01 08:00", "TB_56", "2026-05-15 17:00"}
                       For i = 0 To campos.Length - 1 Step 2
                           Escribir(Ctl(Of TextBox)(f, campos(i)), campos(i + 1))
                       Next
                       Dim caja = Ctl(Of ComboBox)(f, "CB_30")
                       caja.SelectedIndex = caja.FindStringExact("CAJA")
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Escribir(Ctl(Of TextBox)(f, "TB_40"), "NE-1")
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' The payroll number is the highest DOC_COMP of type 'E' and series NE for
                       ' CR001.
                       Dim n = CInt(Valor("SELECT MAX(DOC_COMP) FROM cr_table16 WHERE COMPANY = 'CR001' AND TIPO = 'E' AND TIP_CONS = 'NE'"))
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente: documento NE" & n))
                       PdfOCorreo(Dialogo(f, n))
                       Assert.Contains("la Nómina Electrónica está en estado EXITOSA", Mensajes)
                       Assert.Equal("4", Valor("SELECT ESTADO_CUFE FROM cr_table16 WHERE COMPANY = 'CR001' AND TIP_CONS = 'NE' AND DOC_COMP = @n", "@n", n))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    <Fact>
    Public Sub ASupportDocumentIsSentAndItsCudsStored()
        EnPrograma(Sub() Imprimiendo(Sub()
                       ' The printed documents are listed before the save, so TextoImpreso can
                       ' pick the one this save produces.
                       Dim antes = Impresos()
                       Dim f = AbrirGastos()
                       Dim serie = Ctl(Of ComboBox)(f, "CB_39")
                       serie.SelectedIndex = serie.FindStringExact("DS")
                       Buscar(f, "TB_14", "PROVEEDOR")
                       Dim caja = Ctl(Of ComboBox)(f, "CB_30")
                       caja.SelectedIndex = caja.FindStringExact("CAJA")
                       Escribir(Ctl(Of TextBox)(f, "TB_40"), "CC-55")
                       Escribir(Ctl(Of TextBox)(f, "TB_10"), "REPARACION LOCAL")
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Buscar(f, "TB_16", "GASTOS")
                       Escribir(Ctl(Of TextBox)(f, "TB_9"), "250000")
                       ' Three answers are queued in this order for the prompts raised while the
                       ' support document is saved.
                       Responder("Yes", "OK", "Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       ' The entered value 250000 must print as 250,000.00 on the same line as the
                       ' description.
                       Assert.Matches("REPARACION LOCAL +250,000.00", TextoImpreso(antes, "DOCUMENTO SOPORTE"))
                       Dim n = CInt(Valor("SELECT MAX(DOC_COMP) FROM cr_table16 WHERE COMPANY = 'CR001' AND TIP_CONS = 'DS'"))
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente: documento DS" & n))
                       PdfOCorreo(Dialogo(f, n))
                       Assert.Contains("la Documento Soporte Electrónico está en estado EXITOSA", Mensajes)
                       Assert.Equal("4", Valor("SELECT ESTADO_CUFE FROM cr_table16 WHERE COMPANY = 'CR001' AND TIP_CONS = 'DS' AND DOC_COMP = @n", "@n", n))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    <Fact>
    Public Sub ARejectedInvoiceOrAnUnreachableServiceLeavesItToSend()
        EnPrograma(Sub() Imprimiendo(Sub()
                       Dim f = AbrirVentas("CBTf4")
                       ' PASSW of CR001_2 is blanked so the sending is rejected. Finally restores
                       ' it even if the save throws, so later tests see the usual value.
                       Valor("UPDATE cr_table2 SET PASSW = '' WHERE DOCUMENT = 'CR001_2'")
                       Dim n As Integer
                       Try
                           n = FacturaElectronica(f)
                       Finally
                           Valor("UPDATE cr_table2 SET PASSW = '900123456' WHERE DOCUMENT = 'CR001_2'")
                       End Try
                       Assert.Contains("99 Documento FE" & n & " rechazado por la DIAN: falta el documento del adquiriente", Mensajes)
                       Dim servicio = Environment.GetEnvironmentVariable("CALVATO_SERVICIO_FE")
                       ' The service address is pointed at a loopback port where the connection is
                       ' expected to fail. It is restored in Finally.
                       Environment.SetEnvironmentVariable("CALVATO_SERVICIO_FE", "http://127.0.0.1:9/")
                       Try
                           Clic(Ctl(Of Button)(Dialogo(f, n), "CBTf1"))
                       Finally
                           Environment.SetEnvironmentVariable("CALVATO_SERVICIO_FE", servicio)
                       End Try
                       Assert.Contains("Problemas del servidor de la DIAN, por favor intente de nuevo en 20 minutos", Mensajes)
                       ' After the failed resend the CUFE column must still be NULL, which Valor
                       ' returns as DBNull.Value.
                       Assert.Equal(DBNull.Value, Valor("SELECT CUFE FROM cr_table7 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FE' AND DOC_COMP = @n", "@n", n))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub))
    End Sub

    <Fact>
    Public Sub ASupplierZipIsLoadedAmongTheReceivedInvoices()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       ' The customer nit 900123456 and payment means "2" make a zip that is
                       ' accepted; the other test varies exactly these two values.
                       CargarZip(eventos, ZipFactura("SETP990000101", "900123456", "2"))
                       Assert.Contains(Mensajes, Function(m) m.Contains("SETP990000101 del proveedor PROVEEDOR RADIAN SAS ha sido cargada correctamente"))
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       ' Column 5 holds "_" right after loading; in the event test it becomes
                       ' "030" once an event is accepted.
                       Assert.Equal("_", grid(5, Fila(grid, "SETP990000101")).Value)
                       ' The supplier's nit comes from the invoice embedded in the zip. NUMERO is
                       ' stored without the "SETP" prefix.
                       Assert.Equal("800111222", Valor("SELECT NIT_PROVEEDOR FROM cr_radian_fact WHERE COMPANY = 'CR001' AND NUMERO = '990000101'"))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AZipOfAnotherCustomerOrLoadedBeforeOrPaidInCashIsNotLoaded()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       CargarZip(eventos, ZipFactura("SETP990000102", "811999888", "2"))
                       Assert.Contains("Esta factura esta realizada a otro cliente", Mensajes)
                       Dim zip = ZipFactura("SETP990000103", "900123456", "2")
                       CargarZip(eventos, zip)
                       ' The same file is loaded twice: the first load stores invoice 103, and the
                       ' second must be refused as a duplicate.
                       CargarZip(eventos, zip)
                       Assert.Contains("Esta factura de este proveedor ya fue cargada", Mensajes)
                       CargarZip(eventos, ZipFactura("SETP990000104", "900123456", "1"))
                       Assert.Contains("esta factura es de contado, no necesita radian", Mensajes)
                       ' Of the three numbers only 103 is stored. 102 (another customer) and 104
                       ' (payment means "1") are refused, and the repeated load adds no row, so
                       ' the count is 1.
                       Assert.Equal(1, Valor("SELECT COUNT(*) FROM cr_radian_fact WHERE NUMERO IN ('990000102', '990000103', '990000104')"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ARadianEventIsSentAndAccepted()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       CargarZip(eventos, ZipFactura("SETP990000105", "900123456", "2"))
                       ' A claim (031) before the receipt of goods (032) is refused; the event due is still 030.
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       grid.CurrentCell = grid(0, Fila(grid, "SETP990000105"))
                       DobleClic(grid)
                       Ctl(Of ComboBox)(eventos, "CB_51").SelectedIndex = 4
                       Responder("Yes")
                       Clic(Ctl(Of Button)(eventos, "Button1"))
                       ' After the refusal the row still shows "_".
                       Assert.Equal("_", grid(5, Fila(grid, "SETP990000105")).Value)
                       EnviarEvento(eventos, "SETP990000105")
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente"))
                       Assert.Equal("030", grid(5, Fila(grid, "SETP990000105")).Value)
                       ' The event row is joined to its invoice through DOCUMENT = FACTURA and
                       ' picked by invoice number and event code.
                       Assert.Equal("4", Valor("SELECT E.ESTADO FROM cr_radian_evento E, cr_radian_fact F WHERE F.DOCUMENT = E.FACTURA AND F.NUMERO = '990000105' AND E.EVENTO = '030'"))
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnEventNotSentIsSentAgainFromItsList()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       CargarZip(eventos, ZipFactura("SETP990000106", "900123456", "2"))
                       Dim servicio = Environment.GetEnvironmentVariable("CALVATO_SERVICIO_FE")
                       Environment.SetEnvironmentVariable("CALVATO_SERVICIO_FE", "http://127.0.0.1:9/")
                       Try
                           EnviarEvento(eventos, "SETP990000106")
                       Finally
                           Environment.SetEnvironmentVariable("CALVATO_SERVICIO_FE", servicio)
                       End Try
                       ' With the service unreachable the reply starts with "50 ", and the event
                       ' stays pending.
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("50 "))
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       Dim n = Fila(grid, "SETP990000106")
                       grid.CurrentCell = grid(0, n)
                       ' The row is both current and selected before Enter, which opens
                       ' REENVIO_RADIAN for that invoice.
                       grid.Rows(n).Selected = True
                       Tecla(grid, Keys.Enter)
                       Dim reenvio = Abierto("REENVIO_RADIAN")
                       Dim lista = Ctl(Of DataGridView)(reenvio, "DataGridView1")
                       Assert.Equal(1, lista.Rows.Count)
                       ' Exactly one pending event is listed, with "1" in column 4. After the
                       ' resend, column 4 of the same row must read "4".
                       Assert.Equal("1", lista(4, 0).Value)
                       lista.CurrentCell = lista(0, 0)
                       DobleClic(lista)
                       Responder("Yes")
                       Clic(Ctl(Of Button)(reenvio, "Button1"))
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente"))
                       Assert.Equal("4", lista(4, 0).Value)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                   End Sub)
    End Sub
End Class
