Public Class AI
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Throw New NotImplementedException("issue 16 (AI assistant): AI")
    End Sub
End Class
