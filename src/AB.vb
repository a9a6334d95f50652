Public Class AB
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Throw New NotImplementedException("issue 5 (the start): AB")
    End Sub
End Class
