' Stands in for the vendor's electronic-document web services (WebService_FE_21, WebService3_NE_22,
' ServicioRes) and for the tax authority (DIAN) behind them. The generaxml_data stand-in posts each
' document's XML here; this server checks that the XML carries what DIAN requires, keeps the
' document and its state, and answers the status queries; it also keeps the company logo, the PDFs
' it mails to the customer (through the mail server given with --smtp; without one they are only
' kept) and the invoices made offline.
' Usage: dotnet ServiciosFE.dll --port 8093 --data <folder> [--smtp host:port]
' Requests (bodies and replies are UTF-8 text; each also names the client's database, base=):
'   POST /documento?empresa=&clase=&prefijo=&numero=   the XML -> "00 ..." accepted, "99 ..." rejected
'   GET  /estado?empresa=&clase=&prefijo=&numero=      <estado codigo= cufe= estado=><qr/></estado>
'   GET  /logo?empresa=                                 the logo in Base64, or "NO EXISTE EL LOGO"
'   POST /logo?empresa=                                 a logo in Base64 to keep
'   POST /pdf?empresa=&tipo=&prefijo=&numero=&correos=  a PDF in Base64 to keep for its addressees
'   POST /offline?empresa=&cliente=                     an offline invoice's fields, one a line -> new id
' clase: FE invoice, NC credit note, ND debit note, NE payroll, NA payroll adjustment, DS support
' document, EV RADIAN event.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Private datos As String = "serviciosfe"
    Private smtp As String = ""
    Private ReadOnly candado As New Object

    Sub Main(args As String())
        Dim port = 8093
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : datos = args(i + 1)
                Case "--smtp" : smtp = args(i + 1)
            End Select
        Next
        Directory.CreateDirectory(datos)
        Dim oyente As New HttpListener()
        oyente.Prefixes.Add("http://127.0.0.1:" & port & "/")
        oyente.Start()
        Console.WriteLine("Servicios FE stand-in listening on 127.0.0.1:" & port & ", data in " & Path.GetFullPath(datos))
        Do
            Dim ctx = oyente.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Atender(ctx))
        Loop
    End Sub

    Private Sub Atender(ctx As HttpListenerContext)
        Dim q = ctx.Request.QueryString
        ' A client's company is kept apart per installation (its database, "base").
        Dim empresa = q("base") & "_" & q("empresa")
        Dim respuesta As String
        Try
            Dim cuerpo = ""
            Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                cuerpo = r.ReadToEnd()
            End Using
            SyncLock candado
                Select Case ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath
                    Case "POST /documento" : respuesta = Recibir(empresa, q("clase"), q("prefijo") & q("numero"), cuerpo)
                    Case "GET /estado" : respuesta = Estado(empresa, q("clase"), q("prefijo") & q("numero"))
                    Case "GET /logo" : respuesta = LeerLogo(empresa)
                    Case "POST /logo" : respuesta = GuardarLogo(empresa, cuerpo)
                    Case "POST /pdf" : respuesta = GuardarPdf(empresa, q("tipo"), q("prefijo") & q("numero"), q("correos"), cuerpo)
                    Case "POST /offline" : respuesta = GuardarOffline(empresa, q("cliente"), cuerpo)
                    Case Else
                        ctx.Response.StatusCode = 404
                        respuesta = "no existe " & ctx.Request.Url.AbsolutePath
                End Select
            End SyncLock
        Catch ex As Exception
            ctx.Response.StatusCode = 500
            respuesta = ex.Message
        End Try
        Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery & " -> " & Left(respuesta, 120))
        Dim b = Encoding.UTF8.GetBytes(respuesta)
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.OutputStream.Write(b, 0, b.Length)
        ctx.Response.Close()
    End Sub

    Private Function Left(s As String, n As Integer) As String
        Return If(s.Length > n, s.Substring(0, n), s).Replace(vbLf, " ")
    End Function

    ''' <summary>A name made safe for a file: letters, digits, '-' and '_' only.</summary>
    Private Function Seguro(s As String) As String
        Return New String((If(s, "")).Select(Function(c) If(Char.IsLetterOrDigit(c) OrElse c = "-"c OrElse c = "_"c, c, "_"c)).ToArray())
    End Function

    Private Function Carpeta(empresa As String, ParamArray partes As String()) As String
        Dim p = Path.Combine({datos, Seguro(empresa)}.Concat(partes.Select(AddressOf Seguro)).ToArray())
        Directory.CreateDirectory(p)
        Return p
    End Function

    ''' <summary>
    ''' The value at a path of local names: the first name among the root's children (or, failing
    ''' that, anywhere below), the rest anywhere below the previous one; "@name" reads an attribute.
    ''' </summary>
    Private Function Valor(raiz As XElement, ruta As String) As String
        Dim atributo As String = Nothing
        If ruta.Contains("@") Then
            atributo = ruta.Substring(ruta.IndexOf("@"c) + 1)
            ruta = ruta.Substring(0, ruta.IndexOf("@"c))
        End If
        Dim e = raiz
        Dim primero = True
        For Each parte In ruta.Split("/"c)
            Dim nombre = parte
            Dim siguiente = If(primero, e.Elements().FirstOrDefault(Function(x) x.Name.LocalName = nombre), Nothing)
            If siguiente Is Nothing Then siguiente = e.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = nombre)
            If siguiente Is Nothing Then Return ""
            e = siguiente
            primero = False
        Next
        If atributo IsNot Nothing Then Return If(e.Attribute(atributo)?.Value, "").Trim()
        Return e.Value.Trim()
    End Function

    ' What each class of document must carry: path|what is missing when it is empty. A path ending in
    ' '#' must occur at least once, one ending in '+' must be a number above zero.
    Private ReadOnly Reglas As New Dictionary(Of String, String()) From {
        {"FE", {"ID|el número", "UUID|el CUFE", "IssueDate|la fecha de expedición", "InvoiceAuthorization|la resolución de numeración",
                "AccountingSupplierParty/CompanyID|el NIT del emisor", "AccountingCustomerParty/CompanyID|el documento del adquiriente",
                "InvoiceLine#|las líneas", "LegalMonetaryTotal/PayableAmount+|el valor total"}},
        {"DS", {"ID|el número", "UUID|el CUDS", "IssueDate|la fecha de expedición", "InvoiceAuthorization|la resolución de numeración",
                "AccountingSupplierParty/CompanyID|el documento del proveedor", "AccountingCustomerParty/CompanyID|el NIT del adquiriente",
                "InvoiceLine#|las líneas", "LegalMonetaryTotal/PayableAmount+|el valor total"}},
        {"NC", {"ID|el número", "UUID|el CUDE", "IssueDate|la fecha de expedición", "DiscrepancyResponse/ResponseCode|el concepto de la nota",
                "BillingReference/ID|la factura a la que se refiere", "AccountingSupplierParty/CompanyID|el NIT del emisor",
                "AccountingCustomerParty/CompanyID|el documento del adquiriente", "CreditNoteLine#|las líneas", "LegalMonetaryTotal/PayableAmount+|el valor total"}},
        {"ND", {"ID|el número", "UUID|el CUDE", "IssueDate|la fecha de expedición", "BillingReference/ID|la factura a la que se refiere",
                "AccountingSupplierParty/CompanyID|el NIT del emisor", "AccountingCustomerParty/CompanyID|el documento del adquiriente",
                "DebitNoteLine#|las líneas", "RequestedMonetaryTotal/PayableAmount+|el valor total"}},
        {"NE", {"NumeroSecuenciaXML@Numero|el número", "InformacionGeneral@CUNE|el CUNE", "Empleador@NIT|el NIT del empleador",
                "Trabajador@NumeroDocumento|el documento del trabajador", "Devengados#|los devengados", "ComprobanteTotal+|el total"}},
        {"NA", {"ReemplazandoPredecesor@CUNEPred|el CUNE de la nómina que se ajusta", "NumeroSecuenciaXML@Numero|el número",
                "InformacionGeneral@CUNE|el CUNE", "Empleador@NIT|el NIT del empleador", "Trabajador@NumeroDocumento|el documento del trabajador",
                "ComprobanteTotal+|el total"}},
        {"EV", {"ID|el número", "UUID|el CUDE", "SenderParty/CompanyID|el NIT de quien envía el evento",
                "ReceiverParty/CompanyID|el NIT del emisor de la factura", "DocumentResponse/ResponseCode|el código del evento",
                "DocumentReference/UUID|el CUFE de la factura"}}}

    ''' <summary>What the document lacks, as the tax authority would report it, or "".</summary>
    Private Function Faltante(clase As String, raiz As XElement) As String
        If Not Reglas.ContainsKey(clase) Then Return "clase de documento desconocida " & clase
        Dim faltan As New List(Of String)
        For Each regla In Reglas(clase)
            Dim ruta = regla.Split("|"c)(0)
            Dim que = regla.Split("|"c)(1)
            If ruta.EndsWith("#") Then
                Dim nombre = ruta.TrimEnd("#"c)
                If Not raiz.Descendants().Any(Function(x) x.Name.LocalName = nombre) Then faltan.Add(que)
            ElseIf ruta.EndsWith("+") Then
                Dim n As Double
                If Not Double.TryParse(Valor(raiz, ruta.TrimEnd("+"c)), NumberStyles.Float, CultureInfo.InvariantCulture, n) OrElse n <= 0 Then faltan.Add(que)
            ElseIf Valor(raiz, ruta) = "" Then
                faltan.Add(que)
            End If
        Next
        Return If(faltan.Count = 0, "", "falta " & String.Join(", ", faltan))
    End Function

    ''' <summary>RADIAN's order of events on one invoice: 032 after 030, 031 and 033 after 032, each once.</summary>
    Private Function ReglaEvento(empresa As String, raiz As XElement, ByRef archivo As String) As String
        Dim cufe = Valor(raiz, "DocumentReference/UUID")
        Dim codigo = Valor(raiz, "DocumentResponse/ResponseCode")
        archivo = Path.Combine(Carpeta(empresa, "EV"), Seguro(cufe) & ".eventos")
        Dim hechos = If(File.Exists(archivo), File.ReadAllLines(archivo), New String() {})
        If hechos.Contains(codigo) Then Return "el evento " & codigo & " ya está registrado para esa factura"
        Dim previo = If(codigo = "032", "030", If(codigo = "031" OrElse codigo = "033", "032", ""))
        If previo <> "" AndAlso Not hechos.Contains(previo) Then Return "el evento " & codigo & " requiere el evento " & previo & " registrado antes"
        If Not {"030", "031", "032", "033"}.Contains(codigo) Then Return "código de evento no válido " & codigo
        Return ""
    End Function

    Private Function Recibir(empresa As String, clase As String, id As String, xml As String) As String
        Dim raiz As XElement
        Try
            raiz = XDocument.Parse(xml).Root
        Catch ex As Exception
            Return "99 Documento " & id & " rechazado por la DIAN: el XML no es válido (" & ex.Message & ")"
        End Try
        Dim nomina = clase = "NE" OrElse clase = "NA"
        Dim cufe = If(nomina, Valor(raiz, "InformacionGeneral@CUNE"), Valor(raiz, "UUID"))
        Dim archivo = Path.Combine(Carpeta(empresa, clase), Seguro(id))
        ' The replies name the document by its own number, the files by the key it is asked by.
        Dim numero = If(nomina, Valor(raiz, "NumeroSecuenciaXML@Numero"), Valor(raiz, "ID"))
        If numero <> "" Then id = numero
        If File.Exists(archivo & ".estado") Then
            Dim anterior = XElement.Load(archivo & ".estado")
            If anterior.@estado = "4" AndAlso anterior.@cufe = cufe Then Return "00 El documento " & id & " ya fue recibido y validado por la DIAN. CUFE: " & cufe
            If anterior.@estado = "4" Then Return "99 Documento " & id & " rechazado por la DIAN: ese número ya fue validado con otro CUFE (" & anterior.@cufe & ")"
        End If
        ' Only the presence of the listed fields and positive totals is checked here; DIAN also
        ' verifies the document's digital signature and recomputes its CUFE, which this stub never
        ' does.
        Dim falta = Faltante(clase, raiz)
        Dim eventos As String = Nothing
        If falta = "" AndAlso clase = "EV" Then falta = ReglaEvento(empresa, raiz, eventos)
        Dim texto = If(falta = "", "00 Procesado correctamente: documento " & id & " validado por la DIAN. CUFE: " & cufe,
                                   "99 Documento " & id & " rechazado por la DIAN: " & falta)
        File.WriteAllText(archivo & ".xml", xml)
        Dim qr = Valor(raiz, If(nomina, "CodigoQR", "QRCode"))
        Dim estado As New XElement("estado", New XAttribute("codigo", If(falta = "", "00", "99")), New XAttribute("cufe", cufe),
                                   New XAttribute("estado", If(falta = "", "4", "1")), New XElement("qr", qr), New XElement("respuesta", texto))
        estado.Save(archivo & ".estado")
        If falta = "" AndAlso eventos IsNot Nothing Then File.AppendAllLines(eventos, {Valor(raiz, "DocumentResponse/ResponseCode")})
        Return texto
    End Function

    ''' <summary>The state of a document: 00 validated (state 4), 99 rejected, 66 never received.</summary>
    Private Function Estado(empresa As String, clase As String, id As String) As String
        Dim archivo = Path.Combine(Carpeta(empresa, clase), Seguro(id) & ".estado")
        If File.Exists(archivo) Then Return XElement.Load(archivo).ToString()
        Return New XElement("estado", New XAttribute("codigo", "66"), New XAttribute("cufe", ""), New XAttribute("estado", "1"),
                            New XElement("qr", ""), New XElement("respuesta", "66 El documento " & id & " no ha sido recibido por la DIAN")).ToString()
    End Function

    Private Function LeerLogo(empresa As String) As String
        Dim archivo = Path.Combine(Carpeta(empresa), "logo.b64")
        Return If(File.Exists(archivo), File.ReadAllText(archivo), "NO EXISTE EL LOGO")
    End Function

    Private Function GuardarLogo(empresa As String, base64 As String) As String
        Convert.FromBase64String(base64)
        File.WriteAllText(Path.Combine(Carpeta(empresa), "logo.b64"), base64)
        Return "LOGO GUARDADO"
    End Function

    Private Function GuardarPdf(empresa As String, tipo As String, id As String, correos As String, base64 As String) As String
        Dim bytes = Convert.FromBase64String(base64)
        If bytes.Length < 5 OrElse Encoding.ASCII.GetString(bytes, 0, 5) <> "%PDF-" Then Return "ERROR: el archivo recibido no es un PDF"
        Dim archivo = Path.Combine(Carpeta(empresa, "pdf"), Seguro(tipo & "_" & id))
        File.WriteAllBytes(archivo & ".pdf", bytes)
        File.WriteAllText(archivo & ".correo", If(correos, ""))
        If smtp = "" OrElse String.IsNullOrWhiteSpace(correos) Then Return "El PDF del documento " & tipo & " " & id & " quedó guardado en el servidor"
        Try
            Enviar(correos.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(c) c.Trim()).ToArray(),
                   "Documento electrónico " & tipo & " " & id, "Adjuntamos el documento electrónico " & id & " validado por la DIAN.", bytes, Seguro(tipo & "_" & id) & ".pdf")
        Catch ex As Exception
            Return "El PDF del documento " & tipo & " " & id & " quedó guardado en el servidor; el correo no se pudo enviar: " & ex.Message
        End Try
        Return "El PDF del documento " & tipo & " " & id & " fue enviado por correo a " & correos
    End Function

    ''' <summary>
    ''' Mails a PDF through the mail server given with --smtp: EHLO, STARTTLS, AUTH PLAIN, one
    ''' message with the text and the PDF attached.
    ''' </summary>
    Private Sub Enviar(para As String(), asunto As String, texto As String, pdf As Byte(), nombre As String)
        Dim servidor = smtp.Split(":"c)
        Using tcp As New TcpClient(servidor(0), CInt(servidor(1)))
            Dim flujo As Stream = tcp.GetStream()
            Dim lector As New StreamReader(flujo, Encoding.ASCII)
            Dim orden = Sub(linea As String, codigo As String)
                            If linea IsNot Nothing Then
                                Dim b = Encoding.ASCII.GetBytes(linea & vbCrLf)
                                flujo.Write(b, 0, b.Length)
                            End If
                            Dim r As String
                            Do
                                r = lector.ReadLine()
                            Loop While r IsNot Nothing AndAlso r.Length > 3 AndAlso r(3) = "-"c
                            If r Is Nothing OrElse Not r.StartsWith(codigo) Then Throw New IOException(If(r, "el servidor de correo cerró la conexión"))
                        End Sub
            orden(Nothing, "220")
            orden("EHLO servicio-fe", "250")
            orden("STARTTLS", "220")
            Dim ssl As New SslStream(flujo)
            ssl.AuthenticateAsClient(servidor(0))
            flujo = ssl
            lector = New StreamReader(ssl, Encoding.ASCII)
            orden("EHLO servicio-fe", "250")
            orden("AUTH PLAIN " & Convert.ToBase64String(Encoding.UTF8.GetBytes(ChrW(0) & "servicio-fe" & ChrW(0) & "servicio-fe")), "235")
            orden("MAIL FROM:<facturacion@servicio-fe.example>", "250")
            For Each c In para
                orden("RCPT TO:<" & c & ">", "250")
            Next
            orden("DATA", "354")
            Dim m As New StringBuilder()
            m.Append("From: facturacion@servicio-fe.example" & vbCrLf & "To: " & String.Join(", ", para) & vbCrLf)
            m.Append("Subject: =?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(asunto)) & "?=" & vbCrLf)
            m.Append("MIME-Version: 1.0" & vbCrLf & "Content-Type: multipart/mixed; boundary=""limite""" & vbCrLf & vbCrLf)
            m.Append("--limite" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf)
            m.Append(Convert.ToBase64String(Encoding.UTF8.GetBytes(texto), Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
            m.Append("--limite" & vbCrLf & "Content-Type: application/pdf; name=""" & nombre & """" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf)
            m.Append("Content-Disposition: attachment; filename=""" & nombre & """" & vbCrLf & vbCrLf)
            m.Append(Convert.ToBase64String(pdf, Base64FormattingOptions.InsertLineBreaks) & vbCrLf & "--limite--" & vbCrLf & ".")
            orden(m.ToString(), "250")
            orden("QUIT", "221")
        End Using
    End Sub

    Private Function GuardarOffline(empresa As String, cliente As String, campos As String) As String
        Dim archivo = Path.Combine(Carpeta(empresa), "offline.txt")
        File.AppendAllLines(archivo, {cliente & vbTab & campos.Replace(vbCr, "").Replace(vbLf, vbTab)})
        Return File.ReadAllLines(archivo).Length.ToString()
    End Function
End Module
