' Declares part of a Windows Forms form class, with a Dispose override that releases the form's
' component container, a few label and text box controls declared WithEvents, and many public
' fields that other code can set or read to pass values into and out of the form. The constructor
' builds the controls through InitializeComponent.
Imports System.Data.SqlClient
Imports CapaNegocioDatos
Imports generaxml_data
Imports System.Net.Mail
Imports System.Drawing.Drawing2D


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, and it can be Nothing
            ' when no components were added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events.
    ''' </summary>
    Friend WithEvents rLb_49 As System.Windows.Forms.Label
    Friend WithEvents TB_49 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_50 As System.Windows.Forms.Label
    Friend WithEvents TB_50 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_51 As System.Windows.Forms.Label
    Friend WithEvents TB_51 As System.Windows.Forms.TextBox
    Friend WithEvents Lb_52 As System.Windows.Forms.Label
    Friend WithEvents rLb_52 As System.Windows.Forms.Label

    Public nameform As String
    Public fromcontrl As String
    Public code_produc As String
    Public code_cliente As String
    Public titulo As String
    Public numero1 As Double
    Public numero2 As Double
    Public numero3 As Double
    Public numero4 As Double
    Public numero5 As Double
    Public numero4_IVA As Double
    Public dcto_ccial As Double
    Public filaini As Integer
    Public letras_text As Integer
    Public days_payment As Integer
    Public tipo_u As String
    Public code_final As String
    Public code_final2 As String
    Public tipoConse As String
    Public solicita_correo As String
    ''' <summary>
    ''' This field and tipo_impuesto start as an empty string, while the other string fields start
    ''' as Nothing.
    ''' </summary>
    Public code_city As String = ""
    Public nomina_par_empl As String
    Public code_cuenta_gasto As String
    Public tipo_gasto As String
    Public observ_gasto As String
    ''' <summary>
    ''' Dim makes this field Private, unlike the public fields around it.
    ''' </summary>
    Dim fila_text As Integer
    Public indexlistv As String
    Public tipo_proveed As String
    Public exists, bandera, defecto As Boolean
    Public date_birthday As Date
    Public fecha_vigencia As Date
    Public LineaLeida As String
    Public control_name As String
    Public tipo_f2 As String
    Public Activador As String
    Public tipo_impuesto As String = ""
    Public rte_fte_c, rte_iva_c, rte_ica_c, valtotal As Double
    ''' <summary>
    ''' The array starts as Nothing and must be assigned before it is indexed.
    ''' </summary>
    Public miArray() As String

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
