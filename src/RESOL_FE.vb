Public Class RESOL_FE
    Inherits System.Windows.Forms.Form

    Public tipo_Res As String
    Public tip_cons_sel As String

    Public Sub New()
        Throw New NotImplementedException("issue 15 (series settings): RESOL_FE")
    End Sub
End Class
