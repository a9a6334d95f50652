' Prints a document whose layout and content come from database tables, and handles two other form
' events. On each page the print handler draws labelled boxes and logos from cr_parametro. It then
' draws header fields and a window of detail rows, built from SQL text stored in cr_parametrorep
' and cr_parametrorepdet and filtered by dctotoprint. Static counters carry the detail paging
' state from one PrintPage call to the next and are reset after the last page. A closing handler
' runs ClearMemory, and double-clicking the chart toggles it between full-form docking and a
' bottom-left layout.
Option Compare Text
Imports System.Drawing.Printing
Imports System.IO

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per page. Every query is re-executed on each call, so the boxes, logos and header
    ''' are repeated on every page, while only the detail rows in the current window are drawn.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        ' pag is the zero-based page number, pPage the index of the next detail row to print, and
        ' uPage the last row index allowed on this page. All three keep their values between
        ' calls.
        Static pag As Integer = 0
        Static pPage As Integer = 0
        ' This initializer reads items_factura only on the first call; later jobs get the value
        ' again from the reset at the end of the method.
        Static uPage As Integer = items_factura - 1
        Dim spf As String = "Arial"
        Dim sFormat As Drawing.StringFormat
        Dim j As Integer

        ' The size is read from PrintDocument1's settings even though this handler belongs to
        ' PrintDocument2.
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height

        sFormat = New StringFormat
        ' sFormat starts centered for the F1 labels; the header loop changes its alignment later
        ' in the same call.
        sFormat.Alignment = StringAlignment.Center

        ' When there is no document number, nothing is drawn and HasMorePages keeps its default of
        ' False, so the job ends after one empty page.
        If dctotoprint > 0 Then

            conexionppal()
            Sql.CommandText = "Select CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, FORMULARIO from [cr_parametro] where FORMULARIO = '" & nameform & "IMP' AND COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                While recSet.Read = True
                    spf = recSet(8)
                    tletra1 = recSet(7)
                    pFont0 = New Font(spf, tletra1, FontStyle.Bold)
                    ' The type code is found after skipping 5 characters plus the length of
                    ' FORMULARIO. With a 7-character FORMULARIO, reading starts at character 13,
                    ' and the first two non-blank characters must be F1, D1 or D2.
                    If (Mid(Trim(Mid(recSet(0), 6 + Len(recSet(10)), 10)), 1, 2) = "F1") Then
                        TextWidht = e.Graphics.MeasureString(recSet(1), pFont0).Width
                        TextHeight = e.Graphics.MeasureString(recSet(1), pFont0).Height
                        ' The Rectangle arguments are LEFT, TOP, WIDTH, HEIGHT, taken from columns
                        ' 3, 4, 5 and 2.
                        R = New Rectangle(recSet(3), recSet(4), recSet(5), recSet(2))
                        e.Graphics.FillRectangle(Brushes.LightGray, R)
                        e.Graphics.DrawRectangle(Pens.Black, R)
                        e.Graphics.DrawString(recSet(1), pFont0, Brushes.Black, R, sFormat)
                    ElseIf (Mid(Trim(Mid(recSet(0), 6 + Len(recSet(10)), 10)), 1, 2) = "D1") Then
                        ' A missing logo file is skipped silently, and the rest of the page still
                        ' prints.
                        If (File.Exists(rutahelp & codempresa & "\LOGO.JPG")) Then
                            R = New Rectangle(recSet(3), recSet(4), recSet(5), recSet(2))
                            Using imgLogo As Drawing.Image = Drawing.Image.FromFile(rutahelp & codempresa & "\LOGO.JPG")
                                e.Graphics.DrawImage(imgLogo, R)
                            End Using
                        End If
                    ElseIf (Mid(Trim(Mid(recSet(0), 6 + Len(recSet(10)), 10)), 1, 2) = "D2") Then
                        If (File.Exists(rutahelp & codempresa & "\LOGO2.JPG")) Then
                            R = New Rectangle(recSet(3), recSet(4), recSet(5), recSet(2))
                            Using imgLogo2 As Drawing.Image = Drawing.Image.FromFile(rutahelp & codempresa & "\LOGO2.JPG")
                                e.Graphics.DrawImage(imgLogo2, R)
                            End Using
                        End If
                    End If
                End While
            End If
            recSet.Close()
            'tomar campos posteriores
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & "IMP' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet(2)
                campos = recSet(3)
                ' The first row supplies the table and criteria text. The final query is "Select "
                ' plus the fields plus this text, so TABLESREPORT and CRITERIAREPORT must form a
                ' FROM and WHERE that a table aliased A7 can extend with " AND ...".
                consultaini = " " + recSet(0) + " " + recSet(1) + " AND A7.DOC_COMP = '" + dctotoprint.ToString + "'"
                While recSet.Read = True
                    ' Every detail row adds its FIELD_REPORT, in ORDER_REPORT order, so the
                    ' query's column order follows that order.
                    campos = campos + ", " + recSet(3)
                End While
            Else
                consultaini = ""
            End If
            recSet.Close()

            If Not consultaini = "" Then
                consulta = "Select " & campos & consultaini
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    recSet.Read()
                    ' Columns come in groups of four: value, position spec, format string,
                    ' alignment. With 8 columns, i takes the values 0 and 4.
                    For i = 0 To recSet.FieldCount - 2 Step 4
                        ' The header spec uses fixed offsets. For example, "050 0120 200 020 NEG
                        ' 10 CC L" gives left 50, top 120, width 200, height 20, bold, size 10,
                        ' boxed, and flag L.
                        izq = Mid(recSet(i + 1), 1, 3)
                        arr = Mid(recSet(i + 1), 5, 4)
                        ancho = Mid(recSet(i + 1), 10, 3)
                        alto = Mid(recSet(i + 1), 14, 3)
                        tipoletra = Mid(recSet(i + 1), 18, 3)
                        let1 = Mid(recSet(i + 1), 22, 2)
                        conCuadro = Mid(recSet(i + 1), 25, 2)
                        Dim txtFormato = Mid(recSet(i + 1), 28, 1)
                        If tipoletra = "NEG" Then
                            pFont2 = New Font("Arial", let1, FontStyle.Bold)
                        Else
                            pFont2 = New Font("Arial", let1)
                        End If

                        TextWidht = e.Graphics.MeasureString(Format(recSet(i), recSet(i + 2)), pFont2).Width
                        TextHeight = e.Graphics.MeasureString(Format(recSet(i), recSet(i + 2)), pFont2).Height
                        ' With CC, a border is drawn and the text is aligned inside the rectangle
                        ' by sFormat. Any other alignment value draws the text from the
                        ' rectangle's top-left.
                        If (conCuadro = "CC") Then
                            'muestra primero el recuadro
                            R = New Rectangle(izq, arr, ancho, alto)
                            e.Graphics.DrawRectangle(Pens.Black, R)
                            If recSet(i + 3) = "xlCenter" Then
                                sFormat.Alignment = StringAlignment.Center
                                e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, R, sFormat)
                            ElseIf recSet(i + 3) = "xlRight" Then
                                sFormat.Alignment = StringAlignment.Far
                                e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, R, sFormat)
                            Else
                                e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, R)
                            End If
                        Else
                            TextWidht = e.Graphics.MeasureString(Format(recSet(i), recSet(i + 2)), pFont2).Width
                            TextHeight = e.Graphics.MeasureString(Format(recSet(i), recSet(i + 2)), pFont2).Height
                            If recSet(i + 3) = "xlCenter" Then
                                ' The text is centered by its measured size. With left 50, width
                                ' 200 and text width 80, x = 50 + 60 = 110.
                                e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, (alto - TextHeight) / 2 + arr)
                            ElseIf recSet(i + 3) = "xlRight" Then
                                e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, (alto - TextHeight) / 2 + arr)
                            Else
                                ' With flag L, a numeric value is printed as the text returned by
                                ' Letras. Only its vertical position uses the height measured from
                                ' the original value.
                                If (IsNumeric(recSet(i))) And txtFormato = "L" Then
                                    Dim cantidadNumerosLetras As String = Letras(recSet(i))
                                    e.Graphics.DrawString(Format(cantidadNumerosLetras, recSet(i + 2)), pFont2, Brushes.Black, izq, (alto - TextHeight) / 2 + arr)
                                Else
                                    e.Graphics.DrawString(Format(recSet(i), recSet(i + 2)), pFont2, Brushes.Black, izq, (alto - TextHeight) / 2 + arr)
                                End If

                            End If
                        End If
                    Next
                End If
                recSet.Close()
            End If


            'detalle
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & "IMPDET' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet(2)
                campos = recSet(3)
                ' SUBDETALLE "2" doubles the line step between detail rows; any other value gives
                ' a single step.
                If recSet(4) = "2" Then
                    arr2 = 2
                Else
                    arr2 = 1
                End If
                consultaini = " " + recSet(0) + " " + recSet(1) + " AND A7.DOC_COMP = '" + dctotoprint.ToString + "'"
                While recSet.Read = True
                    campos = campos + ", " + recSet(3)
                End While
            Else
                consultaini = ""
            End If
            recSet.Close()

            If consultaini.Equals("") = False Then
                consulta = "Select " & campos & consultaini
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    Dim y As Integer = 0
                    j = 0
                    While recSet.Read
                        ' j counts every row returned, but only rows with index pPage through
                        ' uPage are drawn. With items_factura 10, page 1 draws rows 0–9 and page 2
                        ' draws rows 10–19.
                        If j >= pPage AndAlso j <= uPage Then
                            For k = 0 To recSet.FieldCount - 2 Step 4
                                izq = Mid(recSet(k + 1), 1, 3)
                                ' y starts at 0 on every page, so the first row drawn on each page
                                ' sits at the spec's own top.
                                arr = y + Mid(recSet(k + 1), 5, 3)


                                ' The detail spec has a 3-digit top and no box or format flags.
                                ' For example, "050 010 200 015 NOR 08" gives left 50, top 10,
                                ' width 200, height 15, regular, size 8.
                                ancho = Mid(recSet(k + 1), 9, 3)
                                alto = Mid(recSet(k + 1), 13, 3)
                                tipoletra = Mid(recSet(k + 1), 17, 3)
                                let1 = Mid(recSet(k + 1), 21, 2)
                                If tipoletra = "NEG" Then
                                    pFont2 = New Font("Arial", let1, FontStyle.Bold)
                                Else
                                    pFont2 = New Font("Arial", let1)
                                End If
                                TextWidht = e.Graphics.MeasureString(Format(recSet(k), recSet(k + 2)), pFont2).Width
                                TextHeight = e.Graphics.MeasureString(Format(recSet(k), recSet(k + 2)), pFont2).Height
                                If recSet(k + 3) = "xlCenter" Then
                                    e.Graphics.DrawString(Format(recSet(k), recSet(k + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, (alto - TextHeight) / 2 + arr)
                                ElseIf recSet(k + 3) = "xlRight" Then
                                    e.Graphics.DrawString(Format(recSet(k), recSet(k + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, (alto - TextHeight) / 2 + arr)
                                Else
                                    e.Graphics.DrawString(Format(recSet(k), recSet(k + 2)), pFont2, Brushes.Black, izq, (alto - TextHeight) / 2 + arr)
                                End If
                            Next
                            pPage = pPage + 1
                            ' The step uses the height parsed from the last column group of the
                            ' row.
                            y = y + (alto * arr2)
                        End If
                        j = j + 1
                    End While
                End If
            End If
            recSet.Close()

            datConnection.Close()

            If pag = 0 Then
                ' Computed only on the first page, while uPage + 1 still equals the page size.
                ' With 25 rows and 10 per page, Ceiling(2.5) = 3, so pagtotal = 2.5 and the label
                ' shows 3. With 0 rows it shows 1.
                pagtotal = Math.Max(1, Math.Ceiling(j / (uPage + 1))) - 0.5
            Else
                pagtotal = pagtotal
            End If

            ' The page label uses whichever font was created last for a header or detail field.
            e.Graphics.DrawString("PAG " & pag + 1 & " DE " & FormatNumber(pagtotal + 0.5, 0), pFont2, Brushes.Black, 0, 0)
            'detalle
            If pPage < j Then
                ' More rows remain beyond this window, so the window moves forward by
                ' items_factura rows for the next call.
                e.HasMorePages = True
                pag = pag + 1
                uPage = uPage + items_factura
            Else
                e.HasMorePages = False
                ' After the last page, the counters return to their starting values so the next
                ' print job begins at row 0 and page 1.
                pPage = 0
                uPage = items_factura - 1
                pag = 0
                pagtotal = 1
            End If
        End If
    End Sub
    Private Sub forms_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The caption shows a message while ClearMemory runs during closing.
        Me.Text = "LIBERANDO MEMORIA"
        ClearMemory()
    End Sub

    Private Sub Chart1_DoubleClick(sender As Object, e As EventArgs) Handles Chart1.DoubleClick
        ' Each double-click switches between filling the form and an undocked layout.
        If Chart1.Dock = DockStyle.Fill Then
            Chart1.Dock = DockStyle.None
            Chart1.Width = DataGridView1.Width
            ' With a form height of 600, the chart is 350 high and its top is at 250, so it rests
            ' on the bottom edge.
            Chart1.Height = (Me.Height / 2) + 50
            Chart1.Top = Me.Height - Chart1.Height
            Chart1.Left = 0
        Else
            Chart1.Dock = DockStyle.Fill
        End If
    End Sub
End Class
