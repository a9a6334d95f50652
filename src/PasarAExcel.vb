''' <summary>
''' Asks a yes-or-no question and stores the answer in PasarExcel before closing itself. The yes
''' button or a bare S key sets True, and the no button or a bare N key sets False; Shift+S does not
''' match because KeyData includes modifiers. Closing the form any other way leaves the previous
''' value unchanged. On load, the caption, label and button texts come from av_197 to av_200, and
''' focus starts on the yes button, which gets a colour while focused.
''' </summary>
Public Class PasarAExcel
    Private Sub BtnYes_Click(sender As Object, e As EventArgs) Handles BtnYes.Click
        PasarExcel = True
        Me.Close()
    End Sub

    Private Sub BtnNo_Click(sender As Object, e As EventArgs) Handles BtnNo.Click
        PasarExcel = False
        Me.Close()
    End Sub

    Private Sub PasarAExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LbExcel.Text = av_197
        Me.Text = av_198
        BtnYes.Text = av_199
        BtnNo.Text = av_200
        BtnYes.Focus()
    End Sub

    Private Sub BtnYes_GotFocus(sender As Object, e As EventArgs) Handles BtnYes.GotFocus
        BtnYes.BackColor = Color.Orange
    End Sub

    Private Sub BtnYes_LostFocus(sender As Object, e As EventArgs) Handles BtnYes.LostFocus
        BtnYes.BackColor = Color.Transparent
    End Sub

    Private Sub BtnNo_GotFocus(sender As Object, e As EventArgs) Handles BtnNo.GotFocus
        BtnNo.BackColor = Color.LightGray
    End Sub

    Private Sub BtnNo_LostFocus(sender As Object, e As EventArgs) Handles BtnNo.LostFocus
        BtnNo.BackColor = Color.Transparent
    End Sub

    Private Sub PasarAExcel_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.S Then
            PasarExcel = True
            Me.Close()
        ElseIf e.KeyData = Keys.N Then
            PasarExcel = False
            Me.Close()
        End If
    End Sub
End Class
