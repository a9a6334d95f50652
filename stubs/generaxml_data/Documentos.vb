' Part of the generaxml_data stand-in: reads each document from the company database and builds its
' XML as the tax authority's technical annexes lay it out (UBL 2.1 for invoices, notes, support
' documents and RADIAN events; the payroll schema for payroll and its adjustments), with its CUFE,
' CUDE, CUDS or CUNE: the SHA-384 of the fields the annex lists, concatenated. The series'
' resolution stands for the technical key (none is stored); the software PIN is this library's own.
' It also keeps the supplier invoices read from an AttachedDocument and the state of RADIAN events.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Builds the XML of one company document, plus its SHA-384 code and file name, from database rows,
''' and records received supplier invoices and RADIAN event replies. Construir opens a connection
''' and sends the class code to one builder: FE is a sales invoice, NC and ND are notes, DS is a
''' support document, NE and NA are payroll and its adjustment, and any other code is a RADIAN
''' ApplicationResponse. Each builder returns Nothing when its header row is not found. Otherwise it
''' turns the detail rows into Linea amounts and hashes its listed fields, concatenated, through
''' Resumen as lowercase hex. It then nests the UBL or payroll elements through the B and G helpers
''' and returns a Documento. GuardarEvento stores an event's code and reply. CargarRecibida reads
''' the invoice carried as text inside an AttachedDocument and inserts it into cr_radian_fact,
''' unless it names another buyer, is already stored or was a cash sale.
''' </summary>
Friend Class Documento
    Public Xml As XDocument
    Public Archivo As String
    Public Cufe As String
End Class

Friend Class Parte
    Public Nit As String = ""
    Public Nombre As String = ""
    Public Direccion As String = ""
    Public Correo As String = ""
End Class

Friend Class Linea
    Public Codigo, Descripcion As String
    Public Cantidad, Base, PorcIva As Double
    Public ReadOnly Property Iva As Double
        Get
            Return Math.Round(Base * PorcIva / 100, 2)
        End Get
    End Property
End Class

Friend Module Documentos
    Private ReadOnly cac As XNamespace = "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2"
    Private ReadOnly cbc As XNamespace = "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2"
    Private ReadOnly ext As XNamespace = "urn:oasis:names:specification:ubl:schema:xsd:CommonExtensionComponents-2"
    Private ReadOnly sts As XNamespace = "dian:gov:co:facturaelectronica:Structures-2-1"
    Private Const Pin As String = "CalvaTo-1"
    Private ReadOnly Deducciones As String() = {"Salud", "FondoPension", "FondoSP", "Sindicatos", "Sanciones", "Libranzas", "PagosTerceros",
        "Anticipos", "OtrasDeducciones", "PensionVoluntaria", "RetencionFuente", "AFC", "Cooperativa", "EmbargoFiscal", "PlanComplementarios",
        "Educacion", "Reintegro", "Deuda"}

    Friend Function Construir(clase As String, empresa As String, prefijo As String, numero As String) As Documento
        Dim clave = Pin
        Using cn = Conexion()
            Select Case clase
                Case "FE" : Return Factura(cn, empresa, prefijo, numero, clave)
                Case "NC", "ND" : Return Nota(cn, clase, empresa, prefijo, numero, clave)
                Case "DS" : Return Soporte(cn, empresa, prefijo, numero, clave)
                Case "NE", "NA" : Return Nomina(cn, clase, empresa, prefijo, numero, clave)
                Case Else : Return Evento(cn, empresa, prefijo, numero, clave)
            End Select
        End Using
    End Function

    Friend Function Resumen(ParamArray partes As String()) As String
        Using h = SHA384.Create()
            Return String.Concat(h.ComputeHash(Encoding.UTF8.GetBytes(String.Concat(partes))).Select(Function(x) x.ToString("x2")))
        End Using
    End Function

    Private Function M(v As Double) As String
        Return v.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    Private Function Dia(f As Date) As String
        Return f.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Private Function Hora(f As Date) As String
        Return f.ToString("HH:mm:ss", CultureInfo.InvariantCulture) & "-05:00"
    End Function

    Private Function B(nombre As String, valor As Object, ParamArray atributos As XAttribute()) As XElement
        Return New XElement(cbc + nombre, atributos, valor)
    End Function

    Private Function G(nombre As String, ParamArray hijos As Object()) As XElement
        Return New XElement(cac + nombre, hijos)
    End Function

    Private Function ParteEmpresa(cn As SqlConnection, codigo As String) As Parte
        Dim e = Primera(cn, "SELECT NAME, NIT FROM cr_table1 WHERE COMPANY = @e", "@e", codigo)
        Return New Parte With {.Nit = Cad(e, "NIT"), .Nombre = Cad(e, "NAME")}
    End Function

    Private Function ParteCliente(cn As SqlConnection, empresa As String, apto As String) As Parte
        Dim c = Primera(cn, "SELECT NAME, PASSW, ADRESS, MAIL FROM cr_table2 WHERE COMPANY = @e AND APTO = @a", "@e", empresa, "@a", apto)
        Return New Parte With {.Nit = Cad(c, "PASSW"), .Nombre = Cad(c, "NAME"), .Direccion = Cad(c, "ADRESS"), .Correo = Cad(c, "MAIL")}
    End Function

    ''' <summary>A supplier or employee (cr_table12, DOCUMENT = company + NIT).</summary>
    Private Function Tercero(cn As SqlConnection, empresa As String, codigo As String) As Parte
        Dim t = Primera(cn, "SELECT DOCUMENT, NAME, ADRESS, MAIL FROM cr_table12 WHERE COMPANY = @e AND (DOCUMENT = @d OR DOCUMENT = @c)", "@e", empresa, "@d", empresa & codigo, "@c", codigo)
        If t Is Nothing Then Return New Parte()
        Dim nit = Cad(t, "DOCUMENT")
        If nit.StartsWith(empresa) Then nit = nit.Substring(empresa.Length)
        Return New Parte With {.Nit = nit, .Nombre = Cad(t, "NAME"), .Direccion = Cad(t, "ADRESS"), .Correo = Cad(t, "MAIL")}
    End Function

    Private Function Serie(cn As SqlConnection, empresa As String, prefijo As String) As Dictionary(Of String, Object)
        Return Primera(cn, "SELECT RESOLUCION, [DESDE#] AS DESDE, [HASTA#] AS HASTA, VIGENCIA, T_AMB FROM cr_table30 WHERE COMPANY = @e AND TIP_CONS = @p", "@e", empresa, "@p", prefijo)
    End Function

    ''' <summary>1 production, 2 tests, as the series' T_AMB says (tests when it says neither).</summary>
    Private Function Ambiente(s As Dictionary(Of String, Object)) As String
        Return If(Cad(s, "T_AMB") = "1", "1", "2")
    End Function

    ''' <summary>Line amounts of the company's setting: character 2 of PARAMETROS_ANDROID "1" takes each line's own VAT rate, character 3 "1" means prices include VAT.</summary>
    Private Function NuevaLinea(cn As SqlConnection, empresa As String, l As Dictionary(Of String, Object), cantidad As Double, precio As Double, tasaLinea As Object, dcto As Double) As Linea
        Dim p = Cad(Primera(cn, "SELECT PARAMETROS_ANDROID FROM cr_table1 WHERE COMPANY = @e", "@e", empresa), "PARAMETROS_ANDROID").PadRight(3, "0"c)
        Dim tasa = If(p(1) = "1" AndAlso tasaLinea IsNot Nothing, Convert.ToDouble(tasaLinea), Num(l, "IVA"))
        Dim bruto = cantidad * precio * (1 - dcto / 100)
        Return New Linea With {.Codigo = Cad(l, "PTO"), .Descripcion = If(Cad(l, "DESCR") = "", Cad(l, "PTO"), Cad(l, "DESCR")), .Cantidad = cantidad,
                               .Base = Math.Round(If(p(2) = "1", bruto / (1 + tasa / 100), bruto), 2), .PorcIva = tasa}
    End Function

    Private Function ParteUbl(nombre As String, p As Parte) As XElement
        Return G(nombre, B("AdditionalAccountID", If(p.Nit.Length >= 9, "1", "2")),
                 G("Party", G("PartyName", B("Name", p.Nombre)),
                   G("PhysicalLocation", G("Address", G("AddressLine", B("Line", p.Direccion)), G("Country", B("IdentificationCode", "CO")))),
                   G("PartyTaxScheme", B("RegistrationName", p.Nombre), B("CompanyID", p.Nit, New XAttribute("schemeAgencyID", "195"), New XAttribute("schemeName", If(p.Nit.Length >= 9, "31", "13"))),
                     G("TaxScheme", B("ID", "01"), B("Name", "IVA"))),
                   G("Contact", B("ElectronicMail", p.Correo))))
    End Function

    Private Function Extensiones(id As String, clave As String, Optional ctl As XElement = Nothing, Optional qr As String = Nothing) As XElement
        Return New XElement(ext + "UBLExtensions", New XElement(ext + "UBLExtension", New XElement(ext + "ExtensionContent",
            New XElement(sts + "DianExtensions", ctl,
                New XElement(sts + "SoftwareProvider", New XElement(sts + "SoftwareID", "CalvaTo")),
                New XElement(sts + "SoftwareSecurityCode", Resumen("CalvaTo", clave, id)),
                If(qr Is Nothing, Nothing, New XElement(sts + "QRCode", qr))))))
    End Function

    Private Function Control(s As Dictionary(Of String, Object), prefijo As String) As XElement
        Return New XElement(sts + "InvoiceControl", New XElement(sts + "InvoiceAuthorization", Cad(s, "RESOLUCION")),
            New XElement(sts + "AuthorizationPeriod", B("EndDate", Dia(Fec(s, "VIGENCIA")))),
            New XElement(sts + "AuthorizedInvoices", New XElement(sts + "Prefix", prefijo), New XElement(sts + "From", Cad(s, "DESDE")), New XElement(sts + "To", Cad(s, "HASTA"))))
    End Function

    Private Function Impuestos(lineas As List(Of Linea)) As XElement
        Dim t = G("TaxTotal", B("TaxAmount", M(lineas.Sum(Function(l) l.Iva)), New XAttribute("currencyID", "COP")))
        For Each grupo In lineas.GroupBy(Function(l) l.PorcIva)
            t.Add(G("TaxSubtotal", B("TaxableAmount", M(grupo.Sum(Function(l) l.Base)), New XAttribute("currencyID", "COP")),
                    B("TaxAmount", M(grupo.Sum(Function(l) l.Iva)), New XAttribute("currencyID", "COP")),
                    G("TaxCategory", B("Percent", M(grupo.Key)), G("TaxScheme", B("ID", "01"), B("Name", "IVA")))))
        Next
        Return t
    End Function

    Private Function Totales(nombre As String, lineas As List(Of Linea)) As XElement
        Dim sb = lineas.Sum(Function(l) l.Base), iva = lineas.Sum(Function(l) l.Iva)
        Dim cop = New XAttribute("currencyID", "COP")
        Return G(nombre, B("LineExtensionAmount", M(sb), cop), B("TaxExclusiveAmount", M(sb), cop), B("TaxInclusiveAmount", M(sb + iva), cop), B("PayableAmount", M(sb + iva), cop))
    End Function

    Private Function LineasUbl(nombre As String, cantidad As String, lineas As List(Of Linea)) As IEnumerable(Of XElement)
        Return lineas.Select(Function(l, i) G(nombre, B("ID", i + 1), B(cantidad, l.Cantidad.ToString(CultureInfo.InvariantCulture), New XAttribute("unitCode", "94")),
            B("LineExtensionAmount", M(l.Base), New XAttribute("currencyID", "COP")),
            G("TaxTotal", B("TaxAmount", M(l.Iva), New XAttribute("currencyID", "COP")), G("TaxSubtotal", B("TaxableAmount", M(l.Base), New XAttribute("currencyID", "COP")),
              B("TaxAmount", M(l.Iva), New XAttribute("currencyID", "COP")), G("TaxCategory", B("Percent", M(l.PorcIva)), G("TaxScheme", B("ID", "01"), B("Name", "IVA"))))),
            G("Item", B("Description", l.Descripcion), G("StandardItemIdentification", B("ID", l.Codigo))),
            G("Price", B("PriceAmount", M(If(l.Cantidad = 0, 0, l.Base / l.Cantidad)), New XAttribute("currencyID", "COP")), B("BaseQuantity", "1"))))
    End Function

    Private Function TextoQr(etiqueta As String, id As String, f As Date, emisor As Parte, adq As Parte, lineas As List(Of Linea), cufe As String, ambiente As String) As String
        Dim sb = lineas.Sum(Function(l) l.Base), iva = lineas.Sum(Function(l) l.Iva)
        Return String.Join(vbLf, {etiqueta & ": " & id, "FecFac: " & Dia(f), "HorFac: " & Hora(f), "NitFac: " & emisor.Nit, "DocAdq: " & adq.Nit,
            "ValFac: " & M(sb), "ValIva: " & M(iva), "ValOtroIm: 0.00", "ValTolFac: " & M(sb + iva), "CUFE: " & cufe,
            "https://catalogo-vpfe" & If(ambiente = "2", "-hab", "") & ".dian.gov.co/document/searchqr?documentkey=" & cufe})
    End Function

    Private Function Nuevo(raiz As XElement, archivo As String, cufe As String) As Documento
        raiz.Add(New XAttribute(XNamespace.Xmlns + "cac", cac), New XAttribute(XNamespace.Xmlns + "cbc", cbc),
                 New XAttribute(XNamespace.Xmlns + "ext", ext), New XAttribute(XNamespace.Xmlns + "sts", sts))
        Return New Documento With {.Xml = New XDocument(New XDeclaration("1.0", "UTF-8", "no"), raiz), .Archivo = archivo, .Cufe = cufe}
    End Function

    ''' <summary>Sales invoice (cr_table7 and its lines), CUFE with the technical key.</summary>
    Private Function Factura(cn As SqlConnection, empresa As String, prefijo As String, numero As String, clave As String) As Documento
        Dim f = Primera(cn, "SELECT DOCUMENT, [NOW] AS FECHA, CLIENTE, FORMA_PAGO, FECHA_FRA, DCTO, OBSERV FROM cr_table7 WHERE COMPANY = @e AND TIP_CONS = @p AND DOC_COMP = @n AND ISNULL(ANNUL, '') <> 'S'",
                      "@e", empresa, "@p", prefijo, "@n", numero)
        If f Is Nothing Then Return Nothing
        Dim lineas = Consulta(cn, "SELECT D.PTO, P.DESCR, D.VALOR1, D.VALOR7, D.IVA_PTO, P.IVA FROM cr_table7det D LEFT JOIN cr_table5 P ON P.DOCUMENT = D.PTO WHERE D.DOCUMENT = @d AND D.COMPANY = @e ORDER BY D.ORDENPTOS",
                           "@d", f("DOCUMENT"), "@e", empresa).Select(Function(l) NuevaLinea(cn, empresa, l, Num(l, "VALOR7"), Num(l, "VALOR1"), l("IVA_PTO"), Num(f, "DCTO"))).ToList()
        Dim emisor = ParteEmpresa(cn, empresa), adq = ParteCliente(cn, empresa, Cad(f, "CLIENTE")), s = Serie(cn, empresa, prefijo)
        Dim id = prefijo & numero, fecha = Fec(f, "FECHA"), amb = Ambiente(s)
        Dim sb = lineas.Sum(Function(l) l.Base), iva = lineas.Sum(Function(l) l.Iva)
        Dim cufe = Resumen(id, Dia(fecha), Hora(fecha), M(sb), "01", M(iva), "04", "0.00", "03", "0.00", M(sb + iva), emisor.Nit, adq.Nit, Cad(s, "RESOLUCION"), amb)
        Dim contado = Num(f, "FORMA_PAGO") = 0
        Dim raiz As New XElement(XNamespace.Get("urn:oasis:names:specification:ubl:schema:xsd:Invoice-2") + "Invoice",
            Extensiones(id, clave, Control(s, prefijo), TextoQr("NumFac", id, fecha, emisor, adq, lineas, cufe, amb)),
            B("UBLVersionID", "UBL 2.1"), B("CustomizationID", "10"), B("ProfileID", "DIAN 2.1: Factura Electrónica de Venta"), B("ProfileExecutionID", amb),
            B("ID", id), B("UUID", cufe, New XAttribute("schemeID", amb), New XAttribute("schemeName", "CUFE-SHA384")),
            B("IssueDate", Dia(fecha)), B("IssueTime", Hora(fecha)), B("InvoiceTypeCode", "01"), B("Note", Cad(f, "OBSERV")),
            B("DocumentCurrencyCode", "COP"), B("LineCountNumeric", lineas.Count),
            ParteUbl("AccountingSupplierParty", emisor), ParteUbl("AccountingCustomerParty", adq),
            G("PaymentMeans", B("ID", If(contado, "1", "2")), B("PaymentMeansCode", "10"), B("PaymentDueDate", Dia(If(contado, fecha, Fec(f, "FECHA_FRA"))))),
            Impuestos(lineas), Totales("LegalMonetaryTotal", lineas), LineasUbl("InvoiceLine", "InvoicedQuantity", lineas))
        Return Nuevo(raiz, "face_f" & emisor.Nit.PadLeft(10, "0"c) & id & ".xml", cufe)
    End Function

    ''' <summary>Credit note (cr_table9) or debit note (cr_table34) on the invoices of its lines, CUDE with the software PIN.</summary>
    Private Function Nota(cn As SqlConnection, clase As String, empresa As String, prefijo As String, numero As String, clave As String) As Documento
        Dim credito = clase = "NC"
        Dim tabla = If(credito, "cr_table9", "cr_table34")
        Dim n = Primera(cn, "SELECT DOCUMENT, [NOW] AS FECHA, CLIENTE, RESPONSECODE, OBSERV, IVA FROM " & tabla & " WHERE COMPANY = @e AND DOC_COMP = @n AND ISNULL(ANNUL, '') <> 'S'", "@e", empresa, "@n", numero)
        If n Is Nothing Then Return Nothing
        Dim fs = Consulta(cn, "SELECT D.FACTURA, D.TIP_CONS, D.PTO, D.VR_1, D.VR_5, " & If(credito, "D.IVA_PTO", "NULL AS IVA_PTO") & ", P.DESCR, ISNULL(P.IVA, @iva) AS IVA FROM " & tabla & "det D LEFT JOIN cr_table5 P ON P.DOCUMENT = D.PTO WHERE D.DOCUMENT = @d AND D.COMPANY = @e",
                          "@d", n("DOCUMENT"), "@e", empresa, "@iva", Num(n, "IVA"))
        Dim lineas = fs.Select(Function(l) NuevaLinea(cn, empresa, l, Num(l, "VR_5"), Num(l, "VR_1"), l("IVA_PTO"), 0)).ToList()
        Dim ref = fs.FirstOrDefault()
        Dim fra = If(ref Is Nothing, Nothing, Primera(cn, "SELECT DOC_COMP, TIP_CONS, [NOW] AS FECHA, CUFE FROM cr_table7 WHERE COMPANY = @e AND TIP_CONS = @p AND DOC_COMP = @n",
                                                       "@e", empresa, "@p", If(Cad(ref, "TIP_CONS") = "", prefijo, Cad(ref, "TIP_CONS")), "@n", Cad(ref, "FACTURA")))
        Dim emisor = ParteEmpresa(cn, empresa), adq = ParteCliente(cn, empresa, Cad(n, "CLIENTE")), s = Serie(cn, empresa, prefijo)
        Dim id = clase & numero, fecha = Fec(n, "FECHA"), amb = Ambiente(s)
        Dim sb = lineas.Sum(Function(l) l.Base), iva = lineas.Sum(Function(l) l.Iva)
        Dim cude = Resumen(id, Dia(fecha), Hora(fecha), M(sb), "01", M(iva), "04", "0.00", "03", "0.00", M(sb + iva), emisor.Nit, adq.Nit, clave, amb)
        Dim raiz As New XElement(XNamespace.Get("urn:oasis:names:specification:ubl:schema:xsd:" & If(credito, "CreditNote-2", "DebitNote-2")) + If(credito, "CreditNote", "DebitNote"),
            Extensiones(id, clave, Nothing, TextoQr(If(credito, "NumNC", "NumND"), id, fecha, emisor, adq, lineas, cude, amb)),
            B("UBLVersionID", "UBL 2.1"), B("CustomizationID", "20"), B("ProfileID", "DIAN 2.1: " & If(credito, "Nota Crédito", "Nota Débito") & " de Factura Electrónica de Venta"),
            B("ProfileExecutionID", amb), B("ID", id), B("UUID", cude, New XAttribute("schemeID", amb), New XAttribute("schemeName", "CUDE-SHA384")),
            B("IssueDate", Dia(fecha)), B("IssueTime", Hora(fecha)), If(credito, B("CreditNoteTypeCode", "91"), Nothing), B("Note", Cad(n, "OBSERV")),
            B("DocumentCurrencyCode", "COP"), B("LineCountNumeric", lineas.Count),
            If(Cad(n, "RESPONSECODE") = "", Nothing, G("DiscrepancyResponse", B("ReferenceID", Cad(fra, "TIP_CONS") & Cad(fra, "DOC_COMP")), B("ResponseCode", Cad(n, "RESPONSECODE")))),
            If(fra Is Nothing, Nothing, G("BillingReference", G("InvoiceDocumentReference", B("ID", Cad(fra, "TIP_CONS") & Cad(fra, "DOC_COMP")),
                B("UUID", Cad(fra, "CUFE"), New XAttribute("schemeName", "CUFE-SHA384")), B("IssueDate", Dia(Fec(fra, "FECHA")))))),
            ParteUbl("AccountingSupplierParty", emisor), ParteUbl("AccountingCustomerParty", adq),
            Impuestos(lineas), Totales(If(credito, "LegalMonetaryTotal", "RequestedMonetaryTotal"), lineas),
            LineasUbl(If(credito, "CreditNoteLine", "DebitNoteLine"), If(credito, "CreditedQuantity", "DebitedQuantity"), lineas))
        Return Nuevo(raiz, If(credito, "nc", "nd") & emisor.Nit.PadLeft(10, "0"c) & id & ".xml", cude)
    End Function

    ''' <summary>Support document of a purchase from someone not obliged to invoice (cr_table16), CUDS with the software PIN.</summary>
    Private Function Soporte(cn As SqlConnection, empresa As String, prefijo As String, numero As String, clave As String) As Documento
        Dim d = Primera(cn, "SELECT DOCUMENT, [NOW] AS FECHA, PROVEEDOR, VAL_1, OBSERV FROM cr_table16 WHERE COMPANY = @e AND TIP_CONS = @p AND DOC_COMP = @n AND ISNULL(ANNUL, '') <> 'S'",
                      "@e", empresa, "@p", prefijo, "@n", numero)
        If d Is Nothing Then Return Nothing
        Dim lineas = Consulta(cn, "SELECT D.CUENTA AS PTO, ISNULL(D.OBSERV, C.DESCR) AS DESCR, D.CANTIDAD, D.VR_UND, D.VR_1 FROM cr_table16det3 D LEFT JOIN cr_table11 C ON C.DOCUMENT = D.CUENTA WHERE D.DOCUMENT = @d AND D.COMPANY = @e",
                           "@d", d("DOCUMENT"), "@e", empresa).Select(Function(l) New Linea With {.Codigo = Cad(l, "PTO"), .Descripcion = Cad(l, "DESCR"),
                               .Cantidad = If(Num(l, "CANTIDAD") = 0, 1, Num(l, "CANTIDAD")), .Base = Num(l, "VR_1"), .PorcIva = Num(d, "VAL_1")}).ToList()
        Dim emisor = ParteEmpresa(cn, empresa), proveedor = Tercero(cn, empresa, Cad(d, "PROVEEDOR")), s = Serie(cn, empresa, prefijo)
        Dim id = prefijo & numero, fecha = Fec(d, "FECHA"), amb = Ambiente(s)
        Dim sb = lineas.Sum(Function(l) l.Base), iva = lineas.Sum(Function(l) l.Iva)
        Dim cuds = Resumen(id, Dia(fecha), Hora(fecha), M(sb), "01", M(iva), M(sb + iva), proveedor.Nit, emisor.Nit, clave, amb)
        Dim raiz As New XElement(XNamespace.Get("urn:oasis:names:specification:ubl:schema:xsd:Invoice-2") + "Invoice",
            Extensiones(id, clave, Control(s, prefijo), TextoQr("NumDS", id, fecha, proveedor, emisor, lineas, cuds, amb)),
            B("UBLVersionID", "UBL 2.1"), B("CustomizationID", "10"), B("ProfileID", "DIAN 2.1: documento soporte en adquisiciones efectuadas a no obligados a facturar."),
            B("ProfileExecutionID", amb), B("ID", id), B("UUID", cuds, New XAttribute("schemeID", amb), New XAttribute("schemeName", "CUDS-SHA384")),
            B("IssueDate", Dia(fecha)), B("IssueTime", Hora(fecha)), B("InvoiceTypeCode", "05"), B("Note", Cad(d, "OBSERV")),
            B("DocumentCurrencyCode", "COP"), B("LineCountNumeric", lineas.Count),
            ParteUbl("AccountingSupplierParty", proveedor), ParteUbl("AccountingCustomerParty", emisor),
            G("PaymentMeans", B("ID", "1"), B("PaymentMeansCode", "10")),
            Impuestos(lineas), Totales("LegalMonetaryTotal", lineas), LineasUbl("InvoiceLine", "InvoicedQuantity", lineas))
        Return Nuevo(raiz, "ds" & emisor.Nit.PadLeft(10, "0"c) & id & ".xml", cuds)
    End Function

    ''' <summary>
    ''' Payroll of one employee (cr_table16 and its concept lines) or its adjustment (cr_table17,
    ''' replacing the payroll in GASTO), CUNE with the software PIN. A line's concept is the
    ''' CODIGO_NE of its account; the DIAN deduction names are deductions, the rest earnings.
    ''' </summary>
    Private Function Nomina(cn As SqlConnection, clase As String, empresa As String, prefijo As String, numero As String, clave As String) As Documento
        Dim ajuste = clase = "NA"
        Dim tabla = If(ajuste, "cr_table17", "cr_table16")
        Dim d = Primera(cn, "SELECT DOCUMENT, [NOW] AS FECHA, PROVEEDOR" & If(ajuste, ", GASTO", "") & " FROM " & tabla & " WHERE COMPANY = @e AND TIP_CONS = @p AND DOC_COMP = @n AND ISNULL(ANNUL, '') <> 'S'",
                      "@e", empresa, "@p", prefijo, "@n", numero)
        If d Is Nothing Then Return Nothing
        Dim fs = Consulta(cn, "SELECT D.VR_1, D.CANTIDAD, D.PORCENT, D.FECHA_HORA_INI, D.FECHA_HORA_FIN, C.CODIGO_NE, C.DESCR FROM " & tabla & "det3 D LEFT JOIN cr_table11 C ON C.DOCUMENT = D.CUENTA WHERE D.DOCUMENT = @d AND D.COMPANY = @e",
                          "@d", d("DOCUMENT"), "@e", empresa)
        Dim emisor = ParteEmpresa(cn, empresa), empleado = Tercero(cn, empresa, Cad(d, "PROVEEDOR")), s = Serie(cn, empresa, prefijo)
        Dim fecha = Fec(d, "FECHA"), amb = Ambiente(s)
        Dim ns As XNamespace = "dian:gov:co:facturaelectronica:" & If(ajuste, "NominaIndividualDeAjuste", "NominaIndividual")
        Dim devengados As New XElement(ns + "Devengados"), deduc As New XElement(ns + "Deducciones")
        Dim dev = 0.0, ded = 0.0
        For Each l In fs
            Dim concepto = If(Cad(l, "CODIGO_NE") = "", "OtrosConceptos", Cad(l, "CODIGO_NE"))
            Dim valor = Num(l, "VR_1")
            If Deducciones.Contains(concepto) Then
                deduc.Add(New XElement(ns + concepto, New XAttribute("Porcentaje", M(Num(l, "PORCENT"))), New XAttribute("Deduccion", M(valor))))
                ded += valor
            Else
                devengados.Add(New XElement(ns + concepto, New XAttribute("Descripcion", Cad(l, "DESCR")), New XAttribute("Cantidad", Num(l, "CANTIDAD").ToString(CultureInfo.InvariantCulture)),
                                            New XAttribute("FechaInicio", Dia(Fec(l, "FECHA_HORA_INI"))), New XAttribute("FechaFin", Dia(Fec(l, "FECHA_HORA_FIN"))), New XAttribute("Pago", M(valor))))
                dev += valor
            End If
        Next
        Dim id = prefijo & numero, tipoXml = If(ajuste, "103", "102")
        Dim cune = Resumen(id, Dia(fecha), Hora(fecha), M(dev), M(ded), M(dev - ded), emisor.Nit, empleado.Nit, tipoXml, clave, amb)
        Dim contenido As New List(Of XElement)
        If ajuste Then
            Dim previa = Primera(cn, "SELECT TIP_CONS, DOC_COMP, [NOW] AS FECHA, CUFE FROM cr_table16 WHERE COMPANY = @e AND DOC_COMP = @n AND TIPO = 'E'", "@e", empresa, "@n", Cad(d, "GASTO"))
            contenido.Add(New XElement(ns + "ReemplazandoPredecesor", New XAttribute("NumeroPred", Cad(previa, "TIP_CONS") & Cad(previa, "DOC_COMP")),
                                       New XAttribute("CUNEPred", Cad(previa, "CUFE")), New XAttribute("FechaGenPred", If(previa Is Nothing, "", Dia(Fec(previa, "FECHA"))))))
        End If
        contenido.AddRange({
            New XElement(ns + "Periodo", New XAttribute("FechaGen", Dia(fecha))),
            New XElement(ns + "NumeroSecuenciaXML", New XAttribute("Prefijo", prefijo), New XAttribute("Consecutivo", numero), New XAttribute("Numero", id)),
            New XElement(ns + "LugarGeneracionXML", New XAttribute("Pais", "CO")),
            New XElement(ns + "ProveedorXML", New XAttribute("NIT", emisor.Nit), New XAttribute("SoftwareID", "CalvaTo"), New XAttribute("SoftwareSC", Resumen("CalvaTo", clave, id))),
            New XElement(ns + "CodigoQR", "https://catalogo-vpfe" & If(amb = "2", "-hab", "") & ".dian.gov.co/document/searchqr?documentkey=" & cune),
            New XElement(ns + "InformacionGeneral", New XAttribute("Version", "V1.0: " & If(ajuste, "Nota de Ajuste de Documento Soporte de Pago de Nómina Electrónica", "Documento Soporte de Pago de Nómina Electrónica")),
                New XAttribute("Ambiente", amb), New XAttribute("TipoXML", tipoXml), New XAttribute("CUNE", cune), New XAttribute("EncripCUNE", "CUNE-SHA384"),
                New XAttribute("FechaGen", Dia(fecha)), New XAttribute("HoraGen", Hora(fecha)), New XAttribute("TipoMoneda", "COP")),
            New XElement(ns + "Empleador", New XAttribute("RazonSocial", emisor.Nombre), New XAttribute("NIT", emisor.Nit), New XAttribute("Pais", "CO")),
            New XElement(ns + "Trabajador", New XAttribute("NumeroDocumento", empleado.Nit), New XAttribute("PrimerApellido", empleado.Nombre), New XAttribute("LugarTrabajoDireccion", empleado.Direccion)),
            New XElement(ns + "Pago", New XAttribute("Forma", "1"), New XAttribute("Metodo", "10")),
            New XElement(ns + "FechasPagos", New XElement(ns + "FechaPago", Dia(fecha))),
            devengados, deduc,
            New XElement(ns + "DevengadosTotal", M(dev)), New XElement(ns + "DeduccionesTotal", M(ded)), New XElement(ns + "ComprobanteTotal", M(dev - ded))})
        Dim raiz As New XElement(ns + If(ajuste, "NominaIndividualDeAjuste", "NominaIndividual"))
        If ajuste Then
            raiz.Add(New XElement(ns + "TipoNota", "1"), New XElement(ns + "Reemplazar", contenido))
        Else
            raiz.Add(contenido)
        End If
        Return New Documento With {.Xml = New XDocument(New XDeclaration("1.0", "UTF-8", "no"), raiz), .Archivo = If(ajuste, "nia", "nie") & emisor.Nit.PadLeft(10, "0"c) & id & ".xml", .Cufe = cune}
    End Function

    ''' <summary>RADIAN event (ApplicationResponse) on a received supplier invoice, CUDE with the software PIN.</summary>
    Private Function Evento(cn As SqlConnection, empresa As String, prefijo As String, numero As String, clave As String) As Documento
        Dim e = Primera(cn, "SELECT E.EVENTO, E.DESCRIPCION, E.[NOW] AS FECHA, F.NIT_PROVEEDOR, F.PROVEEDOR, F.PREFIJO, F.NUMERO, F.CUFE FROM cr_radian_evento E, cr_radian_fact F " &
                         "WHERE E.COMPANY = @e AND E.PREFIJO = @p AND E.CONSEC = @n AND F.DOCUMENT = E.FACTURA AND F.COMPANY = E.COMPANY", "@e", empresa, "@p", prefijo, "@n", numero)
        If e Is Nothing Then Return Nothing
        Dim emisor = ParteEmpresa(cn, empresa), proveedor As New Parte With {.Nit = Cad(e, "NIT_PROVEEDOR"), .Nombre = Cad(e, "PROVEEDOR")}
        Dim id = prefijo & numero, fecha = Fec(e, "FECHA"), ref = Cad(e, "PREFIJO") & Cad(e, "NUMERO")
        Dim cude = Resumen(id, Dia(fecha), Hora(fecha), emisor.Nit, proveedor.Nit, Cad(e, "EVENTO"), ref, "01", clave)
        Dim raiz As New XElement(XNamespace.Get("urn:oasis:names:specification:ubl:schema:xsd:ApplicationResponse-2") + "ApplicationResponse",
            Extensiones(id, clave), B("UBLVersionID", "UBL 2.1"), B("CustomizationID", "1"), B("ProfileID", "DIAN 2.1: ApplicationResponse de la Factura Electrónica de Venta"),
            B("ProfileExecutionID", "1"), B("ID", id), B("UUID", cude, New XAttribute("schemeName", "CUDE-SHA384")), B("IssueDate", Dia(fecha)), B("IssueTime", Hora(fecha)),
            G("SenderParty", G("PartyTaxScheme", B("RegistrationName", emisor.Nombre), B("CompanyID", emisor.Nit, New XAttribute("schemeName", "31")), G("TaxScheme", B("ID", "01"), B("Name", "IVA")))),
            G("ReceiverParty", G("PartyTaxScheme", B("RegistrationName", proveedor.Nombre), B("CompanyID", proveedor.Nit, New XAttribute("schemeName", "31")), G("TaxScheme", B("ID", "01"), B("Name", "IVA")))),
            G("DocumentResponse", G("Response", B("ResponseCode", Cad(e, "EVENTO")), B("Description", Cad(e, "DESCRIPCION"))),
              G("DocumentReference", B("ID", ref), B("UUID", Cad(e, "CUFE"), New XAttribute("schemeName", "CUFE-SHA384")), B("DocumentTypeCode", "01"))))
        Return Nuevo(raiz, "ar" & emisor.Nit.PadLeft(10, "0"c) & id & ".xml", cude)
    End Function

    ''' <summary>After a RADIAN event is sent: its CUDE, the reply, and state 4 when accepted.</summary>
    Friend Sub GuardarEvento(empresa As String, prefijo As String, numero As String, cude As String, respuesta As String)
        Using cn = Conexion()
            Ejecutar(cn, "UPDATE cr_radian_evento SET CUDE = @c, ESTADO = @s, RESPUESTA = @r WHERE COMPANY = @e AND PREFIJO = @p AND CONSEC = @n",
                     "@c", cude, "@s", If(respuesta.StartsWith("00"), "4", "1"), "@r", respuesta, "@e", empresa, "@p", prefijo, "@n", numero)
        End Using
    End Sub

    ''' <summary>
    ''' Keeps a supplier's invoice from its AttachedDocument (the invoice travels inside it as text)
    ''' among the company's received invoices, unless it was issued to another customer, is
    ''' already kept, or was sold for cash (RADIAN events are for credit sales only).
    ''' </summary>
    Friend Function CargarRecibida(empresa As String, xml As String, usuario As String, version As String) As facturaDIAN.CamposRespuesta
        Dim adjunto = XDocument.Parse(xml).Root
        Dim descripcion = adjunto.Descendants(cac + "ExternalReference").Elements(cbc + "Description").FirstOrDefault()
        If descripcion Is Nothing Then Return New facturaDIAN.CamposRespuesta("", "", "", "El archivo no trae la factura electrónica del proveedor")
        Dim fra = XDocument.Parse(descripcion.Value.Trim()).Root
        Dim proveedor = fra.Element(cac + "AccountingSupplierParty").Descendants(cac + "PartyTaxScheme").First()
        Dim nit = proveedor.Element(cbc + "CompanyID").Value.Trim()
        Dim nombre = proveedor.Element(cbc + "RegistrationName").Value.Trim()
        Dim comprador = fra.Element(cac + "AccountingCustomerParty").Descendants(cbc + "CompanyID").First().Value.Trim()
        Dim id = fra.Element(cbc + "ID").Value.Trim()
        Dim cufe = fra.Element(cbc + "UUID").Value.Trim()
        Dim fecha = fra.Element(cbc + "IssueDate").Value.Trim()
        Dim forma = fra.Descendants(cac + "PaymentMeans").Elements(cbc + "ID").Select(Function(x) x.Value.Trim()).FirstOrDefault()
        Dim valor = Double.Parse(fra.Descendants(cac + "LegalMonetaryTotal").Elements(cbc + "PayableAmount").First().Value, CultureInfo.InvariantCulture)
        Using cn = Conexion()
            If comprador <> ParteEmpresa(cn, empresa).Nit Then Return New facturaDIAN.CamposRespuesta(nombre, id, fecha, "Esta factura esta realizada a otro cliente")
            If Primera(cn, "SELECT DOCUMENT FROM cr_radian_fact WHERE COMPANY = @e AND NIT_PROVEEDOR = @n AND CUFE = @c", "@e", empresa, "@n", nit, "@c", cufe) IsNot Nothing Then
                Return New facturaDIAN.CamposRespuesta(nombre, id, fecha, "Esta factura de este proveedor ya fue cargada")
            End If
            If forma = "1" Then Return New facturaDIAN.CamposRespuesta("esta factura es de contado, no necesita radian", id, fecha, "")
            Dim prefijo = New String(id.TakeWhile(Function(c) Not Char.IsDigit(c)).ToArray())
            Ejecutar(cn, "INSERT INTO cr_radian_fact (COMPANY, NIT_PROVEEDOR, PROVEEDOR, PREFIJO, NUMERO, FECHA, VALOR, CUFE, FORMA_PAGO, USUARIO, PLATAFORMA_VERSION) " &
                         "VALUES (@e, @n, @p, @pr, @nu, @f, @v, @c, @fp, @u, @ver)",
                     "@e", empresa, "@n", nit, "@p", nombre, "@pr", prefijo, "@nu", id.Substring(prefijo.Length), "@f", Date.ParseExact(fecha, "yyyy-MM-dd", CultureInfo.InvariantCulture),
                     "@v", valor, "@c", cufe, "@fp", forma, "@u", usuario, "@ver", version)
        End Using
        Return New facturaDIAN.CamposRespuesta(nombre, id, fecha, "Factura cargada")
    End Function
End Module
