' A rounded menu form whose buttons each open one screen of the shared PEDIDO form, choosing the
' screen by the mode string stored in PEDIDO.nameform. Load fills captions and tooltips from
' module-level strings and enables two buttons according to permission codes found in permisos.
' Every mostrar method follows one pattern: if PEDIDO shows another mode, close it, retitle it,
' set the mode and show it; otherwise just focus it; then close this menu. Alt+1 to Alt+6 reach
' the same methods only when the matching button is enabled. PictureBox5 drags the window, and
' Option Compare Text makes every string comparison here ignore case.
Option Compare Text
Public Class SubMenu_4
    ''' <summary>
    ''' Handles both Load and Resize, so RoundShape with radius 20 is applied again after every size
    ''' change and the outline always matches the current size.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize, MyBase.Load
        RoundShape(Me, 20)
    End Sub


    Private Sub inicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Captions come from shared module strings. CBTf7 and CBTf8 take av_25 and av_24, which do
        ' not follow their control numbers, so match by control name and not by numbering.
        Lb_T.Text = aviso41
        CBTf6.Text = av_6
        CBTf14.Text = av_14
        CBTf19.Text = av_19
        CBTf7.Text = av_25
        CBTf8.Text = av_24
        CBTf8.Text = av_24
        CBTf5.Text = av_196
        CBTf9.Text = av_207
        CBTf10.Text = av_208
        CBTf11.Text = av_209
        CBTf12.Text = av_393

        ' All ten buttons start with the idle image, the same image the MouseLeave handlers
        ' restore.
        CBTf5.BackgroundImage = My.Resources.Control10100
        CBTf7.BackgroundImage = My.Resources.Control10100
        CBTf8.BackgroundImage = My.Resources.Control10100
        CBTf9.BackgroundImage = My.Resources.Control10100
        CBTf10.BackgroundImage = My.Resources.Control10100
        CBTf11.BackgroundImage = My.Resources.Control10100
        CBTf12.BackgroundImage = My.Resources.Control10100
        CBTf6.BackgroundImage = My.Resources.Control10100
        CBTf14.BackgroundImage = My.Resources.Control10100
        CBTf19.BackgroundImage = My.Resources.Control10100
        ' CBTf9 to CBTf12 reuse their caption strings as tooltips, while the other six get
        ' separate tooltip strings.
        ToolTip1.SetToolTip(CBTf5, av_31)
        ToolTip1.SetToolTip(CBTf14, av_32)
        ToolTip1.SetToolTip(CBTf19, av_33)
        ToolTip1.SetToolTip(CBTf6, av_34)
        ToolTip1.SetToolTip(CBTf7, av_35)
        ToolTip1.SetToolTip(CBTf8, av_180)
        ToolTip1.SetToolTip(CBTf9, av_207)
        ToolTip1.SetToolTip(CBTf10, av_208)
        ToolTip1.SetToolTip(CBTf11, av_209)
        ToolTip1.SetToolTip(CBTf12, av_393)

        ' InStr returns a 1-based position or 0, so any occurrence of "17S" in permisos enables
        ' the button, in any letter case. For example, "14S17S" gives 4, which enables it; "14S"
        ' alone gives 0, which disables it. A match inside a longer code also counts.
        If InStr(1, permisos, "17S", vbTextCompare) > 0 Then
            CBTf14.Enabled = True
        Else
            CBTf14.Enabled = False
        End If
        ' CBTf19 is enabled whatever permisos holds. This handler leaves the Enabled state of
        ' CBTf5 and CBTf7 to CBTf12 unchanged.
        CBTf19.Enabled = True


        ' Same substring test as above, with "14S" controlling CBTf6.
        If InStr(1, permisos, "14S", vbTextCompare) > 0 Then
            CBTf6.Enabled = True
        Else
            CBTf6.Enabled = False
        End If


    End Sub

    Private Sub inicio_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Set before any test, so no KeyPress follows for any key, whether or not it matches a
        ' shortcut.
        e.SuppressKeyPress = True
        ' The Keys values add up to digit keys: LButton 1 + ShiftKey 16 + Space 32 = 49, which is
        ' Keys.D1, so this is Alt+1. Likewise RButton gives 50 (Alt+2), LButton+RButton 51
        ' (Alt+3), MButton 52 (Alt+4), LButton+MButton 53 (Alt+5) and RButton+MButton 54 (Alt+6).
        ' The Enabled check keeps the shortcut from bypassing the permission test done at load.
        If e.KeyData = (Keys.LButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf5.Enabled Then
            mostrarNuevoGasto()
        ElseIf e.KeyData = (Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf14.Enabled Then
            mostrarMovCaja()
        ElseIf e.KeyData = (Keys.LButton Or Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf19.Enabled Then
            mostrarPagos()
        ElseIf e.KeyData = (Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf6.Enabled Then
            mostrarCobro()
        ElseIf e.KeyData = (Keys.LButton Or Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf7.Enabled Then
            mostrarAnt_Cl()
        ElseIf e.KeyData = (Keys.RButton Or Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf8.Enabled Then
            mostrarAnt_Pv()

        ElseIf e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()

        End If
    End Sub
    ''' <summary>
    ''' The called method already closes this form before this Close runs.
    ''' </summary>
    Private Sub CBTf5_Click(sender As Object, e As EventArgs) Handles CBTf5.Click
        mostrarNuevoGasto()
        Me.Close()
    End Sub

    Private Sub CBTf14_Click(sender As Object, e As EventArgs) Handles CBTf14.Click
        mostrarMovCaja()
        Me.Close()
    End Sub
    Private Sub CBTf19_Click(sender As Object, e As EventArgs) Handles CBTf19.Click
        mostrarPagos()
        Me.Close()
    End Sub

    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        mostrarCobro()
        Me.Close()
    End Sub

    ''' <summary>
    ''' CBTf9 to CBTf12 depend on the Close inside their mostrar methods to dismiss the menu.
    ''' </summary>
    Private Sub CBTf9_Click(sender As Object, e As EventArgs) Handles CBTf9.Click
        mostrarPrestamos()

    End Sub

    Private Sub CBTf10_Click(sender As Object, e As EventArgs) Handles CBTf10.Click
        mostrarPagoPrestamos()

    End Sub

    Private Sub CBTf11_Click(sender As Object, e As EventArgs) Handles CBTf11.Click
        mostrarTrasCajaBanco()

    End Sub

    Private Sub CBTf12_Click(sender As Object, e As EventArgs) Handles CBTf12.Click
        mostrar_ajuste_NE()
    End Sub

    ''' <summary>
    ''' A new mode closes PEDIDO first, then sets the title to this button's caption, two spaces and
    ''' empresa; for example, caption "A" and empresa "B" give "A  B". The mode is set before Show,
    ''' so it is already in place when PEDIDO appears. A matching mode only brings PEDIDO to the
    ''' front and keeps its current contents.
    ''' </summary>
    Private Sub mostrar_ajuste_NE()
        ' Because of Option Compare Text, a mode stored in another letter case still counts as the
        ' same screen.
        If PEDIDO.nameform <> "AJUSTE_ANE" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf12.Text & "  " & empresa
            PEDIDO.nameform = "AJUSTE_ANE"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        ' Runs on both branches, so the menu always closes after a choice.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Same pattern as above, with mode "TRASLADO_C_B" and CBTf11's caption.
    ''' </summary>
    Private Sub mostrarTrasCajaBanco()
        If PEDIDO.nameform <> "TRASLADO_C_B" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf11.Text & "  " & empresa
            PEDIDO.nameform = "TRASLADO_C_B"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mode "NUEVO_GASTO" differs from mostrarMovCaja's "GASTO", so switching between these two
    ''' screens always reopens PEDIDO.
    ''' </summary>
    Private Sub mostrarNuevoGasto()
        If PEDIDO.nameform <> "NUEVO_GASTO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf5.Text & "  " & empresa
            PEDIDO.nameform = "NUEVO_GASTO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    Private Sub mostrarMovCaja()
        If PEDIDO.nameform <> "GASTO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf14.Text & "  " & empresa
            PEDIDO.nameform = "GASTO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Mode "PAGO" is not "PAGOPRESTAMO", so the equality test keeps these two screens apart.
    ''' </summary>
    Private Sub mostrarPagos()
        If PEDIDO.nameform <> "PAGO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf19.Text & "  " & empresa
            PEDIDO.nameform = "PAGO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarCobro()
        If PEDIDO.nameform <> "COBRO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf6.Text & "  " & empresa
            PEDIDO.nameform = "COBRO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mode "ANTICIPO_CL" with CBTf7's caption; "ANTICIPO_PV" below uses CBTf8's.
    ''' </summary>
    Private Sub mostrarAnt_Cl()
        If PEDIDO.nameform <> "ANTICIPO_CL" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf7.Text & "  " & empresa
            PEDIDO.nameform = "ANTICIPO_CL"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarAnt_Pv()
        If PEDIDO.nameform <> "ANTICIPO_PV" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf8.Text & "  " & empresa
            PEDIDO.nameform = "ANTICIPO_PV"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    Private Sub mostrarPrestamos()
        If PEDIDO.nameform <> "PRESTAMO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf9.Text & "  " & empresa
            PEDIDO.nameform = "PRESTAMO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    Private Sub mostrarPagoPrestamos()
        If PEDIDO.nameform <> "PAGOPRESTAMO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf10.Text & "  " & empresa
            PEDIDO.nameform = "PAGOPRESTAMO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each button has three image states: hover on every mouse move, idle on leave, pressed on
    ''' mouse down. No MouseUp handler exists, so the pressed image stays until the mouse moves
    ''' again or leaves.
    ''' </summary>
    Private Sub CBTf5_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseMove
        CBTf5.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf5_MouseLeave(sender As Object, e As EventArgs) Handles CBTf5.MouseLeave
        CBTf5.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf5_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseDown
        CBTf5.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf6_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseMove
        CBTf6.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf6_MouseLeave(sender As Object, e As EventArgs) Handles CBTf6.MouseLeave
        CBTf6.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf6_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseDown
        CBTf6.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf7_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseMove
        CBTf7.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf7_MouseLeave(sender As Object, e As EventArgs) Handles CBTf7.MouseLeave
        CBTf7.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf7_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseDown
        CBTf7.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf8_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf8.MouseMove
        CBTf8.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf8_MouseLeave(sender As Object, e As EventArgs) Handles CBTf8.MouseLeave
        CBTf8.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf8_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf8.MouseDown
        CBTf8.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf9_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseMove
        CBTf9.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf9_MouseLeave(sender As Object, e As EventArgs) Handles CBTf9.MouseLeave
        CBTf9.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf9_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseDown
        CBTf9.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf10_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf10.MouseMove
        CBTf10.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf10_MouseLeave(sender As Object, e As EventArgs) Handles CBTf10.MouseLeave
        CBTf10.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf10_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf10.MouseDown
        CBTf10.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf11_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf11.MouseMove
        CBTf11.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf11_MouseLeave(sender As Object, e As EventArgs) Handles CBTf11.MouseLeave
        CBTf11.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf11_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf11.MouseDown
        CBTf11.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf12_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf12.MouseMove
        CBTf12.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf12_MouseLeave(sender As Object, e As EventArgs) Handles CBTf12.MouseLeave
        CBTf12.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf12_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf12.MouseDown
        CBTf12.BackgroundImage = My.Resources.Control4
    End Sub

    ''' <summary>
    ''' A disabled CBTf14 gets no mouse events, so it keeps the idle image set at load.
    ''' </summary>
    Private Sub CBTf14_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf14.MouseMove
        CBTf14.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf14_MouseLeave(sender As Object, e As EventArgs) Handles CBTf14.MouseLeave
        CBTf14.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf14_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf14.MouseDown
        CBTf14.BackgroundImage = My.Resources.Control4
    End Sub

    ''' <summary>
    ''' CBTf19 is always enabled, so its hover and press images always respond.
    ''' </summary>
    Private Sub CBTf19_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf19.MouseMove
        CBTf19.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf19_MouseLeave(sender As Object, e As EventArgs) Handles CBTf19.MouseLeave
        CBTf19.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf19_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf19.MouseDown
        CBTf19.BackgroundImage = My.Resources.Control4
    End Sub
    ''' <summary>
    ''' No Close here; mostrarAnt_Cl closes the menu itself.
    ''' </summary>
    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        mostrarAnt_Cl()
    End Sub

    Private Sub CBTf8_Click(sender As Object, e As EventArgs) Handles CBTf8.Click
        mostrarAnt_Pv()
    End Sub

    ''' <summary>
    ''' Closes the menu without touching PEDIDO.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub


    ''' <summary>
    ''' px and py hold the cursor position inside PictureBox5 at the moment of the press. mover is
    ''' True only between MouseDown and MouseUp on that picture box.
    ''' </summary>
    Dim px, py As Integer
    Dim mover As Boolean

    Private Sub PictureBox5_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseDown
        ' e.X and e.Y are relative to PictureBox5, not to the form or the screen.
        px = e.X
        py = e.Y
        mover = True

    End Sub

    Private Sub PictureBox5_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseUp
        mover = False
    End Sub

    Private Sub PictureBox5_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseMove
        If mover Then
            ' Subtracting Location from the screen cursor gives a form-relative point, and
            ' PointToScreen adds the client origin back. For example, a form at (100,100), a grab
            ' at (10,5) and the cursor at (300,200) give (190,95), then (290,195), which keeps the
            ' grabbed spot under the cursor. This holds exactly only when the client area starts
            ' at Location and PictureBox5 sits at the client origin.
            Me.Location = Me.PointToScreen(New Drawing.Point(Control.MousePosition.X - Me.Location.X - px, Control.MousePosition.Y - Me.Location.Y - py))
        End If
    End Sub

End Class
