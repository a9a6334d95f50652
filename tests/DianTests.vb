Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms

' Electronic documents with the tax authority: DIALOGO1 after a save, EVENTOS and REENVIO_RADIAN,
' through the generaxml_data stand-in and the stand-in service (stubs/ServiciosFE).
Public Class DianTests
    Private Const Catalogo As String = "dian"

    Private Shared Function Valor(sql As String, ParamArray parametros As Object()) As Object
        Using cn As New SqlConnection("data source = " & Servidor & "; initial catalog = " & Catalogo & "; user id = sa; password = clave")
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                For i = 0 To parametros.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(parametros(i)), parametros(i + 1))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A zip holding a supplier's AttachedDocument with its invoice to the customer nit.</summary>
    Private Shared Function ZipFactura(numero As String, nit As String, formaPago As String) As String
        Dim cac = "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2"
        Dim cbc = "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2"
        Dim factura = "<Invoice xmlns=""urn:oasis:names:specification:ubl:schema:xsd:Invoice-2"" xmlns:cac=""" & cac & """ xmlns:cbc=""" & cbc & """>" &
            "<cbc:ID>" & numero & "</cbc:ID><cbc:UUID>" & New String("c"c, 90) & numero.Substring(numero.Length - 6) & "</cbc:UUID><cbc:IssueDate>2026-01-15</cbc:IssueDate>" &
            "<cac:AccountingSupplierParty><cac:Party><cac:PartyTaxScheme><cbc:RegistrationName>PROVEEDOR RADIAN SAS</cbc:RegistrationName>" &
            "<cbc:CompanyID>800111222</cbc:CompanyID></cac:PartyTaxScheme></cac:Party></cac:AccountingSupplierParty>" &
            "<cac:AccountingCustomerParty><cac:Party><cac:PartyTaxScheme><cbc:CompanyID>" & nit & "</cbc:CompanyID></cac:PartyTaxScheme></cac:Party></cac:AccountingCustomerParty>" &
            "<cac:PaymentMeans><cbc:ID>" & formaPago & "</cbc:ID></cac:PaymentMeans><cac:LegalMonetaryTotal><cbc:PayableAmount>119000.00</cbc:PayableAmount></cac:LegalMonetaryTotal></Invoice>"
        Dim adjunto = "<AttachedDocument xmlns=""urn:oasis:names:specification:ubl:schema:xsd:AttachedDocument-2"" xmlns:cac=""" & cac & """ xmlns:cbc=""" & cbc & """>" &
            "<cbc:ParentDocumentID>" & numero & "</cbc:ParentDocumentID><cac:Attachment><cac:ExternalReference><cbc:Description><![CDATA[" & factura &
            "]]></cbc:Description></cac:ExternalReference></cac:Attachment></AttachedDocument>"
        Dim archivo = Path.Combine(Carpeta, numero & ".zip")
        Using zip = ZipFile.Open(archivo, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("ad" & numero & ".xml").Open())
                w.Write(adjunto)
            End Using
        End Using
        Return archivo
    End Function

    ''' <summary>Picks the file in the form's open-file dialog once it shows, as the user types it and presses Open.</summary>
    Private Shared Sub Elegir(dialogo As FileDialog, archivo As String)
        Dim campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogo)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   Dim forma = CType(campo("form"), Form)
                                   If forma Is Nothing OrElse Not forma.Visible Then Exit Sub
                                   reloj.Stop()
                                   CType(campo("fileNameComboBox"), ComboBox).Text = archivo
                                   CType(campo("openSaveButton"), Button).PerformClick()
                               End Sub
        reloj.Start()
    End Sub

    ''' <summary>Logs in and opens EVENTOS from the purchases menu (Alt+3, EVENTOS RADIAN).</summary>
    Private Shared Function AbrirEventos() As CalvaTo.EVENTOS
        Entrar(Catalogo)
        Tecla(Abierto("inicio"), Keys.D3 Or Keys.Alt)
        Clic(Ctl(Of Button)(Abierto("SubMenu_3"), "CBTf23"))
        Return CType(Abierto("EVENTOS"), CalvaTo.EVENTOS)
    End Function

    Private Shared Sub CargarZip(eventos As CalvaTo.EVENTOS, archivo As String)
        Elegir(eventos.OpenFileDialog1, archivo)
        Clic(Ctl(Of Button)(eventos, "Button11"))
    End Sub

    Private Shared Function Fila(grid As DataGridView, numero As String) As Integer
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) & CStr(r.Cells(2).Value) = numero).Index
    End Function

    ''' <summary>Double-clicks the received invoice's row, confirms and presses the send button (Button1).</summary>
    Private Shared Sub EnviarEvento(eventos As CalvaTo.EVENTOS, numero As String)
        Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
        grid.CurrentCell = grid(0, Fila(grid, numero))
        DobleClic(grid)
        Responder("Yes")
        Clic(Ctl(Of Button)(eventos, "Button1"))
    End Sub

    <Fact>
    Public Sub ASupplierZipIsLoadedAmongTheReceivedInvoices()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       CargarZip(eventos, ZipFactura("SETP990000101", "900123456", "2"))
                       Assert.Contains(Mensajes, Function(m) m.Contains("SETP990000101 del proveedor PROVEEDOR RADIAN SAS ha sido cargada correctamente"))
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       Assert.Equal("_", grid(5, Fila(grid, "SETP990000101")).Value)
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
                       CargarZip(eventos, zip)
                       Assert.Contains("Esta factura de este proveedor ya fue cargada", Mensajes)
                       CargarZip(eventos, ZipFactura("SETP990000104", "900123456", "1"))
                       Assert.Contains("esta factura es de contado, no necesita radian", Mensajes)
                       Assert.Equal(1, Valor("SELECT COUNT(*) FROM cr_radian_fact WHERE NUMERO IN ('990000102', '990000103', '990000104')"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ARadianEventIsSentAndAccepted()
        EnPrograma(Sub()
                       Dim eventos = AbrirEventos()
                       CargarZip(eventos, ZipFactura("SETP990000105", "900123456", "2"))
                       EnviarEvento(eventos, "SETP990000105")
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("00 Procesado correctamente"))
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       Assert.Equal("030", grid(5, Fila(grid, "SETP990000105")).Value)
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
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("50 "))
                       Dim grid = Ctl(Of DataGridView)(eventos, "DataGridView1")
                       Dim n = Fila(grid, "SETP990000106")
                       grid.CurrentCell = grid(0, n)
                       grid.Rows(n).Selected = True
                       Tecla(grid, Keys.Enter)
                       Dim reenvio = Abierto("REENVIO_RADIAN")
                       Dim lista = Ctl(Of DataGridView)(reenvio, "DataGridView1")
                       Assert.Equal(1, lista.Rows.Count)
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
