Imports System.Data.SqlClient
Imports System.Windows.Forms

' Cash, banks and payroll: PEDIDO in the modes of SubMenu_4.
Public Class CajaTests
    Private Const Catalogo As String = "caja"

    ''' <summary>Logs in and opens PEDIDO through SubMenu_4's button.</summary>
    Private Shared Function Abrir(boton As String) As Form
        If Abierto("inicio") Is Nothing Then Entrar(Catalogo)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf21"))
        Clic(Ctl(Of Button)(Abierto("SubMenu_4"), boton))
        Return Abierto("PEDIDO")
    End Function

    ''' <summary>Types a name into a search field, presses Enter and picks the first row found.</summary>
    Private Shared Sub Buscar(p As Form, campo As String, texto As String)
        Escribir(Ctl(Of TextBox)(p, campo), texto)
        Tecla(Ctl(Of TextBox)(p, campo), Keys.Enter)
        Dim lista = Ctl(Of ListView)(p, "rrLbx_3")
        lista.Items(0).Selected = True
        DobleClic(lista)
    End Sub

    Private Shared Sub Elegir(p As Form, combo As String, texto As String)
        Dim cb = Ctl(Of ComboBox)(p, combo)
        cb.SelectedIndex = cb.FindStringExact(texto)
    End Sub

    ''' <summary>Selects the first pending document of rLbx_1 and presses Enter on it.</summary>
    Private Shared Sub Pendiente(p As Form)
        Dim lista = Ctl(Of ListView)(p, "rLbx_1")
        lista.Items(0).Selected = True
        Tecla(lista, Keys.Enter)
    End Sub

    Private Shared Sub Campos(p As Form, ParamArray pares() As String)
        For i = 0 To pares.Length - 1 Step 2
            Escribir(Ctl(Of TextBox)(p, pares(i)), pares(i + 1))
        Next
    End Sub

    Private Shared Sub Grabar(p As Form, ParamArray respuestas() As String)
        Responder(respuestas)
        Tecla(p, Keys.Alt Or Keys.A)
        Esperar()
    End Sub

    Private Shared Sub SinError()
        Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error", StringComparison.OrdinalIgnoreCase))
    End Sub

    Private Shared Function Db(sql As String) As Object
        Using c As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & Catalogo & ";User ID=sa;Password=clave")
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A credit invoice of the test customer (APTO 2), as selling leaves it.</summary>
    Private Shared Sub Factura(numero As Integer, total As Double)
        Db("INSERT INTO cr_table7 (DOC_COMP, COMPANY, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, TOTAL_FACT, DCTO, VALT1, VALT2) VALUES (" & numero & ", 'CR001', 'POS', '2', '1', GETDATE(), '30', " & total & ", 0, 0, 0) " &
           "INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR7) SELECT MAX(DOCUMENT), 'CR001', '2', 'CR001101', " & total & ", 1 FROM cr_table7")
    End Sub

    <Fact>
    Public Sub AReceiptPaysAnInvoice()
        EnPrograma(Sub()
                       Factura(1, 100000)
                       Dim p = Abrir("CBTf6")
                       Buscar(p, "TB_14", "CLIENTE")
                       Pendiente(p)
                       Assert.Equal("100,000.00", Ctl(Of TextBox)(p, "TB_5").Text)
                       Campos(p, "TB_5", "100000", "TB_6", "0", "TB_7", "0", "TB_8", "0", "TB_9", "0", "TB_22", "0")
                       Elegir(p, "CB_30", "CAJA")
                       Grabar(p, "Yes", "No")
                       Assert.Equal(100000.0, Db("SELECT B.VR_1 FROM cr_table8 A, cr_table8det B WHERE A.DOCUMENT = B.DOCUMENT AND A.NIT_CLIENT = '2' AND B.FACTURA = 1 AND B.TIP_CONS = 'POS' AND A.BANK = 'CR001CAJA'"))
                       Buscar(p, "TB_14", "CLIENTE")
                       Assert.Empty(Ctl(Of ListView)(p, "rLbx_1").Items)
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ARequiredFieldLeftEmptyIsRefusedAndNothingIsSaved()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf14")
                       Campos(p, "TB_5", "-40000", "TB_10", "SIN CAJA")
                       Grabar(p, "Yes")
                       Assert.Contains("El campo Caja o banco es obligatorio.", Mensajes)
                       Assert.Equal(0, Db("SELECT COUNT(*) FROM cr_table14 WHERE OBSERV = 'SIN CAJA'"))
                       SinError()
                   End Sub)
    End Sub

    <Fact>
    Public Sub ACashMovementIsSavedLoadedAndVoided()
        EnPrograma(Sub()
                       Dim p = Abrir("CBTf14")
                       Elegir(p, "CB_30", "CAJA")
                       Campos(p, "TB_5", "-25000", "TB_10", "PAPELERIA")
                       Grabar(p, "Yes")
                       Dim numero = Db("SELECT DOC_COMP FROM cr_table14 WHERE OBSERV = 'PAPELERIA' AND BANK = 'CR001CAJA' AND VALOR = -25000")
                       Dim caja = Ctl(Of TextBox)(p, "TextBox52")
                       caja.Text = numero.ToString()
                       Tecla(caja, Keys.Enter)
                       Assert.Equal("-25,000.00", Ctl(Of TextBox)(p, "TB_5").Text)
                       Responder("Yes", "ERROR DE DIGITACION")
                       Tecla(p, Keys.Alt Or Keys.X)
                       Assert.Equal("S", Db("SELECT ANNUL FROM cr_table14 WHERE DOC_COMP = " & numero))
                       SinError()
                   End Sub)
    End Sub
End Class
