Imports System.Data.SqlClient
Imports System.DateTime
Imports System.DayOfWeek
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports textboxAutoExplicativoVB
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports iTextSharp.text.pdf
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    'Variables para impresir ok

End Class
