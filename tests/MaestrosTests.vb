Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

' Master data: CLIENTE's modes (customers, products, suppliers, accounts, banks, numbering series,
' budgets), special prices, contacts and addresses, and SubMenu_5's CSV imports.
Public Class MaestrosTests
    Private Const Catalogo As String = "maestros"

    ''' <summary>Logs in and opens a master-data mode: its SubMenu_1 button, or inicio's for budgets.</summary>
    Private Shared Function Abrir(boton As String, Optional correo As String = "admin@calvato.co", Optional servidor As String = "001") As Form
        Entrar(Catalogo, correo, codigoServidor:=servidor)
        If boton = "CBTf16" Then
            Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf16"))
        Else
            Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
            Clic(Ctl(Of Button)(Abierto("SubMenu_1"), boton))
        End If
        Return Abierto("CLIENTE")
    End Function

    Friend Shared Function Leer(sql As String, Optional catalogo As String = Catalogo) As Object
        Using c As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & catalogo & ";User ID=sa;Password=clave")
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Sub SinErrores()
        Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
    End Sub

    ''' <summary>Types a text and presses Enter in a field (the search and load keys).</summary>
    Private Shared Sub Enter(ctl As Control, texto As String)
        ctl.Text = texto
        Tecla(ctl, Keys.Enter)
    End Sub

    ''' <summary>Picks a row of a search pop-up with Enter.</summary>
    Private Shared Sub Elegir(lista As ListView, texto As String)
        Dim fila = lista.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = texto)
        fila.Selected = True
        Tecla(lista, Keys.Enter)
    End Sub

    <Fact>
    Public Sub ACustomerIsCreatedChangedAndDeleted()
        EnPrograma(Sub()
                       Dim f = Abrir("CBTf1")
                       Escribir(Ctl(Of TextBox)(f, "TB_14"), "FERRETERIA EL TORNILLO")
                       Escribir(Ctl(Of TextBox)(f, "TB_2"), "800111222")
                       Ctl(Of ComboBox)(f, "CB_32").Text = "D"
                       Ctl(Of ComboBox)(f, "CB_42").SelectedIndex = 1
                       Ctl(Of ComboBox)(f, "CB_30").SelectedIndex = 5
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "tornillo@correo.co")
                       Escribir(Ctl(Of TextBox)(f, "TB_4"), "500000")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button4"))
                       Dim codigo = Leer("SELECT APTO FROM cr_table2 WHERE NAME = 'FERRETERIA EL TORNILLO'")
                       Assert.Equal("4", codigo)
                       Assert.Equal(500000.0, Leer("SELECT CUOTA FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"))
                       Assert.Equal("1", Leer("SELECT TIP_TRIB FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"))

                       Enter(Ctl(Of TextBox)(f, "TB_1"), "4")
                       Assert.Equal("800111222", Ctl(Of TextBox)(f, "TB_2").Text)
                       Escribir(Ctl(Of TextBox)(f, "TB_7"), "3105550000")
                       Responder("OK", "Yes")
                       Tecla(f, Keys.A Or Keys.Alt)
                       Assert.Equal("3105550000", Leer("SELECT PHONE1 FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"))

                       Enter(Ctl(Of TextBox)(f, "TB_1"), "4")
                       Responder("Yes")
                       Clic(Ctl(Of Button)(f, "Button3"))
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table2 WHERE DOCUMENT = 'CR001_4'"))
                       SinErrores()
                   End Sub)
    End Sub
End Class
