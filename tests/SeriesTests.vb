Imports System.Data.SqlClient
Imports System.IO

' Numbering-series settings: SINC in TIP_CONS mode from CLIENTE CONSECUTIVO's Button13 (logo,
' items per invoice, certificate, ACR prefix) and RESOL_FE.
Public Class SeriesTests
    ''' <summary>
    ''' Tests the numbering-series settings reached from a chosen series: the logo, items per
    ''' invoice, the certificate, the ACR prefix and the RESOL_FE resolution. Abrir logs in, reaches
    ''' CLIENTE through Abrir2, selects or types the series, presses Button13 and returns SINC. Each
    ''' test then presses one SINC button and checks the result in the database through Leer and in
    ''' Mensajes through SinErrores. The catalog named here is the default for Leer, so all checks
    ''' read the same database the program writes to unless another catalog is passed.
    ''' </summary>
    Private Const Catalogo As String = "series"

    ''' <summary>Logs in, opens CLIENTE CONSECUTIVO from SubMenu_1, picks the series in its list and presses Button13.</summary>
    Private Shared Function Abrir(serie As String, Optional servidor As String = "001") As Form
        Entrar(Catalogo, codigoServidor:=servidor)
        Clic(Ctl(Of Button)(Abierto("inicio"), "CBTf2"))
        ' Abrir2 is also called on its own once CLIENTE has been closed, to reopen it with the
        ' session still logged in.
        Dim f = Abrir2(serie)
        Clic(Ctl(Of Button)(f, "Button13"))
        Return Abierto("SINC")
    End Function

    Private Shared Function Abrir2(serie As String) As Form
        Clic(Ctl(Of Button)(Abierto("SubMenu_1"), "CBTf7"))
        Dim f = Abierto("CLIENTE")
        ' The series code is compared exactly with the text of column 1. If no row matches, the
        ' code is typed into TB_5 instead, so a series missing from the list can still be opened.
        Dim fila = Ctl(Of ListView)(f, "rLbx_2").Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.SubItems(1).Text = serie)
        If fila Is Nothing Then Escribir(Ctl(Of TextBox)(f, "TB_5"), serie) Else fila.Selected = True
        Esperar(20)
        Return f
    End Function

    ''' <summary>
    ''' ExecuteScalar gives the first column of the first row. For an INSERT it gives Nothing, which
    ''' callers ignore. The catalogo argument lets one check read a second database.
    ''' </summary>
    Private Shared Function Leer(sql As String, Optional catalogo As String = Catalogo) As Object
        Using c As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=" & catalogo & ";User ID=sa;Password=clave")
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Sub SinErrores()
        ' StartsWith is case-sensitive, so only messages beginning with lowercase "error" fail a
        ' test.
        Assert.DoesNotContain(Mensajes, Function(m) m.StartsWith("error"))
    End Sub

    <Fact>
    Public Sub TheLogoIsUploadedAndDownloadedAgain()
        Dim logo = "C:\CalvaTo\CR001\Logo.jpg"
        EnPrograma(Sub()
                       Try
                           Dim s = Abrir("FE")
                           Directory.CreateDirectory("C:\CalvaTo\CR001")
                           ' The bitmap is 3 by 2 with different colours in opposite corners, so
                           ' an image that comes back blank, cropped or flipped fails the pixel
                           ' checks. PNG is lossless, so the colours compare exactly.
                           Using b As New Bitmap(3, 2)
                               b.SetPixel(0, 0, Color.Red) : b.SetPixel(2, 1, Color.Blue)
                               b.Save(logo, Imaging.ImageFormat.Png)
                           End Using
                           Clic(Ctl(Of Button)(s, "CBTf1"))
                           ' With the local copy deleted, the file opened below can only be the
                           ' one that CBTf2 writes.
                           File.Delete(logo)
                           Clic(Ctl(Of Button)(s, "CBTf2"))
                           Using b As New Bitmap(logo)
                               Assert.Equal(Color.Red.ToArgb(), b.GetPixel(0, 0).ToArgb())
                               Assert.Equal(Color.Blue.ToArgb(), b.GetPixel(2, 1).ToArgb())
                           End Using
                           SinErrores()
                       Finally
                           ' This runs even when an assertion fails, so no logo is left behind for
                           ' later runs. File.Delete does nothing when the file is already gone.
                           File.Delete(logo)
                       End Try
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheItemsPerInvoiceAreSavedAndMirroredToServer001()
        EnPrograma(Sub()
                       ' Pointing the Servidor001 setting at the test server makes the mirrored
                       ' write land where Leer can read it.
                       CalvaTo.My.MySettings.Default("Servidor001") = Servidor
                       Dim s = Abrir("FE", "002")
                       ' The first answer is not a number, so the first press must be refused with
                       ' av_331. The second press gets 35.
                       Responder("muchos")
                       Clic(Ctl(Of Button)(s, "CBTf3"))
                       Assert.Contains(CalvaTo.Module1.av_331, Mensajes)
                       Responder("35")
                       Clic(Ctl(Of Button)(s, "CBTf3"))
                       ' The value must appear in COMENT for CR001 in both the series catalog and
                       ' the mirror catalog.
                       For Each c In {Catalogo, "12CON34RES2018"}
                           Assert.Equal("35", Leer("SELECT COMENT FROM cr_table1 WHERE COMPANY = 'CR001'", c))
                       Next
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheCertificateDataAreSaved()
        EnPrograma(Sub()
                       ' A series as CLIENTE saves it: no certificate data and no environment yet.
                       Leer("INSERT INTO cr_table30 (TIP_CONS, COMPANY, [DESDE#], [HASTA#], RESOLUCION, [#COPIAS], IVA, SEL, VIGENCIA, CONTABILIDAD) VALUES ('FX', 'CR001', 1, 10, '0', 1, 19, '0', '20301231', 'N')")
                       Dim s = Abrir("FX")
                       ' The four answers are used in this order: signing key, certificate file,
                       ' expiry date, and "1".
                       Responder("clave-firma", "certificado.p12", "2031-06-30", "1")
                       Clic(Ctl(Of Button)(s, "CBTf4"))
                       Assert.Equal("certificado.p12", Leer("SELECT STRING1 FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FX' AND CERTIFICADO_FIRMA = 'clave-firma'"))
                       Assert.Equal(New DateTime(2031, 6, 30), Leer("SELECT FECHA_CAD_CERTIFI FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'FX'"))
                       ' The company's other series keep their own certificate.
                       Assert.Equal(0, Leer("SELECT COUNT(*) FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS <> 'FX' AND CERTIFICADO_FIRMA = 'clave-firma'"))
                       Assert.Contains(CalvaTo.Module1.av_350, Mensajes)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheAcrPrefixIsMadeOnce()
        EnPrograma(Sub()
                       Dim s = Abrir("FE")
                       ' The first press must create the ACR row with T_AMB "2". The second press
                       ' must leave the count at 1 and report that the prefix exists.
                       Clic(Ctl(Of Button)(s, "CBTf5"))
                       Assert.Equal("2", Leer("SELECT T_AMB FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'ACR' AND NEIFRA = 'ACR'"))
                       Clic(Ctl(Of Button)(s, "CBTf5"))
                       Assert.Equal(1, Leer("SELECT COUNT(*) FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'ACR'"))
                       Assert.Contains("El prefijo ACR ya existe.", Mensajes)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub AResolutionIsSavedAndReadBackByTheSeries()
        EnPrograma(Sub()
                       Dim s = Abrir("DS")
                       Clic(Ctl(Of Button)(s, "CBTf8"))
                       Dim r = Abierto("RESOL_FE")
                       ' TB_7 is expected to be hidden for the DS series.
                       Assert.False(Ctl(Of TextBox)(r, "TB_7").Visible)
                       Escribir(Ctl(Of TextBox)(r, "TB_2"), "18764000009999")
                       Escribir(Ctl(Of TextBox)(r, "TB_3"), "2025-01-15")
                       Escribir(Ctl(Of TextBox)(r, "TB_4"), "2027-01-15")
                       Escribir(Ctl(Of TextBox)(r, "TB_5"), "5001")
                       ' A range from 5001 to 1000 runs backwards, so Button4 must reject it.
                       ' Changing the upper bound to 9000 makes it valid.
                       Escribir(Ctl(Of TextBox)(r, "TB_6"), "1000")
                       Clic(Ctl(Of Button)(r, "Button4"))
                       Assert.Contains("El rango de numeración no es válido.", Mensajes)
                       Escribir(Ctl(Of TextBox)(r, "TB_6"), "9000")
                       Responder("Yes")
                       ' Alt+A, with the confirmation answered Yes, saves the resolution.
                       ' FECHA_RES must then hold the typed start date.
                       Tecla(r, Keys.A Or Keys.Alt)
                       Assert.Equal(New DateTime(2025, 1, 15), Leer("SELECT FECHA_RES FROM cr_table30 WHERE COMPANY = 'CR001' AND TIP_CONS = 'DS'"))
                       ' The forms are closed innermost first. CLIENTE is then reopened by Abrir2,
                       ' so the checked fields must be loaded from the database and not left over
                       ' from typing.
                       r.Close()
                       s.Close()
                       Abierto("CLIENTE").Close()
                       Esperar()
                       Dim f = Abrir2("DS")
                       Assert.Equal("18764000009999", Ctl(Of TextBox)(f, "TB_9").Text)
                       Assert.Equal("5001", Ctl(Of TextBox)(f, "TB_1").Text)
                       Assert.Equal("9000", Ctl(Of TextBox)(f, "TB_2").Text)
                       SinErrores()
                   End Sub)
    End Sub

    <Fact>
    Public Sub TheTechnicalKeyOfAnInvoiceSeriesIsRequiredAndAnUnsavedSeriesHasNoResolution()
        EnPrograma(Sub()
                       Dim s = Abrir("FE")
                       Clic(Ctl(Of Button)(s, "CBTf7"))
                       Dim r = Abierto("RESOL_FE")
                       ' Only the start date is filled in, so Button4 must name the missing CLAVE
                       ' TÉCNICA between the aviso9 and aviso10 texts.
                       Escribir(Ctl(Of TextBox)(r, "TB_3"), "2025-01-15")
                       Clic(Ctl(Of Button)(r, "Button4"))
                       Assert.Contains(CalvaTo.Module1.aviso9 & " CLAVE TÉCNICA " & CalvaTo.Module1.aviso10, Mensajes)
                       r.Close()
                       s.Close()
                       Dim f = Abierto("CLIENTE")
                       ' XX is typed rather than picked from the list, so it is a series that has
                       ' never been saved.
                       Escribir(Ctl(Of TextBox)(f, "TB_5"), "XX")
                       Clic(Ctl(Of Button)(f, "Button13"))
                       Clic(Ctl(Of Button)(Abierto("SINC"), "CBTf9"))
                       Assert.Contains(CalvaTo.Module1.av_352, Mensajes)
                       ' For the unsaved series, CBTf9 must warn with av_352 and open RESOL_FE
                       ' with its save button disabled.
                       Assert.False(Ctl(Of Button)(Abierto("RESOL_FE"), "Button4").Enabled)
                       SinErrores()
                   End Sub)
    End Sub
End Class
