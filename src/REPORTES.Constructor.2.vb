' Part of the REPORTES form: the constructor builds the form's designer-defined controls, and
' Dispose releases the components container before the base form's own cleanup.
Imports CalvaTo.ClassNumerosLetras
Imports CalvaTo.clstextboxAutoExplicativoVB
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO.StringReader
Imports System.Drawing.BufferedGraphicsManager
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports System.Drawing.Drawing2D
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports AutoExplicativo
Imports System.Drawing.Imaging
Imports EComprobUTE


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent runs first so the form's controls exist before any other code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The check skips a Nothing container, and managed components are released only when
            ' disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base cleanup sits in Finally so it still runs if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

End Class
