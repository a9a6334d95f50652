' Holds the shared, publicly writable state of a report form: query fragments, filters, date
' ranges, layout sizes, fonts, print settings and the flags for dragging the window. The
' constructor only builds the form's designer controls. Every field is visible to the other
' partial parts of the class and to any outside caller.
Imports System.Data
Imports System.Data.SqlClient
Imports ClosedXML.Excel
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Http
Imports System.Text.Json

Partial Public Class REPORTES
    Public campos As String
    Public consulta As String
    Public consulta2 As String
    Public orderbyfin As String
    Public consultaini As String
    Public widthrepor As Integer
    Public columnaconsul As Integer
    Public formatconsul As String
    Public alignconsul As String
    Public aliasconsul As String
    Public filtro1 As String
    Public filtro2 As String
    Public tittle As String
    Public dbtittle As String
    ''' <summary>
    ''' Date fields with no initializer start at the minimum value of Date until they are assigned.
    ''' </summary>
    Public fechaini As Date
    Public fechafin As Date
    Public cfechaini As String
    Public cfechafin As String
    Public subdetalle As String
    Public saldo As Double
    Public titulo As String
    Public devuelve As String
    ''' <summary>
    ''' This is the only numeric field with a non-default initial value, and it keeps 1000 until a
    ''' caller overwrites it.
    ''' </summary>
    Public var_thousands As Integer = 1000
    Public recterm As String
    Public helpfile As String
    Public mynum As String
    Public mynum2 As String
    Public reportename As String
    Public contieneorden As String
    Public ordenprod As Integer
    Public nuevfecha As DateTime
    Public cfechainisub As String
    Public cfechafinsub As String
    Public criterian As String
    Public updateaut As String
    Public nameform As String
    Public document As String
    Public col_text_subtot As Integer
    Public fila_subtot As Integer
    Public ancho_col_subt As Integer
    Public pagtotal As Double

    '*** Contiene los datos para imprimir
    Public TextWidht, TextHeight, PictWidth, PictHeight As Integer
    Public izq, arr, ancho, alto, arr2, angulo, let1 As Integer
    Public tipoletra As String
    Public conCuadro As String
    Public codPto As String
    Public grupo_pto As String
    '**


    Public anchopapel, altopapel As Integer
    Public copias As Integer
    Public dctotoprint As Integer
    '***** Fuente del Reporte
    Public pFont As Drawing.Font
    Public pFont2 As Drawing.Font
    Public pFont0 As Drawing.Font
    '*******
    Public Col_01, Col_02, Col_03, Col_04, xx, columns_of_report As Integer
    '**** Para aceptar nuevas columnas
    Public tablaprincipal As New DataTable
    Public threat_in_iuse As String 'Aqui tengo el nombre de la tabla de insercion del reporte seleccionado
    Public name_ofthe_report As String
    Public texto5 As String
    Public texto3 As String
    Public texto4 As String
    Public combo1 As String
    '****
    Public items, col_rep As Integer

    Public exists As Boolean  'Existencia del campo uniMedEmpaque_Prod para Orden de Produccion
    Public exists2 As Boolean ' Existencia del campo CodigoProducto para Orden de Produccion

    ''' <summary>
    ''' Rectangle is a structure, so R starts as an all-zero rectangle rather than Nothing.
    ''' </summary>
    Public R As System.Drawing.Rectangle

    Public fecIn, fecFi As String
#Region "Para mover el formulario"
    ''' <summary>
    ''' These fields are private, so only code inside this class can change the window-move state.
    ''' </summary>
    Private isDragging As Boolean = False
    Private dragStart As Point
#End Region

    ''' <summary>
    ''' InitializeComponent runs first so the form's controls exist before any other code in the
    ''' instance uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
