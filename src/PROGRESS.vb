' Shows a querying caption when tipoprogress is "S" at load time.
Option Compare Text

Public Class PROGRESS

    Public tipoprogress As String


    Private Sub PROGRESS_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' With Option Compare Text, a lowercase "s" matches too.
        If tipoprogress = "S" Then
            Me.Text = "...Realizando consulta..."
        End If

    End Sub

End Class
