' Acts as a menu form whose buttons each open another form (PEDIDO, CODIGOS or EVENTOS) in a mode
' chosen by that button. On load it fills captions, tooltips and images from shared values, then
' enables each button only when the shared permisos string contains that button's code. Button
' clicks and Alt+digit keys both lead to the same mostrar routines. Each routine reopens the
' target form when its nameform differs from the wanted mode, or focuses it when it matches, and
' then closes this menu. Mouse handlers swap button images on hover and press, and dragging
' PictureBox5 moves the form.
Option Compare Text
Public Class SubMenu_3
    ''' <summary>
    ''' Handles both Resize and Load, so RoundShape is applied once at start and again after every
    ''' size change, always with the value 20.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize, MyBase.Load
        RoundShape(Me, 20)
    End Sub
    ''' <summary>
    ''' px and py hold the cursor offset inside PictureBox5 at the moment of the press. mover stays
    ''' True from MouseDown until MouseUp on that picture box.
    ''' </summary>
    Dim px, py As Integer
    Dim mover As Boolean
    Private Sub inicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lb_T.Text = aviso40


        ' Captions do not follow the button numbers: CBTf6 takes av_23 and CBTf22 takes av_27.
        ' CBTf23 gets a fixed literal. Each caption also becomes the start of the opened form's
        ' title.
        CBTf11.Text = av_11
        CBTf18.Text = av_18
        CBTf12.Text = av_12
        CBTf6.Text = av_23
        CBTf9.Text = av_9
        CBTf20.Text = av_20
        CBTf22.Text = av_27
        CBTf23.Text = "EVENTOS RADIAN"

        ' Every button starts with Control10100, the same image that its MouseLeave handler
        ' restores.
        CBTf11.BackgroundImage = My.Resources.Control10100
        CBTf6.BackgroundImage = My.Resources.Control10100
        CBTf18.BackgroundImage = My.Resources.Control10100
        CBTf12.BackgroundImage = My.Resources.Control10100
        CBTf9.BackgroundImage = My.Resources.Control10100
        CBTf20.BackgroundImage = My.Resources.Control10100
        CBTf22.BackgroundImage = My.Resources.Control10100
        CBTf23.BackgroundImage = My.Resources.Control10100

        ToolTip1.SetToolTip(CBTf22, av_37)
        ToolTip1.SetToolTip(CBTf9, av_31)
        ToolTip1.SetToolTip(CBTf11, av_32)
        ToolTip1.SetToolTip(CBTf12, av_33)
        ToolTip1.SetToolTip(CBTf18, av_34)
        ToolTip1.SetToolTip(CBTf6, av_35)
        ToolTip1.SetToolTip(CBTf20, av_36)
        ToolTip1.SetToolTip(CBTf23, "Acceso Rápido ALT + 8")


        ' InStr returns the 1-based position of the code, or 0 when it is absent.
        ' CompareMethod.Text makes the match case-insensitive. For example, permisos "32S36S"
        ' enables CBTf11, CBTf12, CBTf18, CBTf20 and CBTf22 but disables CBTf9. CBTf6 is never set
        ' here, so it keeps whatever Enabled state it already had.
        If InStr(1, permisos, "40S", CompareMethod.Text) > 0 Then
            CBTf9.Enabled = True
        Else
            CBTf9.Enabled = False

        End If
        If InStr(1, permisos, "32S", CompareMethod.Text) > 0 Then
            CBTf11.Enabled = True
        Else
            CBTf11.Enabled = False

        End If
        ' Needs the same code as CBTf11 plus a language other than ENGLISH. Option Compare Text
        ' makes the <> test case-insensitive, so "english" also disables the button.
        If InStr(1, permisos, "32S", CompareMethod.Text) > 0 And idiomaselect <> "ENGLISH" Then
            CBTf23.Enabled = True
        Else
            CBTf23.Enabled = False

        End If
        If InStr(1, permisos, "32S", CompareMethod.Text) > 0 Then
            CBTf12.Enabled = True
        Else
            CBTf12.Enabled = False

        End If

        ' One code, 36S, controls three buttons: CBTf18, CBTf20 and CBTf22.
        If InStr(1, permisos, "36S", CompareMethod.Text) > 0 Then
            CBTf18.Enabled = True
        Else
            CBTf18.Enabled = False

        End If
        If InStr(1, permisos, "36S", CompareMethod.Text) > 0 Then
            CBTf20.Enabled = True
        Else
            CBTf20.Enabled = False

        End If

        If InStr(1, permisos, "36S", CompareMethod.Text) > 0 Then
            CBTf22.Enabled = True
        Else
            CBTf22.Enabled = False

        End If

    End Sub
    ''' <summary>
    ''' SuppressKeyPress is set before any test, so every key that reaches this handler is
    ''' swallowed, not only the shortcuts. KeyData holds the key plus its modifiers, so Alt+Shift+1
    ''' does not equal Keys.Alt + Keys.D1 and matches nothing. Each shortcut also checks that its
    ''' button is Enabled, so a key cannot reach an action that the permissions switched off. Alt+Q
    ''' closes the menu with no such check.
    ''' </summary>
    Private Sub inicio_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        e.SuppressKeyPress = True
        If e.KeyData = Keys.Alt + Keys.D1 And CBTf9.Enabled = True Then ' orden
            mostrar_O_Compra()
        ElseIf e.KeyData = Keys.Alt + Keys.D2 And CBTf11.Enabled = True Then 'compra
            mostrarCompra()
        ElseIf e.KeyData = Keys.Alt + Keys.D3 And CBTf12.Enabled = True Then 'devolucion
            mostrarND()
        ElseIf e.KeyData = Keys.Alt + Keys.D4 And CBTf18.Enabled = True Then
            mostrarAjuste()
        ElseIf e.KeyData = Keys.Alt + Keys.D5 And CBTf6.Enabled = True Then
            mostrarCruce_pv()
        ElseIf e.KeyData = Keys.Alt + Keys.D6 And CBTf20.Enabled = True Then
            mostrarTrasl()
        ElseIf e.KeyData = Keys.Alt + Keys.D7 And CBTf22.Enabled = True Then
            mostrarCod()
        ElseIf e.KeyData = Keys.Alt + Keys.D8 And CBTf23.Enabled = True Then
            mostrarEventos()
        ElseIf e.KeyData = Keys.Alt + Keys.Q Then
            Close()
        End If
    End Sub
    Private Sub CBTf11_Click(sender As Object, e As EventArgs) Handles CBTf11.Click
        mostrarCompra()

    End Sub
    Private Sub CBTf18_Click(sender As Object, e As EventArgs) Handles CBTf18.Click
        mostrarAjuste()

    End Sub
    Private Sub CBTf9_Click(sender As Object, e As EventArgs) Handles CBTf9.Click
        mostrar_O_Compra()
    End Sub
    Private Sub CBTf12_Click(sender As Object, e As EventArgs) Handles CBTf12.Click
        mostrarND()

    End Sub
    Private Sub CBTf20_Click(sender As Object, e As EventArgs) Handles CBTf20.Click
        mostrarTrasl()

    End Sub
    Private Sub CBTf22_Click(sender As Object, e As EventArgs) Handles CBTf22.Click
        mostrarCod()

    End Sub

    Private Sub CBTf23_Click(sender As Object, e As EventArgs) Handles CBTf23.Click
        mostrarEventos()

    End Sub

    ''' <summary>
    ''' Switches PEDIDO to O_COMPRA mode. If PEDIDO is in another mode, such as COMPRA, it is closed
    ''' first, then given the title "&lt;CBTf9 caption&gt;  &lt;empresa&gt;" (two spaces between)
    ''' and the mode O_COMPRA, and shown again. If it is already in O_COMPRA it is only focused, so
    ''' its current contents stay.
    ''' </summary>
    Private Sub mostrar_O_Compra()
        If PEDIDO.nameform <> "O_COMPRA" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf9.Text & "  " & empresa
            PEDIDO.nameform = "O_COMPRA"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        ' Runs on both branches, so this menu always closes after a choice.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same pattern as mostrar_O_Compra, using mode COMPRA and the CBTf11 caption.
    ''' </summary>
    Private Sub mostrarCompra()
        If PEDIDO.nameform <> "COMPRA" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf11.Text & "  " & empresa
            PEDIDO.nameform = "COMPRA"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Same pattern, using mode AJUSTE and the CBTf18 caption.
    ''' </summary>
    Private Sub mostrarAjuste()
        If PEDIDO.nameform <> "AJUSTE" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf18.Text & "  " & empresa
            PEDIDO.nameform = "AJUSTE"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Same pattern, using mode TRASLADO and the CBTf20 caption.
    ''' </summary>
    Private Sub mostrarTrasl()
        If PEDIDO.nameform <> "TRASLADO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf20.Text & "  " & empresa
            PEDIDO.nameform = "TRASLADO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Same pattern, using mode ND and the CBTf12 caption.
    ''' </summary>
    Private Sub mostrarND()
        If PEDIDO.nameform <> "ND" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf12.Text & "  " & empresa
            PEDIDO.nameform = "ND"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Targets CODIGOS instead of PEDIDO, with mode INVENTARIO. Its nameform is tracked apart from
    ''' PEDIDO's, so both forms can be open at once.
    ''' </summary>
    Private Sub mostrarCod()
        If CODIGOS.nameform <> "INVENTARIO" Then
            CODIGOS.Close()
            CODIGOS.Text = CBTf22.Text & "  " & empresa
            CODIGOS.nameform = "INVENTARIO"
            CODIGOS.Show()
        Else
            CODIGOS.Focus()
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Targets EVENTOS, and the mode string equals CBTf23's literal caption. Only the mode check
    ''' decides whether the form is reopened.
    ''' </summary>
    Private Sub mostrarEventos()
        If EVENTOS.nameform <> "EVENTOS RADIAN" Then
            EVENTOS.Close()
            EVENTOS.Text = CBTf23.Text & "  " & empresa
            EVENTOS.nameform = "EVENTOS RADIAN"
            EVENTOS.Show()
        Else
            EVENTOS.Focus()
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Same pattern as the PEDIDO routines, using mode CRUCE_PV and the CBTf6 caption. Its Alt+5
    ''' shortcut depends only on CBTf6.Enabled, which the load code never changes.
    ''' </summary>
    Private Sub mostrarCruce_pv()
        If PEDIDO.nameform <> "CRUCE_PV" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf6.Text & "  " & empresa
            PEDIDO.nameform = "CRUCE_PV"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If

        Me.Close()

    End Sub
    ''' <summary>
    ''' Every MouseMove reassigns the hover image, so after a press shows Control4, any movement
    ''' while the button is held brings back Control1010.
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
    Private Sub CBTf9_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseMove
        CBTf9.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf9_MouseLeave(sender As Object, e As EventArgs) Handles CBTf9.MouseLeave
        CBTf9.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf9_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf9.MouseDown
        CBTf9.BackgroundImage = My.Resources.Control4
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
    Private Sub CBTf18_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf18.MouseMove
        CBTf18.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf18_MouseLeave(sender As Object, e As EventArgs) Handles CBTf18.MouseLeave
        CBTf18.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf18_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf18.MouseDown
        CBTf18.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf20_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf20.MouseMove
        CBTf20.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf20_MouseLeave(sender As Object, e As EventArgs) Handles CBTf20.MouseLeave
        CBTf20.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf20_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf20.MouseDown
        CBTf20.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf22_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf22.MouseMove
        CBTf22.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf22_MouseLeave(sender As Object, e As EventArgs) Handles CBTf22.MouseLeave
        CBTf22.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf22_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf22.MouseDown
        CBTf22.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf23_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf23.MouseMove
        CBTf23.BackgroundImage = My.Resources.Control1010
    End Sub

    Private Sub CBTf23_MouseLeave(sender As Object, e As EventArgs) Handles CBTf23.MouseLeave
        CBTf23.BackgroundImage = My.Resources.Control10100
    End Sub

    Private Sub CBTf23_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf23.MouseDown
        CBTf23.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        mostrarCruce_pv()
    End Sub

    ''' <summary>
    ''' Closes the menu without opening any target form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Minimizes the menu and leaves it open.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Records the press point relative to PictureBox5 and starts a drag, which MouseMove follows
    ''' until MouseUp.
    ''' </summary>
    Private Sub PictureBox5_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseDown
        px = e.X
        py = e.Y
        mover = True
    End Sub

    Private Sub PictureBox5_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseUp
        mover = False
    End Sub

    Private Sub PictureBox5_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseMove
        If mover Then
            ' Subtracting Location and then calling PointToScreen, which adds the client area's
            ' screen origin, turns the cursor position into a new form position offset by the
            ' press point. For example, with no border and PictureBox5 at the client's top-left, a
            ' form at (100,100), px,py of (10,5) and the cursor at (300,200) give (190,95), which
            ' becomes (290,195) on screen.
            Me.Location = MyBase.PointToScreen(New Point(MousePosition.X - Location.X - px, MousePosition.Y - Location.Y - py))
        End If
    End Sub
End Class
