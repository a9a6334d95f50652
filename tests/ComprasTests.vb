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

    ' Runs the action answering the print dialog with OK and pressing the preview's print button
    ' (the first of its tool bar), then Close, as the user does; returns the text printed.
    Private Shared Function Imprimir(accion As Action, esperado As String) As String
        Dim antes = Impresos()
        Dim reloj As New Timer With {.Interval = 200}
        AddHandler reloj.Tick, Sub()
                                   For Each f In Application.OpenForms.OfType(Of Form)().ToList()
                                       If TypeOf f Is PrintPreviewDialog AndAlso f.Visible Then
                                           reloj.Stop()
                                           Dim barra = f.Controls.OfType(Of ToolBar)().First()
                                           barra.GetType().GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(barra, {New ToolBarButtonClickEventArgs(barra.Buttons(0))})
                                           f.Close()
                                       ElseIf f.GetType().Name = "DialogForm" AndAlso f.Text = "Print" Then
                                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        accion()
        reloj.Stop()
        ' Other programs may print to the same queue meanwhile: the PDF holding the text is ours.
        Dim texto As String
        Do
            texto = TextoImpreso(antes)
            antes = Impresos()
        Loop Until texto.Contains(esperado)
        Return texto
    End Function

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
                       Responder("Yes", "Yes", "OK", "Yes")
                       Dim impreso = Imprimir(Sub() Tecla(p, Keys.A Or Keys.Alt), "COMPRA A PROVEEDOR")
                       Console.WriteLine(impreso)
                       Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
                       Assert.Equal(16000.0, Valor("SELECT VALOR1 FROM cr_table16 WHERE COMPANY = 'CR001' AND DOC_COMP = 1 AND PROVEEDOR = '900555111'"))
                       Assert.Equal(2.0, Valor("SELECT SUM(CANT) FROM cr_view1 WHERE PTO = 'CR001101'"))
                       Assert.Equal(3.0, Valor("SELECT SUM(CANT) FROM cr_view1 WHERE PTO = 'CR001102'"))
                   End Sub)
    End Sub
End Class
