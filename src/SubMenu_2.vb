' Shows a launcher menu whose buttons open document windows. At load, its labels, tooltips and
' enabled states come from global text values, the permisos string, T_e and two local-mode flags.
' Clicks and Alt+digit shortcuts both go through the mostrar methods. These reuse the shared
' PEDIDO form by switching its nameform mode and title, or open AGENDA or PLACA, and then close
' this menu. Each shortcut checks its button's Enabled state, so the load-time permission rules
' also gate the keyboard. Option Compare Text makes this file's = and <> string tests, such as the
' nameform and T_e checks, ignore case.
Option Compare Text
Public Class SubMenu_2

    ''' <summary>
    ''' Handles both Load and Resize, so RoundShape is called with 20 when the form loads and again
    ''' after every size change.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize, MyBase.Load
        RoundShape(Me, 20)
    End Sub
    Private Sub inicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lb_T.Text = aviso39

        CBTf4.Text = av_4
        ' T_e of "2" or "02" relabels the request button with av_155, and the click and shortcut
        ' handlers then open AGENDA instead of the order mode of PEDIDO.
        If T_e = "2" Or T_e = "02" Then
            CBTf21.Text = av_155
        Else
            CBTf21.Text = av_26
        End If

        CBTf5.Text = av_5
        CBTf6.Text = av_22
        CBTf7.Text = "PLACAS"
        CBTf8.Text = "NOTAS DÉBITO ELECTRÓNICAS"

        CBTf4.BackgroundImage = My.Resources.Control10100
        CBTf21.BackgroundImage = My.Resources.Control10100
        CBTf5.BackgroundImage = My.Resources.Control10100
        CBTf6.BackgroundImage = My.Resources.Control10100
        CBTf7.BackgroundImage = My.Resources.Control10100
        CBTf8.BackgroundImage = My.Resources.Control10100

        'PEDIDO
        If InStr(1, permisos, "20S", CompareMethod.Text) > 0 Then
            ' InStr returns 0 when the code is absent, so the button is enabled only if "20S"
            ' appears anywhere in permisos, case ignored; for example "10S20S" enables it.
            CBTf21.Enabled = True
        Else
            CBTf21.Enabled = False
        End If
        If InStr(1, permisos, "10S", CompareMethod.Text) > 0 Then
            ' The "10S" permission enables the invoice button, and PLACAS is made visible only
            ' when T_e is also "08"; in every other case it is hidden.
            CBTf4.Enabled = True
            If T_e = "08" Then
                CBTf7.Visible = True
                CBTf7.Enabled = True
            Else
                CBTf7.Visible = False
            End If
        Else
            CBTf4.Enabled = False
            CBTf7.Visible = False
        End If

        'NC Y NDE

        If InStr(1, permisos, "24S", CompareMethod.Text) > 0 Then
            ' Credit notes and debit notes share the "24S" permission, so both buttons are enabled
            ' or disabled together here.
            CBTf5.Enabled = True
            CBTf8.Enabled = True
        Else
            CBTf5.Enabled = False
            CBTf8.Enabled = False
        End If

        ToolTip1.SetToolTip(CBTf21, av_31)
        ToolTip1.SetToolTip(CBTf4, av_32)
        ToolTip1.SetToolTip(CBTf5, av_33)
        ToolTip1.SetToolTip(CBTf6, av_34)
        ToolTip1.SetToolTip(CBTf7, "ALT + 7 PARA LAS PLACAS")

        ' Runs after the permission checks so it overrides them: with both flags set to "S", every
        ' button except the invoice one is disabled, whatever permisos holds.
        If ing_solo_local = "S" And hab_server_local = "S" Then
            CBTf21.Enabled = False
            CBTf5.Enabled = False
            CBTf6.Enabled = False
            CBTf7.Enabled = False
            CBTf8.Enabled = False
        End If
    End Sub
    Private Sub inicio_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Every key press is suppressed, including keys that match no shortcut.
        e.SuppressKeyPress = True
        Dim key As Keys = e.KeyData

        ' Each Keys value below is a digit combined with Alt. LButton, ShiftKey and Space add up
        ' to 1+16+32=49, the code of D1, so this test is Alt+1. RButton gives D2, LButton+RButton
        ' gives D3, MButton gives D4, all three mouse flags give D7 and Back gives D8. The Return
        ' after each match keeps one key press from opening two windows.
        If key = (Keys.LButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf21.Enabled = True Then
            If T_e = "2" Or T_e = "02" Then
                mostrarAgend()
            Else
                mostrarPed()
            End If
            Return
        End If


        If key = (Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf4.Enabled = True Then
            mostrarFact()
            Me.Close()
            Return
        End If
        If key = (Keys.LButton Or Keys.RButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf5.Enabled = True Then
            mostrarNc()
            Me.Close()
            Return
        End If
        If key = (Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf6.Enabled = True Then
            mostrarCruce_cl()
            Me.Close()
            Return
        End If

        If key = (Keys.LButton Or Keys.RButton Or Keys.MButton Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf7.Enabled = True Then
            mostrar_placa()
            Me.Close()
            Return
        End If


        If key = (Keys.Back Or Keys.ShiftKey Or Keys.Space Or Keys.Alt) And CBTf8.Enabled = True Then
            mostrarNde()
            Me.Close()
            Return
        End If

        ' Alt+Q closes the menu without opening anything.
        If key = (Keys.Q Or Keys.Alt) Then
            Me.Close()
        End If
    End Sub

    Private Sub CBTf4_Click(sender As Object, e As EventArgs) Handles CBTf4.Click
        mostrarFact()
        Me.Close()
    End Sub
    Private Sub CBTf21_Click(sender As Object, e As EventArgs) Handles CBTf21.Click
        If T_e = "2" Or T_e = "02" Then
            mostrarAgend()
        Else
            mostrarPed()
        End If
        Me.Close()
    End Sub

    Private Sub CBTf5_Click(sender As Object, e As EventArgs) Handles CBTf5.Click
        mostrarNc()
        Me.Close()
    End Sub
    Private Sub CBTf8_Click(sender As Object, e As EventArgs) Handles CBTf8.Click
        mostrarNde()
        Me.Close()
    End Sub
    Private Sub mostrarFact()
        ' PEDIDO hosts several document modes. In another mode it is closed, then retitled with
        ' the button text and company and shown in invoice mode. In the same mode it only receives
        ' focus, so it is not closed.
        If PEDIDO.nameform <> "FACTURA" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf4.Text & "  " & empresa
            PEDIDO.nameform = "FACTURA"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarPed()
        ' Same mode switch as mostrarFact, for the order mode.
        If PEDIDO.nameform <> "PEDIDO" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf21.Text & "  " & empresa
            PEDIDO.nameform = "PEDIDO"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarNc()
        ' Same mode switch as mostrarFact, for the credit note mode.
        If PEDIDO.nameform <> "NC" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf5.Text & "  " & empresa
            PEDIDO.nameform = "NC"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarNde()
        ' Same mode switch as mostrarFact, for the debit note mode.
        If PEDIDO.nameform <> "NDE" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf8.Text & "  " & empresa
            PEDIDO.nameform = "NDE"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub mostrarAgend()
        ' An activado value of "SI" is treated as an agenda already open, which is focused and
        ' maximized if minimized; otherwise it is titled and shown. If CBTf21 is hidden, neither
        ' branch runs and only the menu closes.
        If AGENDA.activado = "SI" And CBTf21.Visible = True Then
            AGENDA.Focus()
            If AGENDA.WindowState = FormWindowState.Minimized Then
                AGENDA.WindowState = FormWindowState.Maximized
            End If
        ElseIf CBTf21.Visible = True Then
            AGENDA.Text = av_155 & "  " & empresa
            AGENDA.Show()
        End If
        Me.Close()
    End Sub


    Private Sub mostrarCruce_cl()
        ' Same mode switch as mostrarFact, for the CRUCE_CL mode of PEDIDO.
        If PEDIDO.nameform <> "CRUCE_CL" Then
            PEDIDO.Close()
            PEDIDO.Text = CBTf6.Text & "  " & empresa
            PEDIDO.nameform = "CRUCE_CL"
            PEDIDO.Show()
        Else
            PEDIDO.Focus()
        End If
        Me.Close()
    End Sub

    Private Sub mostrar_placa()
        ' Uses the same mode check as the PEDIDO methods, but on the separate PLACA form.
        If PLACA.nameform <> "PLACA" Then
            PLACA.Close()
            PLACA.Text = CBTf7.Text & "  " & empresa
            PLACA.nameform = "PLACA"
            PLACA.Show()
        Else
            PLACA.Focus()
        End If
        Me.Close()
    End Sub
    Private Sub CBTf5_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf5.MouseMove
        ' Hover, leave and press swap the button image; Control10100 is the resting image set at
        ' load. MouseMove sets the hover image again on each movement, so the pressed image lasts
        ' only until the pointer moves.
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
    Private Sub CBTf4_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf4.MouseMove
        CBTf4.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf4_MouseLeave(sender As Object, e As EventArgs) Handles CBTf4.MouseLeave
        CBTf4.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf4_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf4.MouseDown
        CBTf4.BackgroundImage = My.Resources.Control4
    End Sub
    Private Sub CBTf21_MouseMove(sender As Object, e As MouseEventArgs) Handles CBTf21.MouseMove
        CBTf21.BackgroundImage = My.Resources.Control1010
    End Sub
    Private Sub CBTf21_MouseLeave(sender As Object, e As EventArgs) Handles CBTf21.MouseLeave
        CBTf21.BackgroundImage = My.Resources.Control10100
    End Sub
    Private Sub CBTf21_MouseDown(sender As Object, e As MouseEventArgs) Handles CBTf21.MouseDown
        CBTf21.BackgroundImage = My.Resources.Control4
    End Sub

    Private Sub CBTf6_Click(sender As Object, e As EventArgs) Handles CBTf6.Click
        ' No Me.Close is needed here, since mostrarCruce_cl closes the menu itself.
        Call mostrarCruce_cl()
    End Sub

    Private Sub CBTf7_Click(sender As Object, e As EventArgs) Handles CBTf7.Click
        ' mostrar_placa closes the menu itself.
        mostrar_placa()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Minimizes the form rather than closing it.
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' px and py hold where the press landed inside PictureBox5, and mover is true only between its
    ''' MouseDown and MouseUp, so dragging that picture moves the form.
    ''' </summary>
    Dim px As Integer, py As Integer, mover As Boolean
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
            ' The pointer's screen position minus Location and the press offset gives a client
            ' point that PointToScreen converts back to screen coordinates. For example, with
            ' Location.X 100, px 10 and the pointer at screen X 150, the point is 40. The form's
            ' new X is then 40 plus the screen X of its client area.
            Me.Location = Me.PointToScreen(New Point(MousePosition.X - Me.Location.X - px, MousePosition.Y - Me.Location.Y - py))
        End If
    End Sub
End Class
