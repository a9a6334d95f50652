' Stand-in for Microsoft.Office.Interop.Excel (Excel is not on this machine): the members that
' REPORTES.ExportarImprimir `imprimir` uses. The workbook is kept with ClosedXML; showing Excel (Visible = True)
' and each AutoFit write it to Libro<n>.xlsx in the working folder, where the user opens it.
Imports System.IO
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks()
        Private shown As Boolean

        Public Property Visible As Boolean
            Get
                Return shown
            End Get
            Set(value As Boolean)
                shown = value
                If value Then Workbooks.SaveAll()
            End Set
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly books As New List(Of Workbook)

        Public Function Add() As Workbook
            Dim book As New Workbook(Path.Combine(Environment.CurrentDirectory, "Libro" & (books.Count + 1) & ".xlsx"))
            books.Add(book)
            Return book
        End Function

        Friend Sub SaveAll()
            For Each book In books
                book.Save()
            Next
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly Book As New XLWorkbook()
        Friend ReadOnly FileName As String
        Public ReadOnly Property Worksheets As Sheets

        Friend Sub New(fileName As String)
            Me.FileName = fileName
            Book.Worksheets.Add("Hoja1")
            Worksheets = New Sheets(Me)
        End Sub

        Friend Sub Save()
            Book.SaveAs(FileName)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly owner As Workbook

        Friend Sub New(owner As Workbook)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Object) As Worksheet
            Get
                ' Only a numeric sheet index works here, since CInt is applied to it; Excel also
                ' takes a sheet name.
                Return New Worksheet(owner, owner.Book.Worksheet(CInt(index)))
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Owner As Workbook
        Friend ReadOnly Sheet As IXLWorksheet

        Friend Sub New(owner As Workbook, sheet As IXLWorksheet)
            Me.Owner = owner
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, Nothing)
            End Get
        End Property
    End Class

    ' A block of cells; Nothing as the address stands for every used cell of the sheet.
    Public Class Range
        Private ReadOnly owner As Worksheet
        Private ReadOnly address As String

        Friend Sub New(owner As Worksheet, address As String)
            Me.owner = owner
            Me.address = address
        End Sub

        Private Function Target() As IXLRange
            If address Is Nothing Then Return owner.Sheet.RangeUsed()
            Return owner.Sheet.Range(address)
        End Function

        Default Public ReadOnly Property Item(row As Object, Optional column As Object = Nothing) As Range
            Get
                If column Is Nothing Then Return New Range(owner, CStr(row))
                Return New Range(owner, owner.Sheet.Cell(CInt(row), CInt(column)).Address.ToStringRelative())
            End Get
        End Property

        Public Property Value As Object
            Get
                ' Gives the first cell's value as text; Excel gives the typed value, or an array
                ' for a block of several cells.
                Return owner.Sheet.Range(address).FirstCell().Value.ToString()
            End Get
            Set(value As Object)
                owner.Sheet.Range(address).Value = If(value Is Nothing OrElse IsDBNull(value), "", XLCellValue.FromObject(value))
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here; Excel makes the range the selection.
        ''' </summary>
        Public Sub [Select]()
        End Sub

        Public Sub Delete()
            ' Only clears the cells; Excel's Delete also shifts the neighbouring cells to close
            ' the gap.
            Dim used = Target()
            If used IsNot Nothing Then used.Clear()
        End Sub

        Public Sub AutoFit()
            ' Fits every column of the sheet, whichever range it is called on; Excel fits only the
            ' range's columns.
            owner.Sheet.Columns().AdjustToContents()
            owner.Owner.Save()
        End Sub

        Friend Function Style() As IXLStyle
            Return owner.Sheet.Range(address).Style
        End Function
    End Class

    Public Class Font
        Private ReadOnly owner As Range

        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub

        Public WriteOnly Property FontStyle As String
            Set(value As String)
                ' Only bold is read from the style name; Excel also applies italic, as in "Bold
                ' Italic".
                owner.Style().Font.Bold = value.IndexOf("Bold", StringComparison.OrdinalIgnoreCase) >= 0
            End Set
        End Property

        Public WriteOnly Property Size As Double
            Set(value As Double)
                owner.Style().Font.FontSize = value
            End Set
        End Property
    End Class
End Namespace
