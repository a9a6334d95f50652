
' Each form's InitializeComponent reads its icon, texts and layout from the .resx embedded for it.
Public Class FormsTests
    <Fact>
    Public Sub EveryFormIsCreatedWithItsResources()
        EnPrograma(AddressOf CrearCadaForma)
    End Sub

    ''' <summary>
    ''' Builds and disposes every listed form. Failures are collected rather than thrown, so one run
    ''' reports every form that fails to construct.
    ''' </summary>
    Private Sub CrearCadaForma()
        Dim formas As Type() = {GetType(CalvaTo.AB), GetType(CalvaTo.ABLEGAL), GetType(CalvaTo.ADD_TURNO), GetType(CalvaTo.AGENDA), GetType(CalvaTo.AI), GetType(CalvaTo.BARCODE),
            GetType(CalvaTo.CASH), GetType(CalvaTo.CHANGE_PRICES), GetType(CalvaTo.CLIENTE), GetType(CalvaTo.CODIGOS),
            GetType(CalvaTo.DETALLE), GetType(CalvaTo.DETALLES_CL), GetType(CalvaTo.DIALOGO1), GetType(CalvaTo.EVENTOS), GetType(CalvaTo.FILTRO),
            GetType(CalvaTo.inicio), GetType(CalvaTo.PasarAExcel), GetType(CalvaTo.PEDIDO), GetType(CalvaTo.PLACA),
            GetType(CalvaTo.PRICES_CLIENT), GetType(CalvaTo.PROGRESS), GetType(CalvaTo.REENVIO_RADIAN), GetType(CalvaTo.REPORTES), GetType(CalvaTo.RESOL_FE), GetType(CalvaTo.SINC),
            GetType(CalvaTo.SubMenu_1), GetType(CalvaTo.SubMenu_2), GetType(CalvaTo.SubMenu_3), GetType(CalvaTo.SubMenu_4),
            GetType(CalvaTo.SubMenu_5), GetType(CalvaTo.SubMenu_6)}
        Dim fallos As New List(Of String)
        For Each t In formas
            Try
                CType(Activator.CreateInstance(t), Form).Dispose()
            Catch ex As Exception
                ' Activator.CreateInstance wraps a constructor's exception in
                ' TargetInvocationException, so GetBaseException reaches the message that actually
                ' failed.
                fallos.Add(t.Name & ": " & ex.GetBaseException().Message)
            End Try
        Next
        Assert.Empty(fallos)
    End Sub

    <Fact>
    Public Sub MainMenuButtonsStandApartInsideTheForm()
        EnPrograma(AddressOf BotonesDelMenu)
    End Sub

    Private Sub BotonesDelMenu()
        Using f As New CalvaTo.inicio()
            Dim zonas = {"CBTf2", "CBTf3", "CBTf4", "CBTf21", "CBTf16", "CBTf5", "CBTf7", "CBTf13", "CBTf8", "Button1",
                "Button2", "Button3", "PB_hlp1", "PB_hlp2", "PB_hlp3", "PB_hlp4", "PB_hlp5", "PB_hlp6", "PB_hlp7", "PB_on"
            }.Select(Function(n) f.Controls(n).Bounds).ToArray()
            For Each r In zonas
                Assert.True(r.Width > 0 AndAlso r.Height > 0)
                Assert.True(f.ClientRectangle.Contains(r), r.ToString())
                ' Each rectangle intersects itself, so a count of 1 means no other listed control
                ' overlaps it.
                Assert.Equal(1, zonas.Count(Function(o) o.IntersectsWith(r)))
            Next
        End Using
    End Sub
End Class
