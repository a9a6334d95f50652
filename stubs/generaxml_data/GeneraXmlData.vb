' Stand-in for the maker's e-invoice library generaxml_data (class facturaDIAN.GeneraXmlData).
' Placeholder until issue 12 (electronic documents) writes it.
Namespace facturaDIAN
    Public Class GeneraXmlData
        Private Const Pendiente As String = "generaxml_data: issue 12 (electronic documents) writes this stand-in"

        Public Function consultar_POS_MOBILE(empresa As String, tipoDoc As String, numero As String, opt1 As String, opt2 As String, opt3 As String, accion As String, clave As String, swb As String, codigoServicio As String, urlAsmx As String, urlMode As String, urlBase As String) As String
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Function consultar_factura_electronica_FE0004_L(tipoConsulta As String, swb As String, urlAsmx As String, empresa As String, prefijo As String, numero As String, clave As String) As Object()
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Function consultar_nomina_electronica_FE0010(tipoConsulta As String, swb As String, urlAsmx As String, empresa As String, prefijo As String, numero As String, clave As String) As Object()
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Function sincroniza_off_line(c2 As String, c3 As String, c4 As String, c5 As String, c6 As String, c7 As String, c8 As String, c9 As String, c10 As String, c11 As String, c12 As String, c13 As String, c14 As String, c15 As String, c16 As String, c17 As String, c18 As String, c19 As String, c20 As String, c21 As String, c22 As String, c23 As String, c24 As String, c25 As String, swb As String, cliente As String, urlAsmx As String, urlBase As String) As Integer
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Sub pdf417(texto As String, carpeta As String, archivo As String, tipo As String, ancho As Integer, alto As Integer, margen As Integer)
            Throw New NotImplementedException(Pendiente)
        End Sub

        Public Function funtion_6_fields(accion As String, swb As String, urlAsmx As String, empresa As String, base64Zip As String, clave As String, usuario As String, versionApp As String, extra As String, urlBase As String) As Object()
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Function Add_pdf_to_server(empresa As String, numero As String, prefijo As String, correos As String, tipoDoc As String, clave As String, base64Pdf As String, swb As String, accion As String, urlAsmx As String, urlBase As String) As String
            Throw New NotImplementedException(Pendiente)
        End Function

        Public Function Add_logo_to_server(formato As String, empresa As String, clave As String, accion As String, urlAsmx As String, urlBase As String) As String
            Throw New NotImplementedException(Pendiente)
        End Function
    End Class
End Namespace
