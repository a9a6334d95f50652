' Runs a rounded menu form that opens one of several screens hosted by the shared forms CLIENTE
' and PEDIDO, picking the screen through their nameform mode string. On load it sets each button's
' caption, tooltip and resting image, then enables buttons by looking for codes in the global
' permisos string. Each action can be reached by click or by an Alt+digit shortcut, and both
' routes call the same mostrar method. That method reuses the target if it is already in the
' wanted mode, or else closes it, retitles it, sets the new mode and shows it; in both cases the
' menu then closes. Mouse events swap button images, and dragging PictureBox5 moves the form.
Option Compare Text
Public Class SubMenu_1
    ''' <summary>
    ''' Handles both Load and Resize, so RoundShapeMod.RoundShape is called with this form and
    ''' radius 20 at first display and again after every size change.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize, MyBase.Load
        RoundShapeMod.RoundShape(Me, 20)
    End Sub
    Private Sub inicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Captions come from global text values, and the value used does not follow the button
        ' number: CBTf6 takes av_21 and CBTf7 takes av_179.
        Lb_T.Text = aviso38
        CBTf1.Text = av_1
        CBTf2.Text = av_2
        CBTf3.Text = av_3
        CBTf10.Text = av_10
        CBTf8.Text = av_8
        CBTf17.Text = av_17
        CBTf15.Text = av_15
        CBTf6.Text = av_21
        CBTf7.Text = av_179

        ' All nine buttons start on Control10100, which is the same image MouseLeave restores, so
        ' the resting look matches the look after hovering.
        CBTf2.BackgroundImage = My.Resources.Control10100
        CBTf1.BackgroundImage = My.Resources.Control10100
        CBTf3.BackgroundImage = My.Resources.Control10100
        CBTf6.BackgroundImage = My.Resources.Control10100
        CBTf8.BackgroundImage = My.Resources.Control10100
        CBTf10.BackgroundImage = My.Resources.Control10100
        CBTf17.BackgroundImage = My.Resources.Control10100
        CBTf15.BackgroundImage = My.Resources.Control10100
        CBTf7.BackgroundImage = My.Resources.Control10100


        ToolTip1.SetToolTip(CBTf1, av_31)
        ToolTip1.SetToolTip(CBTf2, av_32)
        ToolTip1.SetToolTip(CBTf3, av_33)
        ToolTip1.SetToolTip(CBTf10, av_34)
        ToolTip1.SetToolTip(CBTf17, av_35)
        ToolTip1.SetToolTip(CBTf8, av_36)
        ToolTip1.SetToolTip(CBTf6, av_37)
        ToolTip1.SetToolTip(CBTf15, av_30)
        ToolTip1.SetToolTip(CBTf7, av_180)


        ' InStr returns the 1-based position of the code or 0 when it is absent, so a result above
        ' 0 means the code appears anywhere in permisos. Example: with permisos "01S08N", CBTf1 is
        ' enabled and CBTf2 and CBTf3 are disabled. CBTf6 and CBTf7 are not changed by this block.
        If InStr(1, permisos, "01S", CompareMethod.Text) > 0 Then
            CBTf1.Enabled = True
        Else
            CBTf1.Enabled = False
        End If
        If InStr(1, permisos, "08S", CompareMethod.Text) > 0 Then
            CBTf2.Enabled = True
        Else
            CBTf2.Enabled = False
        End If
        ' CBTf3 is checked against the same "08S" code as CBTf2, so these two buttons are always
        ' enabled or disabled together.
        If InStr(1, permisos, "08S", CompareMethod.Text) > 0 Then
            CBTf3.Enabled = True
        Else
            CBTf3.Enabled = False
        End If
        If InStr(1, permisos, "04S", CompareMethod.Text) > 0 Then
            CBTf10.Enabled = True
        Else
            CBTf10.Enabled = False
        End If
        If InStr(1, permisos, "09S", CompareMethod.Text) > 0 Then
            CBTf8.Enabled = True
        Else
            CBTf8.Enabled = False
        End If
        If InStr(1, permisos, "66S", CompareMethod.Text) > 0 Then
            CBTf17.Enabled = True
        Else
            CBTf17.Enabled = False
        End If
        If InStr(1, permisos, "10S", CompareMethod.Text) > 0 Then
            CBTf15.Enabled = True
        Else
            CBTf15.Enabled = False
        End If

    End Sub

    Private Sub inicio_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Set before any test, so every key reaching this handler is suppressed, matched or not.
        e.SuppressKeyPress = True
        ' KeyData holds the key plus its modifiers, so a shortcut matches only Alt with that digit
        ' and no Ctrl or Shift. The Enabled test makes the keyboard follow the same permissions as
        ' the buttons.
        If e.KeyData = (Keys.D1 Or Keys.Alt) And CBTf1.Enabled = True Then

            mostrarCliente()
        ElseIf e.KeyData = (Keys.D2 Or Keys.Alt) And CBTf2.Enabled = True Then

            mostrarNov()
        ElseIf e.KeyData = (Keys.D3 Or Keys.Alt) And CBTf3.Enabled = True Then

            mostrarAsigNov()
        ElseIf e.KeyData = (Keys.D4 Or Keys.Alt) And CBTf10.Enabled = True Then

            mostrarProveedor()
        ElseIf e.KeyData = (Keys.D6 Or Keys.Alt) And CBTf8.Enabled = True Then

            ' Alt+6 maps to CBTf8 and Alt+5 maps to CBTf17 below, so the digits do not follow
            ' button order. CBTf15 and CBTf6 have no shortcut.
            mostrarCuentas()
        ElseIf e.KeyData = (Keys.D5 Or Keys.Alt) And CBTf17.Enabled = True Then

            mostrarBanco()
        ElseIf e.KeyData = (Keys.D8 Or Keys.Alt) And CBTf7.Enabled = True Then

            ' Alt+8 opens the CBTf7 screen, and no shortcut uses Alt+7.
            mostrarConsecutivosFra()
        ElseIf e.KeyData = (Keys.Alt Or Keys.Q) Then
            ' Alt+Q closes the menu without any Enabled check.
            Close()

        End If


    End Sub

    Private Sub CBTf1_Click(sender As Object, e As EventArgs) Handles CBTf1.Click
        mostrarCliente()
    End Sub

    Private Sub CBTf2_Click(sender As Object, e As EventArgs) Handles CBTf2.Click
        mostrarNov()
    End Sub

    Private Sub CBTf10_Click(sender As Object, e As EventArgs) Handles CBTf10.Click
        mostrarProveedor()
    End Sub

    Private Sub CBTf8_Click(sender As Object, e As EventArgs) Handles CBTf8.Click
        mostrarCuentas()
    End Sub

    Private Sub CBTf3_Click(sender As Object, e As EventArgs) Handles CBTf3.Click
        mostrarAsigNov()
    End Sub

    Private Sub CBTf17_Click(sender As Object, e As EventArgs) Handles CBTf17.Click
        mostrarBanco()
    End Sub

    ''' <summary>
    ''' Parameters are reachable only by clicking.
    ''' </summary>
    Private Sub CBTf15_Click(sender As Object, e As EventArgs) Handles CBTf15.Click
        mostrarParam()
    End Sub
    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        mostrarConsecutivosFra()
    End Sub

    ''' <summary>
    ''' Every mostrar method follows this pattern. If the host form is already in the wanted mode it
    ''' just gets focus. Otherwise it is closed, its title becomes the button caption plus two
    ''' spaces plus empresa, its mode is set, and it is shown. Example: with CLIENTE in "BANCO",
    ''' choosing CBTf7 closes it and reopens it as "CONSECUTIVO". Because of Option Compare Text,
    ''' the mode comparison ignores case.
    ''' </summary>
    Private Sub mostrarConsecutivosFra()
        If CLIENTE.nameform <> "CONSECUTIVO" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf7.Text & "  " & empresa
            CLIENTE.nameform = "CONSECUTIVO"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        ' Runs on both branches, so picking any screen always dismisses the menu.
        Me.Close()
    End Sub
    Private Sub mostrarParam()
        If CLIENTE.nameform <> "PARAMETRO" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf15.Text & "  " & empresa
            CLIENTE.nameform = "PARAMETRO"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mode "BANCO" is opened from CBTf17 or Alt+5.
    ''' </summary>
    Private Sub mostrarBanco()
        If CLIENTE.nameform <> "BANCO" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf17.Text & "  " & empresa
            CLIENTE.nameform = "BANCO"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarNov()
        If CLIENTE.nameform <> "NOVEDAD" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf2.Text & "  " & empresa
            CLIENTE.nameform = "NOVEDAD"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' The mode set for CBTf1 is "USUARIOS".
    ''' </summary>
    Private Sub mostrarCliente()
        If CLIENTE.nameform <> "USUARIOS" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf1.Text & "  " & empresa
            CLIENTE.nameform = "USUARIOS"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarProveedor()
        If CLIENTE.nameform <> "PROVEEDOR" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf10.Text & "  " & empresa
            CLIENTE.nameform = "PROVEEDOR"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Mode "CUENTA" is opened from CBTf8 or Alt+6.
    ''' </summary>
    Private Sub mostrarCuentas()
        If CLIENTE.nameform <> "CUENTA" Then
            CLIENTE.Close()
            CLIENTE.Text = CBTf8.Text & "  " & empresa
            CLIENTE.nameform = "CUENTA"
            CLIENTE.Show()

        Else
            CLIENTE.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses PEDIDO instead of CLIENTE, so opening this screen does not close a screen hosted in
    ''' CLIENTE, and one of each can be open at the same time.
    ''' </summary>
    Private Sub mostrarAsigNov()
        If PEDIDO.nameform <> "ASIGNNOV" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf3.Text & "  " & empresa
            PEDIDO.nameform = "ASIGNNOV"
            PEDIDO.Show()

        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each button has three images: Control1010 on hover, Control10100 at rest on leave, and
    ''' Control4 on press. No MouseUp handler exists, so the pressed image stays until the next move
    ''' or leave.
    ''' </summary>
    Private Sub CBTf1_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseMove
        CBTf1.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf1_MouseLeave(sender As Object, e As EventArgs) Handles CBTf1.MouseLeave
        CBTf1.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf1_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf1.MouseDown
        CBTf1.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf2_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseMove
        CBTf2.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf2_MouseLeave(sender As Object, e As EventArgs) Handles CBTf2.MouseLeave
        CBTf2.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf2_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf2.MouseDown
        CBTf2.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf3_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseMove
        CBTf3.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf3_MouseLeave(sender As Object, e As EventArgs) Handles CBTf3.MouseLeave
        CBTf3.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf3_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf3.MouseDown
        CBTf3.BackgroundImage = My.Resources.Control4
    End Sub
    ''' <summary>
    ''' CBTf6 gets the same hover and press images even though its click only shows a message.
    ''' </summary>
    Private Sub CBTf6_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseMove
        CBTf6.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf6_MouseLeave(sender As Object, e As EventArgs) Handles CBTf6.MouseLeave
        CBTf6.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf6_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf6.MouseDown
        CBTf6.BackgroundImage = My.Resources.Control4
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
    Private Sub CBTf10_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf10.MouseMove
        CBTf10.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf10_MouseLeave(sender As Object, e As EventArgs) Handles CBTf10.MouseLeave
        CBTf10.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf10_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf10.MouseDown
        CBTf10.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf15_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf15.MouseMove
        CBTf15.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf15_MouseLeave(sender As Object, e As EventArgs) Handles CBTf15.MouseLeave
        CBTf15.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf15_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf15.MouseDown
        CBTf15.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf17_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf17.MouseMove
        CBTf17.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf17_MouseLeave(sender As Object, e As EventArgs) Handles CBTf17.MouseLeave
        CBTf17.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf17_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf17.MouseDown
        CBTf17.BackgroundImage = My.Resources.Control4
    End Sub
    ''' <summary>
    ''' CBTf7 gets the same three images as the other buttons.
    ''' </summary>
    Private Sub CBTf7_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseMove
        CBTf7.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf7_MouseLeave(sender As Object, e As EventArgs) Handles CBTf7.MouseLeave
        CBTf7.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf7_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf7.MouseDown
        CBTf7.BackgroundImage = My.Resources.Control4
    End Sub
    ''' <summary>
    ''' Shows the av_28 message only; unlike the other buttons, it opens no screen and leaves the
    ''' menu open.
    ''' </summary>
    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        MsgBox(av_28)
    End Sub
    ''' <summary>
    ''' Closes the menu without opening any screen.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' px and py hold the cursor offset inside PictureBox5 at the moment of the press, and mover
    ''' stays True while the button is held, so MouseMove knows when to drag.
    ''' </summary>
    Dim px, py As Integer
    Dim mover As Boolean

    Private Sub PictureBox5_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseDown
        px = e.X
        py = e.Y
        mover = True

    End Sub

    Private Sub PictureBox5_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseUp
        mover = False
    End Sub

    Private Sub PictureBox5_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseMove
        If mover Then
            ' MousePosition is in screen coordinates, so subtracting Location and the press offset
            ' gives a client point, and PointToScreen turns it back into a screen position.
            ' Example: the form is at (100,100), PictureBox5 and the client area start at the
            ' form's corner, and the press is at (10,5). Moving the cursor to screen (115,108)
            ' gives (5,3), which becomes (105,103), so the form follows the cursor by the same
            ' amount.
            Me.Location = Me.PointToScreen(New Point((MousePosition.X - Me.Location.X) - px, (MousePosition.Y - Me.Location.Y) - py))
        End If
    End Sub

End Class
