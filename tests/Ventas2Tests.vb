Imports System.Data.SqlClient
Imports System.Windows.Forms

' Selling, part 2: car park plates, the agenda, advances applied to invoices, invoice notes.
Public Class Ventas2Tests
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

    ' The printed PDF that holds the text (other runs may print to the same queue meanwhile).
    Private Shared Function Impreso(antes As String(), texto As String) As String
        Dim fin = DateTime.Now.AddSeconds(30)
        Do
            For Each archivo In Impresos().Except(antes)
                Dim t = TextoPdf(archivo)
                If t.Contains(texto) Then Return t
            Next
            Esperar(300)
        Loop While DateTime.Now < fin
        Throw New TimeoutException("nothing printed with " & texto)
    End Function

    Private Shared Sub SinErrores()
        Assert.DoesNotContain(Mensajes, Function(m) m.ToLower().Contains("error"))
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
                       Dim antes = Impresos()
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "ABC123")
                       Assert.Contains("ABC123", Impreso(antes, "TIQUETE DE INGRESO No. 1"))
                       Dim pedido = Filas("ventas2_placa", "select A.DOC_COMP, B.PTO, B.ENTREGADO from cr_table22 A, cr_table22det B where A.DOCUMENT = B.DOCUMENT and A.COMPANY = 'CR008' and A.O_COMPRA = 'ABC123'")
                       Assert.Single(pedido)
                       Assert.Equal("CR0080", pedido(0)(1))

                       antes = Impresos()
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "ABC123")
                       Dim ticket = Impreso(antes, "Hora Salida")
                       Assert.Contains("ABC123", ticket)
                       Assert.Contains("3,570.00", ticket)
                       Dim factura = Filas("ventas2_placa", "select A.DOC_COMP, A.TOTAL_FACT, B.VALOR1, B.VALOR5 from cr_table7 A, cr_table7det B where A.DOCUMENT = B.DOCUMENT and A.COMPANY = 'CR008' and B.DATO2 = 'ABC123'")
                       Assert.Single(factura)
                       Assert.Equal(3570.0, CDbl(factura(0)(1)))
                       Assert.Equal(3000.0, CDbl(factura(0)(2)))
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
                       Assert.Empty(Filas("ventas2_placa", "select DOCUMENT from cr_table22 where O_COMPRA = 'XYZ12A'"))
                       Responder("Yes")
                       Escribir(Ctl(Of TextBox)(placa, "TB_1"), "XYZ12A")
                       Assert.Equal("CR0081", Filas("ventas2_placa", "select B.PTO from cr_table22 A, cr_table22det B where A.DOCUMENT = B.DOCUMENT and A.O_COMPRA = 'XYZ12A'").Single()(0))
                       SinErrores()
                   End Sub)
    End Sub
End Class
