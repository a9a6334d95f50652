Imports System.Data.SqlClient
Imports System.IO

' The document as PDF and by e-mail: PEDIDO.Print_Pdf, enviar_Mail through the SMTP
' stand-in (stubs/Correo, CALVATO_SMTP_PORT, messages in CALVATO_CORREO).
Public Class PdfTests
    ''' <summary>
    ''' The catalog that Entrar points the program at and that Valor queries, so the rows the
    ''' program saves are the rows the assertions read.
    ''' </summary>
    Private Const Catalogo As String = "pdf_correo"

    Private Shared Function Valor(sql As String, ParamArray valores() As Object) As Object
        Using cn As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Catalogo & ";User ID=sa;Password=clave")
            Dim cmd As New SqlCommand(sql, cn)
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Logs in, opens FACTURA from the sales menu and saves a cash invoice of two lines (28,800.00); its number.</summary>
    Private Shared Function Facturar(correo As String, empresa As String, Optional porCorreo As Boolean = False) As Integer
        ' The invoice number is read back by the company passed in, so the login and that company
        ' must belong together.
        Entrar(Catalogo, correo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), "CBTf4"))
        Dim f = Abierto("PEDIDO")
        ' Buscar picks the first row the search lists, so each customer and product search needs
        ' its match first.
        Buscar(f, "TB_14", "PRUEBA")
        ' FORMA_PAGO 0 with the CAJA account makes the invoice a cash one.
        Ctl(Of ComboBox)(f, "CB_31").Text = "0"
        Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
        Buscar(f, "TB_16", "GRAVADO")
        ' Escribir sets the quantity and raises Leave as Tab would; two of the first product and
        ' one of the second make the two lines.
        Escribir(Ctl(Of TextBox)(f, "TB_8"), "2")
        Buscar(f, "TB_16", "EXCLUIDO")
        Escribir(Ctl(Of TextBox)(f, "TB_8"), "1")
        ' rChB_1 is ticked only when asked, so the second test mails with Alt+M instead.
        If porCorreo Then Clic(Ctl(Of CheckBox)(f, "rChB_1"))
        ' Queued before saving so that the question the save raises is answered Yes by the UI
        ' thread's timer.
        Responder("Yes")
        Tecla(f, Keys.A Or Keys.Alt)
        ' The newest POS number of the company is taken as the invoice just saved; with no POS
        ' invoice MAX gives DBNull and CInt throws.
        Return CInt(Valor("SELECT MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = @p0 AND TIP_CONS = 'POS'", empresa))
    End Function

    Private Shared Function Correos() As String()
        ' An unset variable or a missing folder gives an empty list, so the before and after
        ' comparisons still hold.
        Dim carpeta = Environment.GetEnvironmentVariable("CALVATO_CORREO")
        Return If(Directory.Exists(carpeta), Directory.GetFiles(carpeta, "*.eml"), New String() {})
    End Function

    <Fact>
    Public Sub AnInvoiceSavedWithTheMailBoxIsWrittenAsPdfAndAMissingSenderStopsTheMail()
        EnPrograma(Sub()
                       ' One line a page (items_factura is the company's COMENT): two lines, two pages.
                       Valor("UPDATE cr_table1 SET COMENT = '1' WHERE COMPANY = 'CR001'")
                       ' Taken before saving, to show below that no message file was added.
                       Dim antes = Correos()
                       Dim n = Facturar("admin@calvato.co", "CR001", True)
                       ' NombreArchivo is the path of the PDF the save wrote.
                       Dim pedido = CType(Abierto("PEDIDO"), CalvaTo.PEDIDO)
                       Dim texto = TextoPdf(pedido.NombreArchivo)
                       Assert.Contains("FACTURA DE VENTA POS No. " & n, texto)
                       Assert.Contains("PRODUCTO GRAVADO", texto)
                       Assert.Contains("PRODUCTO EXCLUIDO", texto)
                       Assert.Contains(FormatNumber(28800, 2), texto)
                       Assert.Contains("VEINTIOCHO MIL OCHOCIENTOS", texto)
                       ' pdftotext ends each page with a form feed, so piece 1 is the second
                       ' page's text.
                       Assert.Contains("Página 2 de 2", texto.Split(ChrW(12))(1))
                       ' CR001 keeps no sender (EMAIL_S 'N'): imp shows the failure and nothing is sent.
                       Assert.Contains(Mensajes, Function(m) m.StartsWith("error" & vbCrLf))
                       ' Assert.Equal compares the two file lists item by item, in order.
                       Assert.Equal(antes, Correos())
                   End Sub)
    End Sub

    <Fact>
    Public Sub AltMMailsTheInvoicePdfWithItsLogoToTheCustomer()
        EnPrograma(Sub()
                       ' The port comes from CALVATO_SMTP_PORT, or 2525 when it is unset.
                       Valor("UPDATE cr_table1 SET PUERTO_MAIL = @p0 WHERE COMPANY = 'CR057'", If(Environment.GetEnvironmentVariable("CALVATO_SMTP_PORT"), "2525"))
                       Directory.CreateDirectory("C:\CalvaTo\CR057")
                       Using logo As New Drawing.Bitmap(40, 20)
                           ' A blank 40 by 20 JPEG is enough for the image check below.
                           logo.Save("C:\CalvaTo\CR057\Logo.jpg", Drawing.Imaging.ImageFormat.Jpeg)
                       End Using
                       Dim antes = Correos()
                       Dim n = Facturar("correo@calvato.co", "CR057")
                       Dim f = Abierto("PEDIDO")
                       Dim tb = Ctl(Of TextBox)(f, "TextBox52")
                       ' The invoice is called up by its number before Alt+M mails it.
                       tb.Text = n.ToString()
                       Tecla(tb, Keys.Enter)
                       Tecla(f, Keys.M Or Keys.Alt)
                       Assert.Contains("Correo enviado correctamente", Mensajes)
                       Dim pdf = CType(f, CalvaTo.PEDIDO).NombreArchivo
                       Assert.Contains("FACTURA DE VENTA POS No. " & n, TextoPdf(pdf))
                       ' Read as ASCII, the raw PDF holds an image XObject only if the logo was
                       ' embedded.
                       Assert.Contains("/Subtype/Image", File.ReadAllText(pdf, Text.Encoding.ASCII))
                       ' Single fails unless exactly one new message file appeared.
                       Dim correo = File.ReadAllText(Correos().Except(antes).Single())
                       Assert.Contains("X-Envelope-To: cliente@correo.co", correo)
                       Assert.Contains("X-Auth-User: correo@calvato.co", correo)
                       Assert.Contains("application/pdf", correo)
                       ' 60 Base64 characters encode the first 45 bytes of the PDF and fit inside
                       ' one 76-character MIME line, so they appear unbroken in the message.
                       Assert.Contains(Convert.ToBase64String(File.ReadAllBytes(pdf)).Substring(0, 60), correo)
                   End Sub)
    End Sub
End Class
