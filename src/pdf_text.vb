' Builds one iTextSharp table cell in Helvetica at the given size, bold for "NEG", with its
' alignment picked from Excel-style names; Option Compare Text makes these string tests
' case-insensitive.
Option Compare Text

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class pdf_text
    Public Shared Function CreateCenterAlignedCell(ByVal text As String, ByVal size_letra As Integer, ByVal tipletr As String, ByVal Align As String, ByVal decimal_n As String) As PdfPCell

        Dim cell As PdfPCell
        Dim Fuente As iTextSharp.text.Font

        If tipletr = "NEG" Then
            Fuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, size_letra)
        Else
            Fuente = FontFactory.GetFont(FontFactory.HELVETICA, size_letra)
        End If

        If Align = "xlCenter" Then
            cell = New PdfPCell(New Phrase(text, Fuente))
            cell.HorizontalAlignment = Element.ALIGN_CENTER
        ElseIf Align = "xlRight" Then

            ' Only right-aligned numeric text is reformatted, for example "1234.5" with decimal_n
            ' "2" gives "1,234.50" under comma grouping; a non-numeric decimal_n makes CInt throw.
            If IsNumeric(text) Then text = FormatNumber(text, CInt(decimal_n))

            cell = New PdfPCell(New Phrase(text, Fuente))
            cell.HorizontalAlignment = Element.ALIGN_RIGHT
        Else
            ' Any other Align value, Nothing included, falls back to left.
            cell = New PdfPCell(New Phrase(text, Fuente))
            cell.HorizontalAlignment = Element.ALIGN_LEFT
        End If

        Return cell

    End Function

End Class
