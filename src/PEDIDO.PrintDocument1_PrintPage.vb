Option Compare Text

Imports System.IO
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Net.Mail
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.Json
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders one printed page from layout definitions stored in the database. It draws fixed
    ''' graphics from cr_parametro, then a header, a detail and a footer section. Each section is
    ''' built as a SQL query from cr_parametrorep rows and drawn field by field. The handler runs
    ''' once per page and uses e.HasMorePages to say whether another page follows.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' These Static counters keep their values between PrintPage calls, so they carry the
        ' paging position from one page to the next. They are reset only when the last page is
        ' printed.
        Static pag As Integer = 0
        Static pageprint As Integer = 0
        ' The initializer runs on the first call only. After that, fin_pag moves forward by
        ' items_factura per page and is restored on the last page. It is the highest detail slot,
        ' counted from zero, that fits on the current page. With items_factura = 10, the first
        ' page takes slots 0 to 9.
        Static fin_pag As Integer = items_factura - 1
        Dim item As Integer
        ' pasdat counts the sub-lines printed on this page. It is added to the row index, so
        ' sub-lines take up slots in the page window.
        Dim pasdat As Integer = 0
        ' contadorItems is set back to 0 at the end of every page, so this loop leaves it equal to
        ' the number of rows in rLbx_2. That count decides whether paginated totals may print on a
        ' one-page document.
        For i = 1 To rLbx_2.Items.Count
            contadorItems += 1
        Next
        Dim datos_pl As String
        datos_pl = "Arial"
        ' The paper size is read from the default page settings, in hundredths of an inch, and
        ' kept in shared fields.
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height

        ' One StringFormat is shared by all boxed fields. Its Alignment is set just before each
        ' centered or right-aligned draw, so each branch sets it again rather than relying on the
        ' previous value.
        Dim formatoCentrado As New StringFormat
        formatoCentrado.Alignment = StringAlignment.Center

        ' Every page closes the shared connection at its end, so it is reopened here when a later
        ' page starts.
        If datConnection.State = ConnectionState.Closed Then
            conexionppal()
        End If

        ' Option Compare Text makes the caption test case-insensitive. In cheque mode "CHEQUE" is
        ' inserted into the header and detail layout names, so nameform PAGO looks up
        ' PAGOCHEQUEIMP instead of PAGOIMP.
        If rChB_1.Checked And rChB_1.Text = "Imprimir Cheque" Then
            impr_cheq = "CHEQUE"
        Else
            impr_cheq = ""
        End If

        ' When the eighth character of ParametrosAndroid is "1" and the form is FACTURA, the
        ' layout name gets "_" plus the CB_39 text, so each consecutive type can have its own
        ' layout. If the string is shorter, Mid returns an empty string and the plain name is
        ' used.
        If Mid(ParametrosAndroid, 8, 1) = "1" And nameform = "FACTURA" Then
            Sql.CommandText = "Select CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, FORMULARIO from [cr_parametro] where FORMULARIO = '" & nameform & impr_cheq & "IMP_" & CB_39.Text & "' AND COMPANY = '" & codempresa & "'"
        Else
            Sql.CommandText = "Select CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, FORMULARIO from [cr_parametro] where FORMULARIO = '" & nameform & impr_cheq & "IMP' AND COMPANY = '" & codempresa & "'"
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        ' Fixed elements come next. Each cr_parametro row gives a caption, a rectangle and a font,
        ' and the code that follows the form name inside CONTROL picks how the element is drawn.
        If recSet.HasRows Then
            Do While recSet.Read
                ' The font family and size come from TIPFONT and TAMLETRA, and every fixed element
                ' is drawn bold.
                datos_pl = recSet.Item(8)
                tletra1 = recSet.Item(7)

                pFont0 = New Font(datos_pl, tletra1, FontStyle.Bold)
                ' The control code is read after skipping the first five characters plus the
                ' length of FORMULARIO. "F1" draws a gray filled, black-outlined box with its
                ' caption centered. "D1" and "D2" draw the company logos. Any other code draws
                ' nothing.
                If Mid(Trim(Mid(recSet.Item(0), (6 + Len(recSet.Item(10))), 10)), 1, 2) = "F1" Then
                    TextWidht = (e.Graphics.MeasureString(recSet.Item(1), pFont0)).Width
                    TextHeight = (e.Graphics.MeasureString(recSet.Item(1), pFont0)).Height
                    ' The Rectangle is built as LEFT, TOP, WIDTH, HEIGHT, which is why the columns
                    ' are taken out of their query order.
                    R = New Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                    e.Graphics.FillRectangle(Brushes.LightGray, R)
                    e.Graphics.DrawRectangle(Pens.Black, R)
                    e.Graphics.DrawString(recSet.Item(1), pFont0, Brushes.Black, R, formatoCentrado)
                ElseIf Mid(Trim(Mid(recSet.Item(0), (6 + Len(recSet.Item(10))), 10)), 1, 2) = "D1" Then
                    ' Logos are looked up in the company's folder under rutahelp and are skipped
                    ' silently when the file is missing. Using disposes the image after drawing,
                    ' so Image.FromFile does not keep the file locked.
                    If System.IO.File.Exists(rutahelp & codempresa & "\" & "LOGO.JPG") Then
                        R = New Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                        Using predeterminado As Image = Image.FromFile(rutahelp & codempresa & "\" & "LOGO.JPG")
                            e.Graphics.DrawImage(predeterminado, R)
                        End Using
                    End If
                ElseIf Mid(Trim(Mid(recSet.Item(0), (6 + Len(recSet.Item(10))), 10)), 1, 2) = "D2" Then
                    If System.IO.File.Exists(rutahelp & codempresa & "\" & "LOGO2.png") Then
                        R = New Rectangle(recSet.Item(3), recSet.Item(4), recSet.Item(5), recSet.Item(2))
                        Using predeterminado As Image = Image.FromFile(rutahelp & codempresa & "\" & "LOGO2.png")
                            e.Graphics.DrawImage(predeterminado, R)
                        End Using
                    End If
                End If
            Loop
        End If
        recSet.Close()

        ' Header section. The first definition row supplies the table and criteria text, the ORDER
        ' BY text and the first field. Each row, in ORDER_REPORT order, adds one field to the
        ' select list.
        If Mid(ParametrosAndroid, 8, 1) = "1" And nameform = "FACTURA" Then
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & impr_cheq & "IMP_" & CB_39.Text & "' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        Else
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & impr_cheq & "IMP' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            ' The document filter always includes dctotoprint. FACTURA and NUEVO_GASTO also match
            ' TIP_CONS against CB_39, and IsNull makes a missing type compare as an empty string.
            If nameform = "FACTURA" Or nameform = "NUEVO_GASTO" Then
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "' AND IsNull(A7.[TIP_CONS],'') = '" & CB_39.Text & "'"
            Else
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "'"
            End If
            ' This jump and the labels below form a loop. It reads the next definition row and,
            ' while one exists, appends its field before reading again.
            GoTo finmarca
marca:      campos = campos & ", " & recSet.Item(3)
finmarca:
            If recSet.Read() Then GoTo marca
        End If
        recSet.Close()

        ' The header data query runs only when consultaini holds text.
        If consultaini <> "" Then
            consulta = "Select " & campos & consultaini & orderbyfin
            Sql.CommandText = consulta
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then

                ' Only the first row of the header result is printed.
                recSet.Read()

                ' Fields come in groups of four: the value, a fixed-width layout code, a Format
                ' pattern and an alignment name. k steps by four and stops at FieldCount - 2, so
                ' an incomplete trailing group is never read.
                For k = 0 To recSet.FieldCount - 2 Step 4
                    ' Header layout codes are read by character position and converted implicitly
                    ' to numbers: left 1-3, top 5-8, width 10-12, height 14-16, style 18-20, size
                    ' 22-23, box 25-26, paginated flag 27 and data kind 28. For example, "050 0120
                    ' 200 020 NEG 10 CC" gives a black box at left 50, top 120, 200 wide by 20
                    ' high, in bold Arial 10.
                    izq = Mid(recSet.Item(k + 1), 1, 3)
                    arr = Mid(recSet.Item(k + 1), 5, 4)
                    ancho = Mid(recSet.Item(k + 1), 10, 3)
                    alto = Mid(recSet.Item(k + 1), 14, 3)
                    tipoletra = Mid(recSet.Item(k + 1), 18, 3)
                    let1 = Mid(recSet.Item(k + 1), 22, 2)
                    conCuadro = Mid(recSet.Item(k + 1), 25, 2)
                    TotalPaginado = Mid(recSet.Item(k + 1), 27, 1)
                    ' Mid returns an empty string when the code is shorter than 28 characters.
                    ' That leaves tipodato empty and sends centered fields down the ordinary path.
                    Dim tipodato As String = Mid(recSet.Item(k + 1), 28, 1)

                    ' A style of "NEG" gives bold Arial. Any other value gives regular Arial in
                    ' the size taken from the code.
                    If tipoletra = "NEG" Then
                        pFont2 = New Font("Arial", let1, FontStyle.Bold)
                    Else
                        pFont2 = New Font("Arial", let1)
                    End If

                    ' The measured size of the formatted value drives the manual centering and
                    ' right alignment used for unboxed fields.
                    TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Width
                    TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Height

                    ' "CC" draws a black outline and fits the text inside the rectangle. "CB"
                    ' draws the same rectangle with a white pen, so only the text shows on white
                    ' paper. The alignment names "xlCenter" and "xlRight" choose centered or far
                    ' alignment. Any other name draws left-aligned with no StringFormat.
                    If conCuadro = "CC" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.Black, R)
                        If recSet.Item(k + 3) = "xlCenter" Then
                            formatoCentrado.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        ElseIf recSet.Item(k + 3) = "xlRight" Then
                            formatoCentrado.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        Else
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R)
                        End If
                    ElseIf conCuadro = "CB" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.White, R)
                        If recSet.Item(k + 3) = "xlCenter" Then
                            formatoCentrado.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        ElseIf recSet.Item(k + 3) = "xlRight" Then
                            formatoCentrado.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        Else
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R)
                        End If
                    ElseIf TotalPaginado = "P" Then
                        ' Fields flagged "P" print only on the last page, or when the list holds
                        ' no more rows than one page takes. pagtotal stores the page count minus
                        ' 0.5, so adding 0.5 and formatting with no decimals yields the count.
                        If pag + 1 = FormatNumber(pagtotal + 0.5, 0) Or contadorItems <= items_factura Then
                            TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Width
                            TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Height
                            ' A centered field whose data kind is "2" to "5" prints only when
                            ' text_pie_fact equals that digit. The setting therefore picks one of
                            ' several alternative texts placed in the same spot. A centered field
                            ' with any other non-empty kind prints nothing.
                            If recSet.Item(k + 3) = "xlCenter" And tipodato <> "" Then
                                If tipodato = "2" And text_pie_fact = 2 Then
                                    ' Centering is computed by hand. With left 50, width 200 and
                                    ' text 80 wide, x = 50 + (200 - 80) / 2 = 110. The text height
                                    ' is centered inside the box height the same way.
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                ElseIf tipodato = "3" And text_pie_fact = 3 Then
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                ElseIf tipodato = "4" And text_pie_fact = 4 Then
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                ElseIf tipodato = "5" And text_pie_fact = 5 Then
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                End If
                            Else
                                If recSet.Item(k + 3) = "xlCenter" Then
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                ElseIf recSet.Item(k + 3) = "xlRight" Then
                                    ' Right alignment places the end of the text at left + width.
                                    ' For example, left 50, width 200 and text 80 wide give x =
                                    ' 170.
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + ancho) - TextWidht, ((alto - TextHeight) / 2) + arr)
                                ElseIf IsNumeric(recSet.Item(k)) And tipodato = "L" Then
                                    ' Data kind "L" prints a numeric value in words through
                                    ' Letras, with " pesos M/L" appended. FormatNumber with 0
                                    ' decimals rounds first, so 1234.6 is written as 1235. The
                                    ' field's Format pattern is then applied to the words.
                                    Dim cant_letras As String = Letras(Math.Floor(CDbl(FormatNumber(recSet.Item(k), 0)))) & " pesos M/L"
                                    e.Graphics.DrawString(Format(cant_letras, recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                                Else
                                    e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                                End If
                            End If
                        End If
                    Else
                        ' Fields with no box and no "P" flag print on every page, using the same
                        ' alignment rules.
                        TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Width
                        TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Height
                        If recSet.Item(k + 3) = "xlCenter" And tipodato <> "" Then
                            If tipodato = "2" And text_pie_fact = 2 Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                            ElseIf tipodato = "3" And text_pie_fact = 3 Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                            ElseIf tipodato = "4" And text_pie_fact = 4 Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                            ElseIf tipodato = "5" And text_pie_fact = 5 Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                            End If
                        Else
                            If recSet.Item(k + 3) = "xlCenter" Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                            ElseIf recSet.Item(k + 3) = "xlRight" Then
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + ancho) - TextWidht, ((alto - TextHeight) / 2) + arr)
                            ElseIf IsNumeric(recSet.Item(k)) And tipodato = "L" Then
                                Dim cant_letras As String = Letras(Math.Floor(CDbl(FormatNumber(recSet.Item(k), 0)))) & " pesos M/L"
                                e.Graphics.DrawString(Format(cant_letras, recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                            Else
                                e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                            End If
                        End If
                    End If
                Next
            End If
            recSet.Close()
        End If

        'Detalle de la Factura
        If codempresa = "CR474" Or codempresa = "CR352" Then
            ' For these two company codes the detail uses the IMPDET layout without the CB_39
            ' suffix. It adds a "ZB" white box and wraps over-wide text. Other companies use the
            ' branch further down.
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & impr_cheq & "IMPDET' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                ' SUBDETALLE "2" doubles the vertical step between detail rows. Any other value
                ' keeps a step of one row height.
                If recSet.Item(4) = "2" Then
                    arr2 = 2
                Else
                    arr2 = 1
                End If

                If nameform = "FACTURA" Or nameform = "NUEVO_GASTO" Then
                    consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "' AND IsNull(A7.[TIP_CONS],'') = '" & CB_39.Text & "'"
                Else
                    consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "'"
                End If

                GoTo finmarca1
marca1:         campos = campos & ", " & recSet.Item(3)
finmarca1:
                If recSet.Read() Then GoTo marca1
            Else
                ' Clearing consultaini when no detail definition exists keeps the detail query
                ' from running with text left over from the header.
                consultaini = ""
            End If
            recSet.Close()

            If consultaini <> "" Then
                consulta = "Select " & campos & consultaini & orderbyfin
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Dim detalle As String

                If recSet.HasRows Then
                    ' arr33 is the running vertical offset of the next printed row from the first
                    ' one on this page. It starts at zero on every page.
                    Dim arr33 As Integer = 0
                    ' item counts every result row read, printed or not. It is also the row total
                    ' used for the page count and the more-pages test.
                    item = 0
                    detalle = 0
                    Do While recSet.Read
                        ' A row prints only when its slot lies between pageprint and fin_pag; the
                        ' slot is item plus the sub-lines printed so far. With 10 rows per page
                        ' and no sub-lines, page one prints rows 0 to 9 and page two prints rows
                        ' 10 to 19.
                        If item + pasdat >= pageprint And item + pasdat <= fin_pag Then

                            For j = 0 To recSet.FieldCount - 2 Step 4
                                ' Detail layout codes are shorter than header ones: left 1-3, top
                                ' 5-7, width 9-11, height 13-15, style 17-19, size 21-22 and box
                                ' 24-25. The top is added to arr33, so each row sits below the
                                ' previous one.
                                izq = Mid(recSet.Item(j + 1), 1, 3)
                                arr = arr33 + Mid(recSet.Item(j + 1), 5, 3)
                                ancho = Mid(recSet.Item(j + 1), 9, 3)
                                alto = Mid(recSet.Item(j + 1), 13, 3)
                                tipoletra = Mid(recSet.Item(j + 1), 17, 3)
                                let1 = Mid(recSet.Item(j + 1), 21, 2)
                                conCuadro = Mid(recSet.Item(j + 1), 24, 2)
                                ' The previous font is disposed before this field's font replaces
                                ' it.
                                If pFont2 IsNot Nothing Then pFont2.Dispose()
                                If tipoletra = "NEG" Then
                                    pFont2 = New Font("Arial", let1, FontStyle.Bold)
                                Else
                                    pFont2 = New Font("Arial", let1)
                                End If

                                TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2)).Width
                                TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2)).Height

                                If conCuadro = "CC" Then
                                    R = New Rectangle(izq, arr, ancho, alto)
                                    e.Graphics.DrawRectangle(Pens.Black, R)
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        formatoCentrado.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        formatoCentrado.Alignment = StringAlignment.Far
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R)
                                    End If
                                ElseIf conCuadro = "ZB" Then
                                    ' "ZB" draws a white-outlined rectangle and fits the text
                                    ' inside it, aligned the same way as "CC".
                                    R = New Rectangle(izq, arr, ancho, alto)
                                    e.Graphics.DrawRectangle(Pens.White, R)
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        formatoCentrado.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        formatoCentrado.Alignment = StringAlignment.Far
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R)
                                    End If
                                Else
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq + ancho) - TextWidht, ((alto - TextHeight) / 2) + arr)
                                    ElseIf TextWidht > ancho Then
                                        ' Text wider than its column is drawn into a rectangle of
                                        ' twice the height, so it wraps to a second line. arr33
                                        ' then grows by 15 to push the following rows down.
                                        R = New Rectangle(izq, arr, ancho, alto * 2)
                                        e.Graphics.DrawRectangle(Pens.White, R)
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R)
                                        arr33 += 15
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                                    End If
                                End If
                            Next

                            ' A row whose ninth field contains "_." gets sub-lines from
                            ' cr_table5det. They are read on the second connection because recSet
                            ' still holds an open reader on the main one.
                            If InStr(1, recSet.Item(8), "_.") > 0 Then
                                Dim despoli As Integer = 80
                                If datConnection2.State = ConnectionState.Closed Then
                                    datConnection2.Open()
                                End If
                                Sql2.CommandText = "Select A5.DESCR, B5.VALOR1 from cr_table5 A5, cr_table5det B5 where A5.DOCUMENT = B5.DOCUMENT2 AND B5.DOCUMENT = '" & recSet.Item(0) & "' AND B5.COMPANY = '" & codempresa & "'"
                                Sql2.Connection = datConnection2
                                recSet2 = Sql2.ExecuteReader

                                If recSet2.HasRows Then
                                    Do While recSet2.Read
                                        ' Each sub-line moves 15 units down, and arr33 grows with
                                        ' it, so the next row starts below the last sub-line.
                                        arr += 15
                                        arr33 += 15
                                        ' A sub-line prints only inside the page window. Each
                                        ' printed sub-line takes a slot, moving pageprint and
                                        ' pasdat on by one.
                                        If item + pasdat >= pageprint And item + pasdat <= fin_pag Then
                                            ' The sub-line shows the row's fifth field times
                                            ' VALOR1, rounded to two decimals, followed by the
                                            ' description, at a fixed left of 80. For example, 3
                                            ' times 0.25 prints "0.75" before the text.
                                            e.Graphics.DrawString(Math.Round(recSet.Item(4) * recSet2.Item(1), 2).ToString + "  " + recSet2.Item(0), pFont2, Brushes.Black, despoli, ((alto - TextHeight) / 2) + arr)
                                            pasdat = pasdat + 1
                                            pageprint = pageprint + 1
                                        End If
                                    Loop
                                End If
                                recSet2.Close()
                            End If
                            ' Each printed row advances pageprint, so at the end of the page it
                            ' marks the slot where the next page starts.
                            pageprint = pageprint + 1
                            ' The step uses the height of the row's last field. For example, alto
                            ' 15 with SUBDETALLE "2" moves the next row 30 units down.
                            arr33 += (alto * arr2)
                        End If
                        ' top_arrfin keeps the top of the last drawn field, so the footer can be
                        ' placed below the detail. arr changes only for printed rows, so skipped
                        ' rows leave it as it was.
                        top_arrfin = arr
                        item = item + 1
                    Loop
                    ' The second connection is closed only when a sub-line query opened it during
                    ' this page.
                    If datConnection2.State = ConnectionState.Open Then
                        recSet2.Close()
                        datConnection2.Close()
                    End If
                End If
            End If
        Else
            ' For other companies, the detail layout name follows the same CB_39 suffix rule as
            ' the header.
            If Mid(ParametrosAndroid, 8, 1) = "1" And nameform = "FACTURA" Then
                Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & impr_cheq & "IMPDET_" & CB_39.Text & "' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
            Else
                Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & impr_cheq & "IMPDET' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
            End If

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                If recSet.Item(4) = "2" Then
                    arr2 = 2
                Else
                    arr2 = 1
                End If

                If nameform = "FACTURA" Or nameform = "NUEVO_GASTO" Then
                    consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "' AND IsNull(A7.[TIP_CONS],'') = '" & CB_39.Text & "'"
                Else
                    consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "'"
                End If

                GoTo finmarca2
marca2:         campos = campos & ", " & recSet.Item(3)
finmarca2:
                If recSet.Read() Then GoTo marca2
            Else
                consultaini = ""
            End If
            recSet.Close()

            If consultaini <> "" Then
                consulta = "Select " & campos & consultaini & orderbyfin
                Sql.CommandText = consulta
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Dim detalle As String

                If recSet.HasRows Then
                    Dim arr33 As Integer = 0
                    item = 0
                    detalle = 0
                    Do While recSet.Read
                        If item + pasdat >= pageprint And item + pasdat <= fin_pag Then

                            For j = 0 To recSet.FieldCount - 2 Step 4
                                izq = Mid(recSet.Item(j + 1), 1, 3)
                                arr = arr33 + Mid(recSet.Item(j + 1), 5, 3)
                                ancho = Mid(recSet.Item(j + 1), 9, 3)
                                alto = Mid(recSet.Item(j + 1), 13, 3)
                                tipoletra = Mid(recSet.Item(j + 1), 17, 3)
                                let1 = Mid(recSet.Item(j + 1), 21, 2)
                                conCuadro = Mid(recSet.Item(j + 1), 24, 2)
                                If tipoletra = "NEG" Then
                                    pFont2 = New Font("Arial", let1, FontStyle.Bold)
                                Else
                                    pFont2 = New Font("Arial", let1)
                                End If

                                TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2)).Width
                                TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2)).Height

                                ' In this branch "BB" is the white-outlined box and "CC" the black
                                ' one. Unboxed fields are placed without wrapping and without
                                ' amounts in words.
                                If conCuadro = "BB" Then
                                    R = New Rectangle(izq, arr, ancho, alto)
                                    e.Graphics.DrawRectangle(Pens.White, R)
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        formatoCentrado.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        formatoCentrado.Alignment = StringAlignment.Far
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R)
                                    End If
                                ElseIf conCuadro = "CC" Then
                                    R = New Rectangle(izq, arr, ancho, alto)
                                    e.Graphics.DrawRectangle(Pens.Black, R)
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        formatoCentrado.Alignment = StringAlignment.Center
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        formatoCentrado.Alignment = StringAlignment.Far
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, R)
                                    End If
                                Else
                                    If recSet.Item(j + 3) = "xlCenter" Then
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                                    ElseIf recSet.Item(j + 3) = "xlRight" Then
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq + ancho) - TextWidht, ((alto - TextHeight) / 2) + arr)
                                    Else
                                        e.Graphics.DrawString(Format(recSet.Item(j), recSet.Item(j + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                                    End If
                                End If
                            Next

                            If InStr(1, recSet.Item(8), "_.") > 0 Then
                                Dim despoli As Integer = 80
                                If datConnection2.State = ConnectionState.Closed Then
                                    datConnection2.Open()
                                End If
                                Sql2.CommandText = "Select A5.DESCR, B5.VALOR1 from cr_table5 A5, cr_table5det B5 where A5.DOCUMENT = B5.DOCUMENT2 AND B5.DOCUMENT = '" & recSet.Item(0) & "' AND B5.COMPANY = '" & codempresa & "'"
                                Sql2.Connection = datConnection2
                                recSet2 = Sql2.ExecuteReader

                                If recSet2.HasRows Then
                                    Do While recSet2.Read
                                        arr += 15
                                        arr33 += 15
                                        If item + pasdat >= pageprint And item + pasdat <= fin_pag Then
                                            e.Graphics.DrawString(Math.Round(recSet.Item(4) * recSet2.Item(1), 2).ToString + "  " + recSet2.Item(0), pFont2, Brushes.Black, despoli, ((alto - TextHeight) / 2) + arr)
                                            pasdat = pasdat + 1
                                            pageprint = pageprint + 1
                                        End If
                                    Loop
                                End If
                                recSet2.Close()
                            End If
                            pageprint = pageprint + 1
                            arr33 += (alto * arr2)
                        End If
                        top_arrfin = arr
                        item = item + 1
                    Loop
                    If datConnection2.State = ConnectionState.Open Then
                        recSet2.Close()
                        datConnection2.Close()
                    End If
                End If
            End If
        End If

        ' consultaini is cleared so the footer query runs only if the footer's own definition sets
        ' it again.
        recSet.Close()
        consultaini = ""

        ' The footer layout name ends in IMPFIN and never carries the cheque marker, so cheque
        ' prints and normal prints share one footer.
        If Mid(ParametrosAndroid, 8, 1) = "1" And nameform = "FACTURA" Then
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & "IMPFIN_" & CB_39.Text & "' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        Else
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = '" & codempresa & nameform & "IMPFIN' AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = '" & codempresa & "' AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            If nameform = "FACTURA" Or nameform = "NUEVO_GASTO" Then
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "' AND IsNull(A7.[TIP_CONS],'') = '" & CB_39.Text & "'"
            Else
                consultaini = " " & recSet.Item(0) & " " & recSet.Item(1) & " AND A7.DOC_COMP = '" & dctotoprint.ToString() & "'"
            End If
            GoTo finmarca3
marca3:     campos = campos & ", " & recSet.Item(3)
finmarca3:
            If recSet.Read() Then GoTo marca3
        End If
        recSet.Close()

        If consultaini <> "" Then
            consulta = "Select " & campos & consultaini & orderbyfin
            Sql.CommandText = consulta
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            If recSet.HasRows Then
                ' Only the first row of the footer result is printed.
                recSet.Read()

                For k = 0 To recSet.FieldCount - 2 Step 4
                    izq = Mid(recSet.Item(k + 1), 1, 3)
                    ' Footer tops are relative: they are added to top_arrfin. A code top of 0030
                    ' after a detail ending at 400 places the field at 430.
                    arr = top_arrfin + Mid(recSet.Item(k + 1), 5, 4)
                    ancho = Mid(recSet.Item(k + 1), 10, 3)
                    alto = Mid(recSet.Item(k + 1), 14, 3)
                    tipoletra = Mid(recSet.Item(k + 1), 18, 3)
                    let1 = Mid(recSet.Item(k + 1), 22, 2)
                    conCuadro = Mid(recSet.Item(k + 1), 25, 2)
                    Dim tipodato As String = Mid(recSet.Item(k + 1), 28, 1)

                    If tipoletra = "NEG" Then
                        pFont2 = New Font("Arial", let1, FontStyle.Bold)
                    Else
                        pFont2 = New Font("Arial", let1)
                    End If

                    TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Width
                    TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Height
                    If conCuadro = "CC" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.Black, R)
                        If recSet.Item(k + 3) = "xlCenter" Then
                            formatoCentrado.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        ElseIf recSet.Item(k + 3) = "xlRight" Then
                            formatoCentrado.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        Else
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R)
                        End If
                    ElseIf conCuadro = "CB" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.White, R)
                        If recSet.Item(k + 3) = "xlCenter" Then
                            formatoCentrado.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        ElseIf recSet.Item(k + 3) = "xlRight" Then
                            formatoCentrado.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R, formatoCentrado)
                        Else
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, R)
                        End If
                    Else
                        TextWidht = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Width
                        TextHeight = (e.Graphics.MeasureString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2)).Height
                        If recSet.Item(k + 3) = "xlCenter" Then
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + (ancho - TextWidht) / 2), ((alto - TextHeight) / 2) + arr)
                        ElseIf recSet.Item(k + 3) = "xlRight" Then
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq + ancho) - TextWidht, ((alto - TextHeight) / 2) + arr)
                        ElseIf IsNumeric(recSet.Item(k)) And tipodato = "L" Then
                            ' Here the amount in words uses the truncated value, so 1234.6 becomes
                            ' 1234, and no currency text is appended.
                            Dim cant_letras As String = Letras(Math.Floor(CDbl(recSet.Item(k))))
                            e.Graphics.DrawString(Format(cant_letras, recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                        Else
                            e.Graphics.DrawString(Format(recSet.Item(k), recSet.Item(k + 2)), pFont2, Brushes.Black, (izq), ((alto - TextHeight) / 2) + arr)
                        End If
                    End If
                Next
            End If
            recSet.Close()
        End If

        ' The main connection is closed at the end of every page and reopened at the start of the
        ' next one.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        ' The page count is worked out on the first page only, from the row and sub-line slots and
        ' the page size fin_pag + 1. With 25 rows and 10 per page, Ceiling(2.5) = 3, so pagtotal
        ' is stored as 2.5. An empty detail still counts as one page.
        If pag = 0 Then
            pagtotal = Math.Max(1, Math.Ceiling((item + pasdat) / (fin_pag + 1))) - 0.5
        Else
            ' Later pages keep the count computed on the first page.
            pagtotal = pagtotal
        End If

        ' "Pag n de m" is printed at the top-left corner in Arial 8. It is left out when tipo_ico
        ' is "P" or "A", or when a page takes 50 or more rows.
        If tipo_ico <> "P" And tipo_ico <> "A" Then
            If items_factura < 50 Then
                pFont2 = New Font("Arial", 8)
                e.Graphics.DrawString("Pag " & (pag + 1) & " de " & FormatNumber(pagtotal + 0.5, 0), pFont2, Brushes.Black, 0, 0)
            End If
        End If

        ' Subtracting this page's sub-lines leaves pageprint counting rows only. That is where the
        ' next page's window starts, since pasdat restarts at zero there.
        pageprint = pageprint - pasdat

        ' More pages follow while rows remain beyond those already printed. ImpTotal stays "N"
        ' until the last page, which sets it to "S".
        If pageprint + pasdat < item Then
            ImpTotal = "N"
            e.HasMorePages = True
            pag = pag + 1
            ' The window end moves forward one page, for example from 9 to 19 with 10 rows per
            ' page.
            fin_pag = fin_pag + items_factura
        Else
            ImpTotal = "S"
            e.HasMorePages = False
            ' On the last page the statics are set back to their first-page values, so the next
            ' print job starts again at page 1.
            pageprint = 0
            fin_pag = items_factura - 1
            pag = 0
            pagtotal = 1
        End If
        ' This reset lets the counting loop at the start of the next page produce the row count
        ' again.
        contadorItems = 0
    End Sub
End Class
