Imports System.Security.Cryptography
Imports ClosedXML.Excel

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Public slary_campf As Double = 0
    Public base_salud_pension As Double = 0
    Public NombreArchivo As String = ""
    Public NombreArchivo2 As String = ""
    Public error_al_grabar As String = "N"

    Public val_tot_anticipo As Double = 0
    Public saldo_anticipo As Double = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose; on the finalizer path they may
            ' already be collected and must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in Finally, so the base form is disposed even if releasing a component
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
