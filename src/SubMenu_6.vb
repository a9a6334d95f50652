''' <summary>
''' Shows a help window: on load it fills a label and text box from form_help and msg_help and
''' centers the label. Two buttons clear the text and close the window, another minimizes it, and
''' moving the mouse over PictureBox5 while mover is true drags the window.
''' </summary>
Public Class SubMenu_6
    Public numFactura As String
    Public valor As String
    Public date_birthday As Date
    Public exists As Boolean
    Dim px, py As Integer
    Dim mover As Boolean

    Private Sub CBTf11_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub CBTf9_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles LB_hlp.Click

    End Sub

    Private Sub SubMenu_6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LB_hlp.Text = form_help
        TB_hlp.Text = msg_help

        ' Integer division keeps Left whole; with a 400-pixel form and a 100-pixel label, Left
        ' becomes 200 - 50 = 150.
        LB_hlp.Left = Me.Width \ 2 - LB_hlp.Width \ 2
    End Sub

    Private Sub CBTf12_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TB_hlp.Text = ""
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        WindowState = FormWindowState.Minimized
    End Sub

    Private Sub BTN_hlp_Click(sender As Object, e As EventArgs) Handles BTN_hlp.Click
        TB_hlp.Text = ""
        Close()
    End Sub

    Private Sub PictureBox5_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseUp
        ' Releasing the button ends the drag; MouseMove ignores motion until mover is true again.
        mover = False
    End Sub

    Private Sub PictureBox5_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseMove
        If mover Then
            ' The cursor's screen position, less the form's location and the px/py offset, is
            ' mapped back through PointToScreen to give the new top-left corner.
            Me.Location = Me.PointToScreen(New Point(MousePosition.X - Me.Location.X - px, MousePosition.Y - Me.Location.Y - py))
        End If
    End Sub


End Class
