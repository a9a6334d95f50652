
' The start (AB), the main menu (inicio) and its sub-menus.
Public Class InicioTests
    <Fact>
    Public Sub LoginOpensTheMainMenuShowingTheUser()
        EnPrograma(Sub()
                       ' Entrar returns the login form AB, which must end up hidden once the main
                       ' menu opens.
                       Dim ab = Entrar("inicio_login")
                       Dim menu = Abierto("inicio")
                       Assert.NotNull(menu)
                       Assert.False(ab.Visible)
                       Dim titulo = Ctl(Of Label)(menu, "Label1").Text
                       Assert.Contains("CALVATO COMERCIO", titulo)
                       Assert.Contains("ADMINISTRADOR COMERCIO", titulo)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrAnUnknownUserIsRefused()
        EnPrograma(Sub()
                       Dim ab = Entrar("inicio_login", clave:="otra")
                       Assert.Null(Abierto("inicio"))
                       Assert.True(ab.Visible)
                       ' The wrong password gives exactly one message. The unknown user must add a
                       ' second, for a total of 2.
                       Assert.Single(Mensajes)
                       Ctl(Of TextBox)(ab, "TB_1").Text = "nadie@calvato.co"
                       Ctl(Of TextBox)(ab, "TB_2").Text = "Calvato2024"
                       Clic(Ctl(Of Button)(ab, "Button4"))
                       Esperar()
                       Assert.Null(Abierto("inicio"))
                       Assert.Equal(2, Mensajes.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ASubMenuButtonOpensItsFormInItsMode()
        EnPrograma(Sub()
                       Entrar("inicio_menu")
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf3"))
                       Dim ventas = Abierto("SubMenu_2")
                       Clic(Ctl(Of Button)(ventas, "CBTf4"))
                       Dim pedido = Abierto("PEDIDO")
                       Assert.NotNull(pedido)
                       ' CBTf4 of the sales sub-menu opens PEDIDO in "FACTURA" mode.
                       Assert.Equal("FACTURA", CType(pedido, CalvaTo.PEDIDO).nameform)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ASubMenuButtonIsRefusedWithoutItsPermission()
        EnPrograma(Sub()
                       ' The second argument logs in as a seller, who must be refused both by
                       ' clicking CBTf1 and by pressing Alt+1.
                       Entrar("inicio_menu", "vendedor@calvato.co")
                       Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
                       Dim maestros = Abierto("SubMenu_1")
                       Clic(Ctl(Of Button)(maestros, "CBTf1"))
                       Assert.Null(Abierto("CLIENTE"))
                       Tecla(maestros, Keys.D1 Or Keys.Alt)
                       Assert.Null(Abierto("CLIENTE"))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheMainMenuAsksAndEndsTheProgram()
        EnPrograma(Sub()
                       Dim ab = Entrar("inicio_cerrar")
                       ' Answering "No" to the close question keeps the menu open. "Yes" closes it
                       ' and must also dispose the login form.
                       Responder("No")
                       Abierto("inicio").Close()
                       Esperar()
                       Assert.NotNull(Abierto("inicio"))
                       Responder("Yes")
                       Abierto("inicio").Close()
                       Esperar()
                       Assert.Null(Abierto("inicio"))
                       Assert.True(ab.IsDisposed)
                   End Sub)
    End Sub

    <Fact>
    Public Sub F12RebuildsTheScreenLayoutCacheFromTheDatabase()
        EnPrograma(Sub()
                       Entrar("inicio_menu")
                       ' The cache file is deleted first, so its content proves that F12 rebuilt
                       ' it. The header comes first, then lines keyed by company, form and
                       ' control, such as CR001 FACTURA TB_14.
                       IO.File.Delete("C:\CalvaTo\ParametrosCR001.txt")
                       Tecla(Abierto("inicio"), Keys.F12)
                       Dim lineas = IO.File.ReadAllLines("C:\CalvaTo\ParametrosCR001.txt")
                       Assert.Equal("BeltaFen_Parametros", lineas(0))
                       Assert.Contains(lineas, Function(l) l.StartsWith("CR001FACTURATB_14,CR001,"))
                       Assert.Contains(CalvaTo.av_92, Mensajes)
                   End Sub)
    End Sub
End Class
