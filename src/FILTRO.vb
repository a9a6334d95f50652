Public Class FILTRO
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Throw New NotImplementedException("issue 11 (reports): FILTRO")
    End Sub
End Class
