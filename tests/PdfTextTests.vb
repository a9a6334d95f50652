Imports iTextSharp.text

' pdf_text.CreateCenterAlignedCell: the cell that the invoice PDF puts each layout field in.
Public Class PdfTextTests
    ''' <summary>
    ''' Phrase.Content joins the text of the phrase's chunks.
    ''' </summary>
    Private Shared Function Texto(cell As iTextSharp.text.pdf.PdfPCell) As String
        Return cell.Phrase.Content
    End Function

    <Fact>
    Public Sub RightAlignedNumbersAreFormattedWithTheirDecimals()
        ' NEG asks for bold, XLRIGHT for right alignment and "2" for two decimals; only
        ' right-aligned text is formatted as a number.
        Dim cell = pdf_text.CreateCenterAlignedCell("1234.5", 8, "NEG", "XLRIGHT", "2")
        Assert.Equal(Element.ALIGN_RIGHT, cell.HorizontalAlignment)
        ' 1234.5 with two decimals comes out as 1,234.50 under an English culture.
        Assert.Equal(FormatNumber(1234.5, 2), Texto(cell))
        Assert.Equal("Helvetica-Bold", cell.Phrase.Font.BaseFont.PostscriptFontName)
    End Sub

    <Fact>
    Public Sub OtherAlignmentsKeepTheTextAsItIs()
        Dim centrada = pdf_text.CreateCenterAlignedCell("1234.5", 8, "", "xlCenter", "2")
        Assert.Equal(Element.ALIGN_CENTER, centrada.HorizontalAlignment)
        Assert.Equal("1234.5", Texto(centrada))
        ' An empty alignment falls back to left, and "x" as decimals does no harm to text that is
        ' not right-aligned.
        Dim izquierda = pdf_text.CreateCenterAlignedCell("TOTAL", 8, "", "", "x")
        Assert.Equal(Element.ALIGN_LEFT, izquierda.HorizontalAlignment)
        Assert.Equal("Helvetica", izquierda.Phrase.Font.BaseFont.PostscriptFontName)
    End Sub
End Class
