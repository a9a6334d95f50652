Imports System.Data.SqlClient
Imports System.Windows.Forms

' Buying and stock: PEDIDO in its purchase modes (SubMenu_3), CODIGOS and BARCODE.
Public Class ComprasTests
    Private Const Catalogo As String = "compras"

    Private Shared Function Valor(sql As String, ParamArray args() As Object) As Object
        Using cn As New SqlConnection("data source=" & Servidor & ";initial catalog=" & Catalogo & ";user id=sa;password=clave")
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                For i = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, args(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' PEDIDO in the mode of SubMenu_3's key (Alt+3 on the menu, then Alt+key).
    Private Shared Function Abrir(atajo As Keys) As Form
        Tecla(Abierto("inicio"), Keys.D3 Or Keys.Alt)
        Tecla(Abierto("SubMenu_3"), atajo Or Keys.Alt)
        Return Abierto("PEDIDO")
    End Function

    ' Types a search in a field, presses Enter and takes the first row of the pop-up.
    Private Shared Sub Elegir(p As Form, caja As String, texto As String)
        Dim tb = Ctl(Of TextBox)(p, caja)
        tb.Text = texto
        Tecla(tb, Keys.Enter)
        Dim lista = Ctl(Of ListView)(p, "rrLbx_3")
        lista.Items(0).Selected = True
        Tecla(lista, Keys.Enter)
    End Sub

    Private Shared Sub Linea(p As Form, producto As String, ParamArray valores() As String)
        Elegir(p, "TB_16", producto)
        Dim cajas = If(valores.Length = 2, {"TB_8", "TB_9"}, {"TB_9"})
        For i = 0 To cajas.Length - 1
            Escribir(Ctl(Of TextBox)(p, cajas(i)), valores(i))
        Next
    End Sub

    <Fact>
    Public Sub APurchaseWithTwoLinesRaisesTheStock()
        EnPrograma(Sub()
                       Entrar(Catalogo)
                       Dim p = Abrir(Keys.D2)
                       Elegir(p, "TB_14", "PROVEEDOR")
                       Escribir(Ctl(Of TextBox)(p, "TB_1"), "501")
                       Ctl(Of ComboBox)(p, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(p, "CB_30").Text = "CAJA"
                       Linea(p, "GRAVADO", "2", "5000")
                       Linea(p, "EXCLUIDO", "3", "2000")
                       Responder("Yes", "No", "OK", "Yes")
                       Tecla(p, Keys.A Or Keys.Alt)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       Assert.Equal(16000.0, Valor("SELECT VALOR1 FROM cr_table16 WHERE COMPANY = 'CR001' AND DOC_COMP = 1 AND PROVEEDOR = '900555111'"))
                       Assert.Equal(2.0, Valor("SELECT SUM(CANT) FROM cr_view1 WHERE PTO = 'CR001101'"))
                       Assert.Equal(3.0, Valor("SELECT SUM(CANT) FROM cr_view1 WHERE PTO = 'CR001102'"))
                   End Sub)
    End Sub
End Class
