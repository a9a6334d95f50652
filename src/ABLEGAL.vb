Public Class ABLEGAL
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Throw New NotImplementedException("issue 5 (the start): ABLEGAL")
    End Sub
End Class
