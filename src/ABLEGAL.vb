''' <summary>
''' The legal notice that the start shows while inicio loads: the program's name and version and
''' the days left of the licence. inicio's sincronizar writes its progress into its title.
''' </summary>
Public Class ABLEGAL
    Private Sub ABLEGAL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lb_1.Text = av_40 & vbCrLf & avisolegal2 & diasvigencia.ToString()
    End Sub
End Class
