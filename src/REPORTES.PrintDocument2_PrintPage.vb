' Prints a document whose layout is stored in database tables: each page draws header boxes and
' logos from cr_parametro, header fields from a query built from cr_parametrorep and
' cr_parametrorepdet, then a slice of detail rows, then a page label. Static counters carry the
' current row, the last row of the page and the page number between PrintPage calls. They are
' reset after the final page so the next job starts fresh. The other handlers clear memory on
' closing, toggle the chart's size and show the clock.
Option Compare Text

Imports ClosedXML
Imports ClosedXML.Excel
Imports System.IO
Imports System.Drawing.Printing
Imports iTextSharp
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports generaxml_data
Imports ThoughtWorks.QRCode

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call re-runs every query, so the header is redrawn on every page and only the detail
    ''' rows from intCurrentPage to ifile land on this page.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' Static locals survive between PrintPage calls and across print jobs; they return to
        ' their starting values only in the branch that ends the job.
        Static contpaginas As Integer = 0
        Static intCurrentPage As Integer = 0
        Dim icont As Integer
        ' ifile is the index of the last detail row for the current page. Its initializer runs
        ' only on the first call; with items_factura = 10, page one takes rows 0 to 9.
        Static ifile As Integer = Module1.items_factura - 1
        Dim fuente As String = "Arial"
        ' Paper size is read from PrintDocument1's default settings into fields that this method
        ' does not read again.
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height
        Dim formatoAlineacion As New StringFormat
        formatoAlineacion.Alignment = StringAlignment.Center '-- Centra el Texto
        ' With no document number nothing is drawn and HasMorePages stays False, so the job ends
        ' after one blank page.
        If dctotoprint > 0 Then

            '-- Captura  La Cabecera Del Documento      
            conexionppal()
            Sql.CommandText = "Select CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, FORMULARIO " & _
                            "from [cr_parametro] where FORMULARIO = '" & _
                            nameform & "IMP' AND COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                While (recSet.Read)
                    fuente = recSet.Item(8)
                    tletra1 = recSet.Item(7)
                    pFont0 = New System.Drawing.Font(fuente, tletra1, System.Drawing.FontStyle.Bold)
                    ' The element code follows a five-character prefix plus the FORMULARIO text:
                    ' Mid starts at 6 + Len(FORMULARIO), so a seven-character value means reading
                    ' from character 13. The first two trimmed characters pick the element, and
                    ' Option Compare Text makes these tests ignore case.
                    If Mid(Trim(Mid(recSet.Item(0), 6 + Len(recSet.Item(10)), 10)), 1, 2) = "F1" Then
                        TextWidht = e.Graphics.MeasureString(recSet.Item(1), pFont0).Width
                        TextHeight = e.Graphics.MeasureString(recSet.Item(1), pFont0).Height
                        R = New System.Drawing.Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                        e.Graphics.FillRectangle(System.Drawing.Brushes.LightGray, R)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, R)
                        ' F1 is a gray title box with NOMBRE centered in the LEFT, TOP, WIDTH,
                        ' HEIGHT rectangle.
                        e.Graphics.DrawString(recSet.Item(1), pFont0, System.Drawing.Brushes.Black, R, formatoAlineacion)
                    ElseIf Mid(Trim(Mid(recSet.Item(0), 6 + Len(recSet.Item(10)), 10)), 1, 2) = "D1" Then
                        ' Logos come from the company's folder under rutahelp and are skipped when
                        ' the file is missing.
                        If File.Exists(rutahelp & codempresa & "\" & "LOGO.JPG") Then
                            R = New System.Drawing.Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                            Using logo As Drawing.Image = Drawing.Image.FromFile(rutahelp & codempresa & "\" & "LOGO.JPG")
                                e.Graphics.DrawImage(logo, R)
                            End Using
                        End If
                    ElseIf Mid(Trim(Mid(recSet.Item(0), 6 + Len(recSet.Item(10)), 10)), 1, 2) = "D2" Then
                        If File.Exists(rutahelp & codempresa & "\" & "LOGO2.JPG") Then
                            R = New System.Drawing.Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                            e.Graphics.DrawImage(Drawing.Image.FromFile(rutahelp & codempresa & "\" & "LOGO2.JPG"), R)
                        End If
                    End If
                End While
            End If
            recSet.Close()

            ' The first row gives the tables text, the criteria text and the first field; each
            ' later row, in ORDER_REPORT order, appends one more field to the select list.
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT " & _
                    "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & _
                    codempresa & nameform & "IMP" & "' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & _
                    codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                ' The criteria text must accept a trailing AND, and the tables text must define
                ' alias A7, because the document filter is appended on A7.DOC_COMP.
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString & "'"
                Do While recSet.Read()
                    campos = campos & ", " & recSet.Item(3)
                Loop
            Else
                ' Without a definition the header fields are skipped, but the detail and the page
                ' label still run.
                consultaini = ""
            End If
            recSet.Close()

            If consultaini <> "" Then
                consulta = "Select " & campos & consultaini
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    ' Each configured field expands to four columns: value, layout string, format
                    ' pattern and alignment. With 8 columns, icol takes 0 and 4.
                    For icol As Integer = 0 To recSet.FieldCount - 2 Step 4
                        ' The layout string is fixed-width: left 1-3, top 5-8, width 10-12, height
                        ' 14-16, font type 18-20, size 22-23, box flag 25-26, flag 28. An example
                        ' is "050 0120 200 020 NEG 10 CC L".
                        izq = Mid(recSet.Item(icol + 1), 1, 3)
                        arr = Mid(recSet.Item(icol + 1), 5, 4)
                        ancho = Mid(recSet.Item(icol + 1), 10, 3)
                        alto = Mid(recSet.Item(icol + 1), 14, 3)
                        tipoletra = Mid(recSet.Item(icol + 1), 18, 3)
                        let1 = Mid(recSet.Item(icol + 1), 22, 2)
                        conCuadro = Mid(recSet.Item(icol + 1), 25, 2)
                        Dim Datlarg As String = Mid(recSet.Item(icol + 1), 28, 1)
                        If tipoletra = "NEG" Then
                            pFont2 = New System.Drawing.Font("Arial", let1, System.Drawing.FontStyle.Bold)
                        Else
                            pFont2 = New System.Drawing.Font("Arial", let1)
                        End If
                        TextWidht = e.Graphics.MeasureString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2).Width
                        TextHeight = e.Graphics.MeasureString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2).Height
                        ' CC draws a bordered box and lets DrawString place the text inside the
                        ' rectangle. Other fields are positioned by hand from the measured text
                        ' size.
                        If conCuadro = "CC" Then
                            R = New System.Drawing.Rectangle(izq, arr, ancho, alto)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, R)

                            If recSet.Item(icol + 3) = "xlCenter" Then
                                formatoAlineacion.Alignment = StringAlignment.Center '-- Centra el Texto
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, R, formatoAlineacion)
                            ElseIf recSet.Item(icol + 3) = "xlRight" Then
                                ' formatoAlineacion is shared and keeps its last alignment, so
                                ' each boxed branch that uses it sets Alignment first.
                                formatoAlineacion.Alignment = StringAlignment.Far '-- Alinea a la derecha
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, R, formatoAlineacion)
                            Else
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, Brushes.Black, R)
                            End If
                        Else
                            TextWidht = e.Graphics.MeasureString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2).Width
                            TextHeight = e.Graphics.MeasureString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2).Height
                            If recSet.Item(icol + 3) = "xlCenter" Then
                                ' With left 50, width 200 and text 80 wide, x = 50 + (200 - 80) /
                                ' 2 = 110. With height 20 and text 14 high, y = top + 3.
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq + ((ancho - TextWidht) / 2)), CSng(((alto - TextHeight) / 2) + arr))
                            ElseIf recSet.Item(icol + 3) = "xlRight" Then
                                ' Right alignment ends the text at the box edge: 50 + 200 - 80 =
                                ' 170.
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq + ancho - TextWidht), CSng(((alto - TextHeight) / 2) + arr))
                            ElseIf (IsNumeric(recSet.Item(icol))) And (Datlarg = "L") Then
                                Dim letra As String = Letras(recSet.Item(icol))
                                e.Graphics.DrawString(Format(letra, recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq), CSng(((alto - TextHeight) / 2) + arr))
                            Else
                                e.Graphics.DrawString(Format(recSet.Item(icol), recSet.Item(icol + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq), CSng(((alto - TextHeight) / 2) + arr))
                            End If
                        End If
                    Next icol
                End If
                recSet.Close()
            End If '-- consultaini <> ""

            '-- Captura el Detalle
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE " & _
                    "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & _
                    codempresa & nameform & "IMPDET" & "' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & _
                    codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                ' SUBDETALLE "2" doubles the step between detail rows; any other value keeps
                ' single spacing.
                If recSet.Item(4) = "2" Then
                    arr2 = 2
                Else
                    arr2 = 1
                End If

                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString & "'"
                Do While recSet.Read()
                    campos = campos & ", " & recSet.Item(3)
                Loop
            Else
                consultaini = ""
            End If
            recSet.Close()

            If consultaini <> "" Then
                consulta = "Select " & campos & consultaini
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    Dim icontR As Integer = 0
                    icont = 00
                    ' Every call reads all detail rows from the start. With items_factura = 10,
                    ' page two draws only rows 10 to 19.
                    Do While recSet.Read()
                        If icont >= intCurrentPage AndAlso icont <= ifile Then
                            For i As Integer = 0 To recSet.FieldCount - 2 Step 4
                                izq = Mid(recSet.Item(i + 1), 1, 3)
                                ' Detail layout differs from the header: top is 5-7, width 9-11,
                                ' height 13-15, font type 17-19 and size 21-22, for example "050
                                ' 012 200 020 NEG 10". icontR pushes each printed row down.
                                arr = icontR + CDbl(Mid(recSet.Item(i + 1), 5, 3))
                                ancho = Mid(recSet.Item(i + 1), 9, 3)
                                alto = Mid(recSet.Item(i + 1), 13, 3)
                                tipoletra = Mid(recSet.Item(i + 1), 17, 3)
                                let1 = Mid(recSet.Item(i + 1), 21, 2)

                                ' A font is made for every field of every row, so the previous one
                                ' is released first.
                                If pFont2 IsNot Nothing Then pFont2.Dispose()
                                If tipoletra = "NEG" Then
                                    pFont2 = New System.Drawing.Font("Arial", let1, System.Drawing.FontStyle.Bold)
                                Else
                                    pFont2 = New System.Drawing.Font("Arial", let1)
                                End If
                                TextWidht = e.Graphics.MeasureString(Format(recSet.Item(i), recSet.Item(i + 2)), pFont2).Width
                                TextHeight = e.Graphics.MeasureString(Format(recSet.Item(i), recSet.Item(i + 2)), pFont2).Height
                                If recSet.Item(i + 3) = "xlCenter" Then
                                    e.Graphics.DrawString(Format(recSet.Item(i), recSet.Item(i + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq + ((ancho - TextWidht) / 2)), CSng(((alto - TextHeight) / 2) + arr))
                                ElseIf recSet.Item(i + 3) = "xlRight" Then
                                    e.Graphics.DrawString(Format(recSet.Item(i), recSet.Item(i + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq + ancho - TextWidht), CSng(((alto - TextHeight) / 2) + arr))
                                Else
                                    e.Graphics.DrawString(Format(recSet.Item(i), recSet.Item(i + 2)), pFont2, System.Drawing.Brushes.Black, CSng(izq), CSng(((alto - TextHeight) / 2) + arr))
                                End If
                            Next
                            ' At the end of a page, intCurrentPage holds the index of the first
                            ' row not yet printed.
                            intCurrentPage = intCurrentPage + 1
                            ' The next row moves down by the height of the last field group times
                            ' arr2; height 15 with SUBDETALLE 2 gives 30.
                            icontR = icontR + (CInt(alto) * arr2)
                        End If
                        ' icont counts every row, printed or not, so after the loop it holds the
                        ' total row count.
                        icont = icont + 1
                    Loop
                End If
            End If

            recSet.Close()
            datConnection.Close()
            ' With no detail rows, icont is 0 and Math.Max keeps the total at one page.
            If contpaginas = 0 Then
                ' The total is computed only on the first page, from the row count and ifile + 1,
                ' which is items_factura. With 25 rows and items_factura = 10, 25 / 10 = 2.5 is
                ' rounded up to 3.
                pagtotal = Math.Max(Math.Ceiling(icont / (ifile + 1)), 1)
            Else
                ' Later pages keep the total computed on the first page.
                pagtotal = pagtotal

            End If
            ' The page total is already a whole number, so it is formatted with zero decimals.
            e.Graphics.DrawString("PAG " & contpaginas + 1 & " DE " & FormatNumber(pagtotal, 0), pFont2, System.Drawing.Brushes.Black, 0, 0)
            ' More rows remain while the next unprinted index is below the total; the window then
            ' moves by items_factura, so ifile 9 becomes 19.
            If intCurrentPage < icont Then
                e.HasMorePages = True
                contpaginas = contpaginas + 1
                ifile = ifile + Module1.items_factura
            Else
                ' On the last page every static returns to its starting value, so the next job
                ' starts at row 0 and page 1.
                e.HasMorePages = False
                intCurrentPage = 0
                ifile = Module1.items_factura - 1
                contpaginas = 0
                pagtotal = 1
            End If
        End If '-- dctotoprint > 0        

    End Sub

    ''' <summary>
    ''' The caption is changed before Module1.ClearMemory is called.
    ''' </summary>
    Private Sub forms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Text = "LIBERANDO MEMORIA"
        Call Module1.ClearMemory()
    End Sub
    Private Sub Chart1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.DoubleClick
        ' Double-click toggles the chart between filling the form and a lower panel as wide as
        ' DataGridView1. With a form 600 high, the panel is 350 high and its top sits at 250.
        If Chart1.Dock = DockStyle.Fill Then
            Chart1.Dock = DockStyle.None
            Chart1.Width = DataGridView1.Width
            Chart1.Height = CInt(Me.Height / 2 + 50)
            Chart1.Top = Me.Height - Chart1.Height
            Chart1.Left = 0
        Else
            Chart1.Dock = DockStyle.Fill
        End If
    End Sub

    ''' <summary>
    ''' hh gives a 12-hour clock and tt adds the culture's AM/PM designator, so 14:05:09 shows as
    ''' 02:05:09 with the afternoon designator.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Lb_2 under the buttons shows the time of day.
        Lb_2.Text = Format(Now, "hh:mm:ss tt")
    End Sub
End Class
