' Builds the PEDIDO form's controls on construction, keeps two string fields and two Double fields
' at their starting values, and on disposal releases the component container before the base form.
Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports ThoughtWorks.QRCode.Codec
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Public NombreArchivo As String = "", NombreArchivo2 As String = ""

    Public val_tot_anticipo As Double = 0, saldo_anticipo As Double = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is still disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
