' Draws one printed sheet per call for the PEDIDO form, using layout rows stored in the database:
' header labels and logos from [parametro], then header fields, per-item detail rows and footer
' totals from the report definitions in [parametrorep]/[parametrorepdet]. Item lines come from the
' delimited string camp_Final_w, which also feeds the running subTotal and IgV that are passed to
' the footer query. The command Sql3, the reader recSet3 and the connection datConnection3 are
' reused in sequence, so each reader is closed before the next ExecuteReader. Paging across calls
' relies on Static counters that define a window of detail rows per sheet; HasMorePages stays True
' while rows remain, and the counters reset after the last sheet. Option Compare Text makes every
' string comparison here ignore case.
Option Compare Text

Imports System.IO

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles each PrintPage raise of PrintDocument2; the framework keeps calling it while
    ''' e.HasMorePages is left True, so one call draws one sheet and the Static locals carry the
    ''' position between calls.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage

        ' Static locals survive between calls: PagCount is the zero-based sheet number, No_ItemIni
        ' the index of the next detail row to print, and items_iniF the index of the last detail
        ' row allowed on this sheet. All three go back to their starting values after the last
        ' sheet.
        Static PagCount As Integer = 0
        Static No_ItemIni As Integer = 0
        ' The initializer runs only on the first call; later resets use items_factura as it is
        ' then. With items_factura = 10 the first sheet covers detail rows 0 through 9.
        Static items_iniF As Integer = items_factura - 1

        Dim IgV As Double = 0.00
        Dim subTotal As Double = 0.00
        Dim letra As String
        Dim No_ItemArtic As Integer
        Dim contador1 As Integer = 0
        Dim documento_w As String = ""

        ' Adds the item count of rLbx_2 to contadorItems; since contadorItems is set back to zero
        ' at the end of each call, it equals that count during the sheet and is compared with
        ' items_factura to tell whether everything fits on one sheet.
        For i As Integer = 1 To rLbx_2.Items.Count
            contadorItems += 1
        Next

        'inicializamos variables
        subTotal = 0.0
        IgV = 0.0
        letra = "Arial"

        ' Paper size is read from PrintDocument1's defaults into anchopapel and altopapel; nothing
        ' below uses them.
        anchopapel = PrintDocument1.DefaultPageSettings.PaperSize.Width
        altopapel = PrintDocument1.DefaultPageSettings.PaperSize.Height
        ' One StringFormat is shared by all boxed text; its Alignment is changed in place before
        ' each centered or right-aligned draw, so it keeps whatever alignment was set last.
        Dim FormatCenter As New System.Drawing.StringFormat()
        FormatCenter.Alignment = StringAlignment.Center

        If datConnection3.State = ConnectionState.Closed Then
            ' The connection string is assigned only while the connection is closed, since it
            ' cannot be changed on an open connection.
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; " &
                                             "user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
        End If

        'consulta dirigida al parametro.
        Sql3.CommandText = "Select CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, FORMULARIO from [parametro] where FORMULARIO = @formulario AND COMPANY = @company"
        ' Header labels and logos are stored under the form name plus "IMP_L" and filtered by
        ' company; this key has no company prefix, unlike the parametrorep names below.
        Sql3.Parameters.AddWithValue("@formulario", nameform & "IMP_L")
        Sql3.Parameters.AddWithValue("@company", codempresa & "")
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        ' Parameters are cleared right after ExecuteReader because the same Sql3 command runs
        ' every query in this method; otherwise the next query would carry duplicate parameter
        ' names.
        Sql3.Parameters.Clear()

        'loop para efectuar la impresion de cada registro.
        If recSet3.HasRows Then
            Do While recSet3.Read
                ' Column 8 (TIPFONT) gives the font family and column 7 (TAMLETRA) the size; every
                ' header label is drawn bold.
                letra = recSet3(8)
                tletra1 = recSet3(7)

                pFont0 = New Font(letra, tletra1, FontStyle.Bold) 'Indicamos la fuente a utilizar
                'Label en cabeza
                If Mid(Trim(Mid(recSet3(0), 6 + Len(recSet3(10)), 10)), 1, 2) = "F1" Then
                    ' These measurements are not used for placement; the label is positioned by
                    ' the rectangle and FormatCenter.
                    TextWidht = e.Graphics.MeasureString(recSet3(1), pFont0).Width
                    TextHeight = e.Graphics.MeasureString(recSet3(1), pFont0).Height
                    ' The rectangle takes LEFT, TOP, WIDTH and HEIGHT from columns 3, 4, 5 and 2,
                    ' in that order.
                    R = New Rectangle(recSet3(3), recSet3(4), recSet3(5), recSet3(2))
                    ' The fill comes before the border and the text so the gray background sits
                    ' underneath them.
                    e.Graphics.FillRectangle(Brushes.LightGray, R)
                    e.Graphics.DrawRectangle(Pens.Black, R)
                    e.Graphics.DrawString(recSet3(1), pFont0, Brushes.Black, R, FormatCenter)
                ElseIf Mid(Trim(Mid(recSet3(0), 6 + Len(recSet3(10)), 10)), 1, 2) = "D1" Then 'Logo parte izquierda
                    ' Logos live in a folder named by the company code under rutahelp; when the
                    ' file is absent the entry is skipped without error.
                    If File.Exists(rutahelp & codempresa & "\" & "LOGO.JPG") Then
                        R = New Rectangle(recSet3(3), recSet3(4), recSet3(5), recSet3(2))
                        ' Using disposes the image after drawing, which releases the lock
                        ' Image.FromFile holds on the file.
                        Using imgLogo As Image = Image.FromFile(rutahelp & codempresa & "\" & "LOGO.JPG")
                            e.Graphics.DrawImage(imgLogo, R)
                        End Using
                    End If
                ElseIf Mid(Trim(Mid(recSet3(0), 6 + Len(recSet3(10)), 10)), 1, 2) = "D2" Then 'Logo parte derecha
                    If File.Exists(rutahelp & codempresa & "\" & "LOGO2.png") Then
                        R = New Rectangle(recSet3(3), recSet3(4), recSet3(5), recSet3(2))
                        Using imgLogo2 As Image = Image.FromFile(rutahelp & codempresa & "\" & "LOGO2.png")
                            e.Graphics.DrawImage(imgLogo2, R)
                        End Using
                    End If
                End If
            Loop
        End If
        ' The reader must be closed before Sql3 runs another query on the same connection.
        recSet3.Close()
        'cerramos el record set

        '****************************************************
        'A cumulamos los campos de la tabla, diferentes al id 
        '****************************************************
        Sql3.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [parametrorep] A1, [parametrorepdet] A2 WHERE A1.NAME = @name AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = @company AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        ' Report definitions are keyed by company code + form name + suffix: "IMP_L" holds the
        ' header fields, "IMPDET_L" the detail rows and "IMPFIN_L" the footer.
        Sql3.Parameters.AddWithValue("@name", codempresa & nameform & "IMP_L")
        Sql3.Parameters.AddWithValue("@company", codempresa & "")
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()

        'loop para efectuar la impresion de cada registro.
        If recSet3.HasRows Then
            ' The first definition row supplies the table part, the criteria and the order clause;
            ' its field, plus the field of each later row in ORDER_REPORT order, becomes the
            ' comma-separated select list.
            recSet3.Read()
            orderbyfin = recSet3(2)
            campos = recSet3(3)
            ' Only FACTURA also filters on TIP_CONS, which is compared with CB_39.Text, with NULL
            ' treated as empty.
            If nameform = "FACTURA" Then 'para facturas electronicas tipo de factura
                consultaini = " " + recSet3(0) + " " + recSet3(1) + " AND A7.DOC_COMP = @doc_comp AND IsNull(A7.[TIP_CONS],'') = @tip_cons"
            Else 'para cualquier formulario
                consultaini = " " + recSet3(0) + " " + recSet3(1) + " AND A7.DOC_COMP = @doc_comp"
            End If

            'loop para acumular los campos 
            Do While recSet3.Read
                'acumulamos los campos a consultar.
                campos = campos + ", " + recSet3(3)
            Loop
        End If
        ' consultaini is a shared field that is assigned only when definition rows come back, so
        ' the test below runs the query whenever it holds any text; vbNullString and "" compare
        ' equal there.
        recSet3.Close()
        'cerramos el record set

        'para efectuar la busqueda.
        If Not consultaini = vbNullString Then

            'almacena toda la consulta
            consulta = "Select " + campos + consultaini + orderbyfin
            ' The final SQL is "Select " + field list + table and criteria text + orderbyfin;
            ' orderbyfin is appended with no separator, so its stored text must begin with its own
            ' space.
            Sql3.CommandText = consulta
            Sql3.Parameters.AddWithValue("@doc_comp", dctotoprint.ToString)
            Sql3.Parameters.AddWithValue("@tip_cons", CB_39.Text)
            ' documento_w is still empty at this point; it only receives an item's first field in
            ' the detail loop below.
            Sql3.Parameters.AddWithValue("@document", documento_w)
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            Sql3.Parameters.Clear()

            'loop para efectuar la impresion de cada registro.
            If recSet3.HasRows Then
                ' Only the first result row is drawn for the header.
                recSet3.Read()

                ' CampFinal keeps the third column of that row; it is separate from the
                ' camp_Final_w string parsed below.
                CampFinal = recSet3(2)

                'hacemos un loop para imprimir todos los registros que vengan en la consulta
                For i As Integer = 0 To recSet3.FieldCount - 2 Step 4
                    'determinamos las posciones X y y de la etiqueta en pantalla
                    izq = Mid(recSet3(i + 1), 1, 3)
                    ' Each printed field spans four result columns: the value, a fixed-position
                    ' layout string, a Format pattern and an alignment word, so the loop steps by
                    ' 4 from column 0. In the layout string, characters 1-3 give left, 5-8 top,
                    ' 10-12 width, 14-16 height, 18-20 style, 22-23 size, 25-26 box mode, 27 the
                    ' paging flag and 28 the total type. For example "010 0120 200 020 NEG 10
                    ' CCP2" places a bold 10-point boxed field at 10,120, 200 wide and 20 high.
                    arr = Mid(recSet3(i + 1), 5, 4)
                    ancho = Mid(recSet3(i + 1), 10, 3)
                    alto = Mid(recSet3(i + 1), 14, 3)
                    tipoletra = Mid(recSet3(i + 1), 18, 3)
                    let1 = Mid(recSet3(i + 1), 22, 2)
                    conCuadro = Mid(recSet3(i + 1), 25, 2)
                    TotalPaginado = Mid(recSet3(i + 1), 27, 1)
                    Dim tipoTotal As String
                    ' tipoTotal is one character: "2" to "5" marks a footer-text variant matched
                    ' against text_pie_fact, and "L" marks an amount passed to Letras.
                    tipoTotal = Mid(recSet3(i + 1), 28, 1)
                    ' "NEG" turns on bold; any other style code gives regular Arial at the size
                    ' from characters 22-23.
                    If tipoletra = "NEG" Then
                        pFont2 = New Font("Arial", let1, FontStyle.Bold)
                    Else
                        pFont2 = New Font("Arial", let1)
                    End If

                    ' Format applies the pattern in column i+2 to the value; the measured size
                    ' drives the manual centering and right alignment below.
                    TextWidht = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Width
                    TextHeight = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Height

                    ' "CC" draws a black box around the field and lays the text inside it; "CB"
                    ' does the same with a white border; any other code places the text by
                    ' computed coordinates.
                    If conCuadro = "CC" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.Black, R)
                        ' For boxed text, only "xlCenter" and "xlRight" set the shared alignment;
                        ' any other word draws with no StringFormat, so the text starts at the
                        ' box's top-left corner.
                        If recSet3(i + 3) = "xlCenter" Then
                            FormatCenter.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        ElseIf recSet3(i + 3) = "xlRight" Then
                            FormatCenter.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        Else
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R)
                        End If
                    ElseIf conCuadro = "CB" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.White, R)
                        If recSet3(i + 3) = "xlCenter" Then
                            FormatCenter.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        ElseIf recSet3(i + 3) = "xlRight" Then
                            FormatCenter.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        Else
                            e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, R)
                        End If
                    Else
                        ' "P" fields appear only on the last sheet, or when the whole list fits on
                        ' one sheet. For example, with pagtotal 2.5 the test becomes PagCount + 1
                        ' = 3, which is true on the third sheet. pagtotal is set only near the end
                        ' of this method, so during the first sheet it still holds the value left
                        ' from before.
                        If TotalPaginado = "P" Then
                            If PagCount + 1 = FormatNumber(pagtotal + 0.5, 0) Or contadorItems <= items_factura Then
                                TextWidht = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Width
                                TextHeight = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Height
                                ' A centered field with a total type is one of several footer-text
                                ' variants; it is drawn only when its digit "2" to "5" equals
                                ' text_pie_fact, so one variant shows at a shared spot. A centered
                                ' field with any other type draws nothing.
                                If recSet3(i + 3) = "xlCenter" And tipoTotal <> "" Then
                                    If tipoTotal = "2" And text_pie_fact = 2 Then
                                        e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                    ElseIf tipoTotal = "3" And text_pie_fact = 3 Then
                                        e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                    ElseIf tipoTotal = "4" And text_pie_fact = 4 Then
                                        e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                    ElseIf tipoTotal = "5" And text_pie_fact = 5 Then
                                        e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                    End If
                                ElseIf recSet3(i + 3) = "xlCenter" Then
                                    ' Manual centering uses x = izq + (ancho - width) / 2 and y =
                                    ' arr + (alto - height) / 2; for example izq 10, ancho 200 and
                                    ' a text 50 wide give x = 85.
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                ElseIf recSet3(i + 3) = "xlRight" Then
                                    ' Right alignment puts the text's right edge at izq + ancho;
                                    ' with the same numbers, x = 160.
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, ((alto - TextHeight) / 2) + arr)
                                Else
                                    If IsNumeric(recSet3(i)) And tipoTotal = "L" Then
                                        Dim dato_valor As String
                                        ' FormatNumber with 0 decimals rounds to whole units with
                                        ' group separators, and CDbl parses that back, so 1234.56
                                        ' reaches Letras as 1235, followed by " pesos M/L".
                                        dato_valor = Letras(Math.Floor(CDbl(FormatNumber(recSet3(i), 0)))) & " pesos M/L"
                                        e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                                    Else
                                        e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                                    End If
                                End If
                            End If
                        Else
                            ' Fields without the paging flag follow the same placement rules as
                            ' the paged branch above but are drawn on every sheet.
                            TextWidht = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Width
                            TextHeight = e.Graphics.MeasureString(Format(recSet3(i), recSet3(i + 2)), pFont2).Height

                            If recSet3(i + 3) = "xlCenter" And tipoTotal <> "" Then
                                If tipoTotal = "2" And text_pie_fact = 2 Then
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                ElseIf tipoTotal = "3" And text_pie_fact = 3 Then
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                ElseIf tipoTotal = "4" And text_pie_fact = 4 Then
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                ElseIf tipoTotal = "5" And text_pie_fact = 5 Then
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                End If
                            ElseIf recSet3(i + 3) = "xlCenter" Then
                                e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                            ElseIf recSet3(i + 3) = "xlRight" Then
                                e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, ((alto - TextHeight) / 2) + arr)
                            Else
                                If IsNumeric(recSet3(i)) And tipoTotal = "L" Then
                                    Dim dato_valor As String
                                    dato_valor = Letras(Math.Floor(CDbl(FormatNumber(recSet3(i), 0)))) & " pesos M/L"
                                    e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                                Else
                                    e.Graphics.DrawString(Format(recSet3(i), recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                                End If
                            End If
                        End If
                    End If

                Next
            End If
            recSet3.Close()
            'cerramos el record set
        End If
        '*****************************************************************
        'detalle de campos
        '*****************************************************************

        If Not camp_Final_w = vbNullString Then
            ' camp_Final_w holds the item lines as one delimited string: "¤¤" followed by a
            ' three-digit item count, then each item n introduced by "n~" and ended by the next
            ' "(n+1)~", with its fields separated by "¬".
            Dim posinicom_w As Integer = 0
            Dim posfincom_w As Integer = 0
            Dim poscomp_w As Integer = 0
            Dim Campcom_w As Integer = 0
            Dim can_campo_w As Integer = 0

            '-------------asignando las posiciones inicial---------------------------------
            posinicom_w = InStr(1, camp_Final_w, "¤¤")
            ' poscomp_w is the 1-based item being parsed; the loop runs while it does not exceed
            ' the count.
            poscomp_w = 1
            ' The three characters after "¤¤" are the count; for example "¤¤012" gives 12 items.
            Campcom_w = Mid(camp_Final_w, posinicom_w + 2, 3)
            Dim dato_w As String = ""
            Dim can_dato_w As Integer = 0
            Dim campo1_w As String = ""
            Dim campo2_w As String = ""
            Dim campo3_w As String = ""
            Dim campo4_w As String = ""
            Dim campo5_w As String = ""
            Dim campo6_w As String = ""
            Dim campo7_w As String = ""
            Dim campo8_w As String = ""
            Dim campo9_w As String = ""
            Dim campo10_w As String = ""
            Dim campo11_w As String = ""
            No_ItemArtic = 0
            ' LA_AL_w is the vertical offset added to every detail row's top; it starts at zero on
            ' each sheet and grows with each printed row across all items.
            Dim LA_AL_w As Integer = 0
            While Campcom_w >= poscomp_w
                ' can_campo_w is the length of the "n~" marker: 2 for items 1-9, 3 for 10-99 and 4
                ' above 99, so the slice starts just past the marker.
                If poscomp_w > 99 Then
                    can_campo_w = 4
                ElseIf poscomp_w > 9 Then
                    can_campo_w = 3
                Else
                    can_campo_w = 2
                End If

                posinicom_w = InStr(1, camp_Final_w, poscomp_w.ToString() + "~")
                ' An item ends where the next number's marker begins, so the string must also
                ' contain "(count+1)~" after the last item; without it InStr returns 0 and the Mid
                ' length goes negative.
                posfincom_w = InStr(1, camp_Final_w, (poscomp_w + 1).ToString() + "~")
                ' Example: for item 3, with "3~" at position 40 and "4~" at 60, dato_w is the 18
                ' characters starting at position 42.
                dato_w = Mid(camp_Final_w, posinicom_w + can_campo_w, posfincom_w - posinicom_w - can_campo_w)

                ' Each of the eleven fields is read up to the next "¬" and then removed along with
                ' that separator, so an item needs a "¬" after each field, the last one included;
                ' a missing separator makes InStr return 0 and Mid gets a length of -1, which
                ' raises an exception.
                campo1_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo1_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo2_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo2_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo3_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo3_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo4_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo4_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo5_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo5_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo6_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo6_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo7_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo7_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo8_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo8_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo9_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo9_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo10_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo10_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                campo11_w = Mid(dato_w, 1, InStr(1, dato_w, "¬") - 1)
                can_dato_w = Len(campo11_w)
                dato_w = Mid(dato_w, can_dato_w + 2, Len(dato_w))

                ' The first field is passed as @document to the detail query below.
                documento_w = campo1_w

                ' When the second and third characters of ParametrosAndroid are both "1", field 2
                ' × field 7 is divided by 1 + field 11 / 100. For example, 2 × 59.5 with 19 adds
                ' 100 to subTotal and 19 to IgV.
                If Mid(ParametrosAndroid, 2, 1) = "1" And Mid(ParametrosAndroid, 3, 1) = "1" Then
                    subTotal += Val(campo2_w * campo7_w) / (1 + (campo11_w / 100))
                    IgV += Val(campo2_w * campo7_w) / (1 + (campo11_w / 100)) * campo11_w / 100
                Else
                    ' Otherwise subTotal gets field 2 × field 7 unchanged, and field 11 is added
                    ' to IgV as an amount rather than a percentage.
                    subTotal += Val(campo2_w * campo7_w)
                    IgV += Val(campo11_w)
                End If

                ' Cleared first so that a missing IMPDET_L definition skips the detail query for
                ' this item.
                consultaini = ""
                Sql3.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [parametrorep] A1, [parametrorepdet] A2 WHERE A1.[NAME] = @name AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = @company AND A1.[NAME] = A2.[NAME] ORDER BY A2.ORDER_REPORT ASC"
                ' The detail definition is read again for every item because its query is filtered
                ' by that item's document.
                Sql3.Parameters.AddWithValue("@name", codempresa & nameform & "IMPDET_L")
                Sql3.Parameters.AddWithValue("@company", codempresa & "")
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                'loop para efectuar la impresion de cada registro.
                If recSet3.HasRows Then
                    recSet3.Read()

                    orderbyfin = recSet3(2)
                    campos = recSet3(3)
                    ' A SUBDETALLE of "2" doubles the advance per printed row, since arr2
                    ' multiplies alto; any other value keeps single spacing.
                    If recSet3(4) = "2" Then
                        arr2 = 2
                    Else
                        arr2 = 1
                    End If
                    ' Unlike the header, the detail criteria always include TIP_CONS and the
                    ' item's document.
                    consultaini = " " + recSet3(0) + " " + recSet3(1) + " AND A7.DOC_COMP = @doc_comp AND IsNull(A7.[TIP_CONS],'') = @tip_cons AND N.DOCUMENT = @document"

                    'loop para acumular los campos 
                    Do While recSet3.Read
                        'acumulamos los campos a consultar.
                        campos = campos + ", " + recSet3(3)
                    Loop

                Else
                    consultaini = ""
                End If
                recSet3.Close()

                'para efectuar la busqueda.
                If Not consultaini = vbNullString Then
                    'almacena toda la consulta
                    consulta = "Select " + campos + consultaini + orderbyfin
                    Sql3.CommandText = consulta
                    Sql3.Parameters.AddWithValue("@doc_comp", dctotoprint.ToString)
                    Sql3.Parameters.AddWithValue("@tip_cons", CB_39.Text)
                    Sql3.Parameters.AddWithValue("@document", documento_w)
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader
                    Sql3.Parameters.Clear()

                    'loop para efectuar la impresion de cada registro.
                    If recSet3.HasRows Then
                        ' Each result row is one printable row; No_ItemArtic counts every row seen
                        ' on this sheet across all items, whether printed or not.
                        While recSet3.Read()
                            ' Only rows whose running index falls between No_ItemIni and
                            ' items_iniF are drawn. With items_factura = 10 and 25 rows, sheet one
                            ' prints indexes 0-9, sheet two 10-19 and sheet three 20-24. contador1
                            ' stays 0 here.
                            If No_ItemArtic + contador1 >= No_ItemIni AndAlso No_ItemArtic + contador1 <= items_iniF Then
                                ' The detail layout is shorter than the header one: left 1-3, top
                                ' 5-7 (added to LA_AL_w), width 9-11, height 13-15, style 17-19
                                ' and size 21-22, with no box, paging or total character.
                                For i As Integer = 0 To recSet3.FieldCount - 2 Step 4
                                    'determinamos las posciones X y y de la etiqueta en pantalla
                                    izq = Mid(recSet3(i + 1), 1, 3)
                                    arr = LA_AL_w + Mid(recSet3(i + 1), 5, 3)
                                    ancho = Mid(recSet3(i + 1), 9, 3)
                                    alto = Mid(recSet3(i + 1), 13, 3)
                                    tipoletra = Mid(recSet3(i + 1), 17, 3)
                                    let1 = Mid(recSet3(i + 1), 21, 2)
                                    If tipoletra = "NEG" Then
                                        pFont2 = New Font("Arial", let1, FontStyle.Bold)
                                    Else
                                        pFont2 = New Font("Arial", let1)
                                    End If
                                    Dim campo As Object
                                    ' The literal strings "campD6_w" and "campD5_w*campD6_w"
                                    ' returned by the query act as placeholders: the first prints
                                    ' field 7 of the parsed item, the second field 2 × field 7,
                                    ' and any other value prints as returned.
                                    If recSet3(i) = "campD6_w" Then
                                        campo = Val(campo7_w)
                                    ElseIf recSet3(i) = "campD5_w*campD6_w" Then
                                        campo = Val(campo2_w * campo7_w)
                                    Else
                                        campo = recSet3(i)
                                    End If

                                    TextWidht = e.Graphics.MeasureString(Format(campo, recSet3(i + 2)), pFont2).Width
                                    TextHeight = e.Graphics.MeasureString(Format(campo, recSet3(i + 2)), pFont2).Height

                                    ' Placement uses the same centering and right-edge formulas as
                                    ' the header, with arr already including the row offset.
                                    If recSet3(i + 3) = "xlCenter" Then
                                        e.Graphics.DrawString(Format(campo, recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                                    ElseIf recSet3(i + 3) = "xlRight" Then
                                        e.Graphics.DrawString(Format(campo, recSet3(i + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, ((alto - TextHeight) / 2) + arr)
                                    Else
                                        e.Graphics.DrawString(Format(campo, recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                                    End If

                                Next
                                ' Advancing No_ItemIni after each printed row moves the window
                                ' start, so the next row's index still meets the lower bound, and
                                ' a row below it is not drawn again on later sheets.
                                No_ItemIni += 1
                                ' Example: alto 20 with double spacing moves the next row down 40
                                ' units.
                                LA_AL_w = LA_AL_w + (alto * arr2)
                            End If
                            ' Rows are counted whether printed or not, so at the end this equals
                            ' all detail rows, which the paging test below relies on.
                            No_ItemArtic += 1
                        End While
                    End If
                    recSet3.Close()
                    'cerramos el record set

                End If

                ' top_arrfin takes the last value held by arr, which the footer uses as the base
                ' for its own top offsets so footer fields follow the detail rows.
                poscomp_w += 1
                'obtenemos la variable top final de es cuadro
                top_arrfin = arr
            End While

        End If
        'loops para imprimir el footer o subtotales
        '****************************************************
        Sql3.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A1.SUBDETALLE from [parametrorep] A1, [parametrorepdet] A2 WHERE A1.NAME = @name AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = @company AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        ' "IMPFIN_L" names the footer definition, which is assembled the same way as the header
        ' definition.
        Sql3.Parameters.AddWithValue("@name", codempresa & nameform & "IMPFIN_L")
        Sql3.Parameters.AddWithValue("@company", codempresa & "")
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader
        Sql3.Parameters.Clear()

        'loop para efectuar la impresion de cada registro.
        If recSet3.HasRows Then
            recSet3.Read()

            orderbyfin = recSet3(2)
            campos = recSet3(3)
            If nameform = "FACTURA" Then
                consultaini = " " + recSet3(0) + " " + recSet3(1) + " AND A7.DOC_COMP = @doc_comp AND IsNull(A7.[TIP_CONS],'') = @tip_cons"
            Else
                consultaini = " " + recSet3(0) + " " + recSet3(1) + " AND A7.DOC_COMP = @doc_comp"
            End If

            'loop para acumular los campos 
            Do While recSet3.Read
                'acumulamos los campos a consultar.
                campos = campos + ", " + recSet3(3)
            Loop
        End If
        recSet3.Close()
        'cerramos el record set

        'para efectuar la busqueda.
        If Not consultaini = vbNullString Then

            'almacena toda la consulta
            consulta = "Select " + campos + consultaini + orderbyfin
            Sql3.CommandText = consulta
            ' The subTotal and IgV gathered from the parsed items are passed, as strings set on
            ' Decimal-typed parameters, so the footer query can print or compute with them.
            Sql3.Parameters.Add("@subtotal", SqlDbType.Decimal).Value = subTotal.ToString
            Sql3.Parameters.Add("@iva_valor", SqlDbType.Decimal).Value = IgV.ToString
            Sql3.Parameters.AddWithValue("@doc_comp", dctotoprint.ToString)
            Sql3.Parameters.AddWithValue("@tip_cons", CB_39.Text)
            Sql3.Parameters.AddWithValue("@document", documento_w)
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            Sql3.Parameters.Clear()

            'loop para efectuar la impresion de cada registro.
            If recSet3.HasRows Then
                ' Only the first footer row is used.
                recSet3.Read()

                For i As Integer = 0 To recSet3.FieldCount - 2 Step 4
                    'determinamos las posciones X y y de la etiqueta en pantalla
                    izq = Mid(recSet3(i + 1), 1, 3)
                    ' Footer tops are relative to top_arrfin. The layout positions match the
                    ' header, except that character 27, the paging flag, is not read, so footer
                    ' fields print on every sheet.
                    arr = top_arrfin + Mid(recSet3(i + 1), 5, 4)
                    ancho = Mid(recSet3(i + 1), 10, 3)
                    alto = Mid(recSet3(i + 1), 14, 3)
                    tipoletra = Mid(recSet3(i + 1), 18, 3)
                    let1 = Mid(recSet3(i + 1), 22, 2)
                    conCuadro = Mid(recSet3(i + 1), 25, 2)
                    Dim tipoTotal As String
                    tipoTotal = Mid(recSet3(i + 1), 28, 1)

                    If tipoletra = "NEG" Then
                        pFont2 = New Font("Arial", let1, FontStyle.Bold)
                    Else
                        pFont2 = New Font("Arial", let1)
                    End If
                    Dim dato_valor As Object
                    ' Numeric values go through Val before formatting so that numeric Format
                    ' patterns apply; Val reads only a period as the decimal separator.
                    If IsNumeric(recSet3(i)) Then
                        dato_valor = Val(recSet3(i))
                    Else
                        dato_valor = recSet3(i)
                    End If
                    TextWidht = e.Graphics.MeasureString(Format(dato_valor, recSet3(i + 2)), pFont2).Width
                    TextHeight = e.Graphics.MeasureString(Format(dato_valor, recSet3(i + 2)), pFont2).Height
                    If conCuadro = "CC" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.Black, R)
                        If recSet3(i + 3) = "xlCenter" Then
                            FormatCenter.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        ElseIf recSet3(i + 3) = "xlRight" Then
                            FormatCenter.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        Else
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R)
                        End If
                    ElseIf conCuadro = "CB" Then
                        R = New Rectangle(izq, arr, ancho, alto)
                        e.Graphics.DrawRectangle(Pens.White, R)
                        If recSet3(i + 3) = "xlCenter" Then
                            FormatCenter.Alignment = StringAlignment.Center
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        ElseIf recSet3(i + 3) = "xlRight" Then
                            FormatCenter.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R, FormatCenter)
                        Else
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, R)
                        End If
                    Else
                        TextWidht = e.Graphics.MeasureString(Format(dato_valor, recSet3(i + 2)), pFont2).Width
                        TextHeight = e.Graphics.MeasureString(Format(dato_valor, recSet3(i + 2)), pFont2).Height

                        If recSet3(i + 3) = "xlCenter" Then
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, izq + (ancho - TextWidht) / 2, ((alto - TextHeight) / 2) + arr)
                        ElseIf recSet3(i + 3) = "xlRight" Then
                            e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, izq + ancho - TextWidht, ((alto - TextHeight) / 2) + arr)
                        Else
                            ' Here "L" floors the raw value with no rounding and adds no suffix,
                            ' so 1234.56 reaches Letras as 1234, whereas the header branch passes
                            ' 1235.
                            If IsNumeric(recSet3(i)) And tipoTotal = "L" Then
                                Dim dato_valor1 As String
                                dato_valor1 = Letras(Math.Floor(CDbl(recSet3(i))))
                                e.Graphics.DrawString(Format(dato_valor1, recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                            Else
                                e.Graphics.DrawString(Format(dato_valor, recSet3(i + 2)), pFont2, Brushes.Black, izq, ((alto - TextHeight) / 2) + arr)
                            End If
                        End If
                    End If
                Next
            End If
            recSet3.Close()
            'cerramos el record set
        End If

        'cerramos la conexion
        If datConnection3.State = ConnectionState.Open Then
            ' Closing here means the next sheet reopens the connection and assigns its string
            ' again.
            datConnection3.Close()
        End If

        'identificamos si todos los registros caben en el renglon de impreso y sino pasamos los demas a la siguiente hoja.
        If PagCount = 0 Then
            ' Pages are counted once, on the first sheet, as rows / items_factura rounded up
            ' and kept 0.5 below that whole count. For example, 25 rows with items_factura =
            ' 10 give 2.5, shown as 3. Later sheets keep that value.
            pagtotal = Math.Max(1, Math.Ceiling((No_ItemArtic + contador1) / (items_iniF + 1))) - 0.5
        Else
            pagtotal = pagtotal
        End If

        'logica para poder cambiar las paginas.
        If (tipo_ico <> "P" AndAlso tipo_ico <> "A") AndAlso items_factura < 50 Then
            ' The page label goes at the top-left corner, in the font of the last field drawn,
            ' only when tipo_ico is neither "P" nor "A" and items_factura is below 50.
            e.Graphics.DrawString("Pag " & PagCount + 1 & " de " & FormatNumber(pagtotal + 0.5, 0), pFont2, Brushes.Black, 0, 0)
        End If

        No_ItemIni = No_ItemIni - contador1
        ' More sheets are needed while the rows printed so far (No_ItemIni) are fewer than the
        ' rows seen (No_ItemArtic); ImpTotal records "N" while the job is unfinished and "S" once
        ' it is complete.
        If No_ItemIni + contador1 < No_ItemArtic Then
            ImpTotal = "N"
            e.HasMorePages = True
            PagCount += 1
            ' Moves the window end forward by one sheet: with items_factura = 10, 9 becomes 19.
            items_iniF += items_factura
        Else
            ImpTotal = "S"
            'iniciamos variables static
            e.HasMorePages = False
            ' Resetting the statics and pagtotal makes the next print job start at sheet one and
            ' row zero.
            No_ItemIni = 0
            items_iniF = items_factura - 1
            PagCount = 0
            pagtotal = 1
        End If
        ' Reset so that the counting loop at the top gives the list size again on the next sheet.
        contadorItems = 0

    End Sub

End Class
