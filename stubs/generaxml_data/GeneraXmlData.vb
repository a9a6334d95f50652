' Stand-in for the maker's e-invoice library generaxml_data (class facturaDIAN.GeneraXmlData), which
' no registry serves: the 8 methods the program calls. It builds each electronic document's XML from
' the saved document in the company database (Documentos.vb), computes its CUFE, CUDE or CUNE
' (SHA-384), writes it under C:/CalvaTo/<company>/Fac_elect or Nom_elect and hands it to the
' stand-in of the vendor's web services and of the tax authority (stubs/ServiciosFE), whose replies
' it returns in the shapes the program tests. The URL arguments name the vendor's fixed addresses
' and are not used: the service's address is a setting (Base.vb).
Imports System.Drawing.Imaging
Imports System.IO
Imports System.IO.Compression

Namespace facturaDIAN
    ''' <summary>One item of a reply, read late-bound by the program (Camp0 to Camp3).</summary>
    Public Class CamposRespuesta
        Public Property Camp0 As String
        Public Property Camp1 As String
        Public Property Camp2 As String
        Public Property Camp3 As String

        Friend Sub New(c0 As String, c1 As String, c2 As String, c3 As String)
            Camp0 = c0 : Camp1 = c1 : Camp2 = c2 : Camp3 = c3
        End Sub
    End Class

    Public Class GeneraXmlData
        ''' <summary>
        ''' Builds, writes and sends one document, chosen by the service code: Fe0005_EXP invoice,
        ''' Fe0001 credit note, Fe0002 debit note, Fe0009 payroll, Ne0003 payroll adjustment,
        ''' Doc_Sop_1 support document, Radian_1 event (tipoDoc and numero are then the event's
        ''' prefix and number). Returns the service's reply: "00 ..." accepted (also when it was
        ''' accepted before), "99 ..." rejected, "50 ..." service unreachable.
        ''' </summary>
        Public Function consultar_POS_MOBILE(empresa As String, tipoDoc As String, numero As String, opt1 As String, opt2 As String, opt3 As String, accion As String, clave As String, swb As String, codigoServicio As String, urlAsmx As String, urlMode As String, urlBase As String) As String
            Dim clase = Base.Clase(codigoServicio)
            Dim doc As Documento
            Try
                doc = Documentos.Construir(clase, empresa, tipoDoc, numero)
            Catch ex As Exception
                Return "99 No se pudo generar el XML de " & tipoDoc & numero & ": " & ex.Message
            End Try
            If doc Is Nothing Then Return "99 El documento " & tipoDoc & numero & " no existe en la base de datos de " & empresa
            Dim carpeta = "C:/CalvaTo/" & empresa & If(clase = "NE" OrElse clase = "NA", "/Nom_elect/", "/Fac_elect/")
            Directory.CreateDirectory(carpeta)
            doc.Xml.Save(carpeta & doc.Archivo)
            Dim respuesta = Base.Llamar("documento", {"empresa", empresa, "clase", clase, "prefijo", Base.Prefijo(clase, tipoDoc), "numero", numero}, doc.Xml.ToString())
            If respuesta Is Nothing Then respuesta = Base.SinServicio
            If clase = "EV" Then Documentos.GuardarEvento(empresa, tipoDoc, numero, doc.Cufe, respuesta)
            Return respuesta
        End Function

        ''' <summary>State of an invoice (Fe0004_Z), debit note (Fe0003_L) or credit note (Fe0006_Z).</summary>
        Public Function consultar_factura_electronica_FE0004_L(tipoConsulta As String, swb As String, urlAsmx As String, empresa As String, prefijo As String, numero As String, clave As String) As Object()
            Return Consultar(tipoConsulta, empresa, prefijo, numero)
        End Function

        ''' <summary>State of a payroll (Fe0010), payroll adjustment (Ne0011) or support document (Doc_Sop_2).</summary>
        Public Function consultar_nomina_electronica_FE0010(tipoConsulta As String, swb As String, urlAsmx As String, empresa As String, prefijo As String, numero As String, clave As String) As Object()
            Return Consultar(tipoConsulta, empresa, prefijo, numero)
        End Function

        ''' <summary>One item: Camp0 the reply code, Camp1 the CUFE, Camp2 the QR text, Camp3 the state ("4" accepted).</summary>
        Private Function Consultar(tipoConsulta As String, empresa As String, prefijo As String, numero As String) As Object()
            Dim clase = Base.Clase(tipoConsulta)
            Dim r = Base.Llamar("estado", {"empresa", empresa, "clase", clase, "prefijo", Base.Prefijo(clase, prefijo), "numero", numero})
            If r Is Nothing Then Return {New CamposRespuesta(Base.SinServicio, "", "", "")}
            Dim e = XElement.Parse(r)
            Return {New CamposRespuesta(e.@codigo, e.@cufe, e.<qr>.Value, e.@estado)}
        End Function

        ''' <summary>Uploads an invoice made offline (its 24 fields); returns its id on the server, 0 when not uploaded.</summary>
        Public Function sincroniza_off_line(c2 As String, c3 As String, c4 As String, c5 As String, c6 As String, c7 As String, c8 As String, c9 As String, c10 As String, c11 As String, c12 As String, c13 As String, c14 As String, c15 As String, c16 As String, c17 As String, c18 As String, c19 As String, c20 As String, c21 As String, c22 As String, c23 As String, c24 As String, c25 As String, swb As String, cliente As String, urlAsmx As String, urlBase As String) As Integer
            Dim campos = String.Join(vbLf, {c2, c3, c4, c5, c6, c7, c8, c9, c10, c11, c12, c13, c14, c15, c16, c17, c18, c19, c20, c21, c22, c23, c24, c25})
            Dim r = Base.Llamar("offline", {"empresa", c2, "cliente", cliente}, campos)
            Dim id As Integer
            Return If(r IsNot Nothing AndAlso Integer.TryParse(r, id), id, 0)
        End Function

        ''' <summary>Writes carpeta &amp; archivo as a PNG: a QR code for tipo "2", a PDF417 symbol otherwise.</summary>
        Public Sub pdf417(texto As String, carpeta As String, archivo As String, tipo As String, ancho As Integer, alto As Integer, margen As Integer)
            Dim escritor As New ZXing.BarcodeWriter With {
                .Format = If(tipo = "2", ZXing.BarcodeFormat.QR_CODE, ZXing.BarcodeFormat.PDF_417),
                .Options = New ZXing.Common.EncodingOptions With {.Width = ancho, .Height = alto, .Margin = margen}}
            escritor.Options.Hints(ZXing.EncodeHintType.CHARACTER_SET) = "UTF-8"
            ' An empty text has no symbol; a blank one stands for it.
            Using imagen = escritor.Write(If(String.IsNullOrEmpty(texto), " ", texto))
                imagen.Save(carpeta & archivo, ImageFormat.Png)
            End Using
        End Sub

        ''' <summary>
        ''' Reads a supplier's electronic invoice from the Base64 of a zip holding its AttachedDocument
        ''' and keeps it among the company's received invoices (for the RADIAN events). The last item
        ''' carries Camp0 supplier, Camp1 invoice number, Camp2 its date, Camp3 the message.
        ''' </summary>
        Public Function funtion_6_fields(accion As String, swb As String, urlAsmx As String, empresa As String, base64Zip As String, clave As String, usuario As String, versionApp As String, extra As String, urlBase As String) As Object()
            Dim xml As String = Nothing
            Using zip As New ZipArchive(New MemoryStream(Convert.FromBase64String(base64Zip)), ZipArchiveMode.Read)
                For Each entrada In zip.Entries
                    If entrada.Name.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                        Using r As New StreamReader(entrada.Open())
                            xml = r.ReadToEnd()
                        End Using
                        Exit For
                    End If
                Next
            End Using
            If xml Is Nothing Then Return {New CamposRespuesta("", "", "", "El archivo zip no contiene el XML de la factura")}
            Return {Documentos.CargarRecibida(empresa, xml, usuario, versionApp)}
        End Function

        ''' <summary>Keeps the PDF of a document on the server for mailing to correos; returns the server's message.</summary>
        Public Function Add_pdf_to_server(empresa As String, numero As String, prefijo As String, correos As String, tipoDoc As String, clave As String, base64Pdf As String, swb As String, accion As String, urlAsmx As String, urlBase As String) As String
            Dim r = Base.Llamar("pdf", {"empresa", empresa, "tipo", tipoDoc, "prefijo", prefijo, "numero", numero, "correos", correos}, base64Pdf)
            Return If(r, Base.SinServicio)
        End Function

        ''' <summary>
        ''' With accion "Read_img", the company's stored logo in Base64, or "NO EXISTE EL LOGO";
        ''' with any other accion the first argument is a logo in Base64 to store.
        ''' </summary>
        Public Function Add_logo_to_server(formato As String, empresa As String, clave As String, accion As String, urlAsmx As String, urlBase As String) As String
            Dim r As String
            If accion = "Read_img" Then
                r = Base.Llamar("logo", {"empresa", empresa})
            Else
                r = Base.Llamar("logo", {"empresa", empresa}, formato)
            End If
            Return If(r, "")
        End Function
    End Class
End Namespace
