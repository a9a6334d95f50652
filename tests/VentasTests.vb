Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

' Selling: invoices, orders, credit notes, change and prices (issue 8, part 1), through PEDIDO as
' SubMenu_2 opens it.
Public Class VentasTests
    Private Const Catalogo As String = "ventas"

    Private Shared Function Leer(sql As String, ParamArray valores() As Object) As DataTable
        Using cn As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Catalogo & ";User ID=sa;Password=clave")
            Dim cmd As New SqlCommand(sql, cn)
            For i = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Dim t As New DataTable()
            cn.Open()
            t.Load(cmd.ExecuteReader())
            Return t
        End Using
    End Function

    ''' <summary>Logs in and opens PEDIDO from SubMenu_2's button.</summary>
    Private Shared Function Abrir(boton As String, Optional correo As String = "admin@calvato.co") As Form
        Entrar(Catalogo, correo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_2"), boton))
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>Types a search into a box, presses Enter and picks the first row of the pop-up.</summary>
    Private Shared Sub Buscar(f As Form, caja As String, texto As String)
        Dim tb = Ctl(Of TextBox)(f, caja)
        tb.Text = texto
        Tecla(tb, Keys.Enter)
        Dim lista = Ctl(Of ListView)(f, "rrLbx_3")
        If lista.Items.Count > 0 Then
            lista.Items(0).Selected = True
            Tecla(lista, Keys.Enter)
        End If
    End Sub

    ''' <summary>A product line: search, pick, quantity (and price where the price box is open).</summary>
    Private Shared Sub Linea(f As Form, producto As String, cantidad As String, Optional precio As String = Nothing)
        Buscar(f, "TB_16", producto)
        Escribir(Ctl(Of TextBox)(f, "TB_8"), cantidad)
        If precio IsNot Nothing Then Escribir(Ctl(Of TextBox)(f, "TB_9"), precio)
    End Sub

    Private Shared Function SinErrores() As Boolean
        Return Not Mensajes.Any(Function(m) m.StartsWith("error", StringComparison.OrdinalIgnoreCase))
    End Function

    <Fact>
    Public Sub AnInvoiceWithTwoLinesIsSavedWithItsTotalsAndPrinted()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf4")
                       Buscar(f, "TB_14", "PRUEBA")
                       Assert.Equal("2", Ctl(Of Label)(f, "Lb_12").Text)
                       Ctl(Of ComboBox)(f, "CB_31").Text = "0"
                       Ctl(Of ComboBox)(f, "CB_30").Text = "CAJA"
                       Linea(f, "GRAVADO", "2")
                       Linea(f, "EXCLUIDO", "1")
                       Assert.Equal(2, Ctl(Of ListView)(f, "rLbx_2").Items.Count)
                       Assert.Equal(FormatNumber(28800, 2), Ctl(Of Label)(f, "Lb_15").Text)
                       Dim antes = Impresos()
                       Responder("Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Dim impreso = TextoImpreso(antes)
                       Assert.True(SinErrores(), String.Join(" | ", Mensajes))
                       Dim cab = Leer("SELECT DOC_COMP, TIP_CONS, CLIENTE, TOTAL_FACT, VALT1 FROM cr_table7 WHERE COMPANY = 'CR001'")
                       Assert.Equal(1, cab.Rows.Count)
                       Assert.Equal(28800.0, CDbl(cab.Rows(0)("TOTAL_FACT")))
                       Dim det = Leer("SELECT PTO, VALOR1, VALOR7, IVA_PTO FROM cr_table7det ORDER BY ORDENPTOS")
                       Assert.Equal(2, det.Rows.Count)
                       Assert.Equal("CR001101", det.Rows(0)("PTO"))
                       Assert.Equal(2.0, CDbl(det.Rows(0)("VALOR7")))
                       Assert.Contains("PRODUCTO GRAVADO", impreso)
                       Assert.True(impreso.Contains("28,800.00"), String.Join(" | ", Mensajes))
                   End Sub)
    End Sub
End Class
