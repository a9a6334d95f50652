' Draws invoice-style PDF pages from a per-company layout stored in the database, and supports the
' order form with bank lists, last-purchase lookups, withholding fields, focus styling and
' electronic-document generation. savepdf_paginas reads the layout, builds a second query from it,
' and writes every field as a separately positioned one-cell table onto the shared content byte
' object cb, converting pixel coordinates through GetDotsFromPixels. The data routines share
' form-level connections, commands and readers such as Sql/recSet and Sql2/recSet2, and each
' closes its connection before returning. The withholding Leave handlers store parsed values in
' shared fields and then rerun calcpaque for certain form modes.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports generaxml_data
Imports generaxml_data.facturaDIAN
Partial Public Class PEDIDO
    Inherits Form

    'funciones para el nuevo proceso de impresion en pdf 28 Junio de 2021

    Private Sub savepdf_paginas(print_fact_exp As String, alias_tip_cons As String, paginas_pdf As Integer, paginas_totales As Integer)
        ' The connection is opened here and closed on both branches at the end, so each call must
        ' find it closed.
        datConnection2.Open()
        Sql2.Parameters.Clear()
        ' Fetches the report definition: table text, criteria text, order-by and one FIELD_REPORT
        ' row per detail line, sorted by ORDER_REPORT so the fields are joined in print order.
        Sql2.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT" & _
                            " from [cr_parametrorep] A1, [cr_parametrorepdet] A2" & _
                            " WHERE A1.NAME = @report_name AND A1.COMPANY = A2.COMPANY " & _
                            "AND A1.COMPANY = @company AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        ' The report name is the company code, form name, "PDF" and print_fact_exp concatenated,
        ' e.g. "01" + "FACTURA" + "PDF" + "X" gives "01FACTURAPDFX".
        Sql2.Parameters.AddWithValue("@report_name", codempresa & nameform + "PDF" & print_fact_exp)
        Sql2.Parameters.AddWithValue("@company", codempresa)
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader

        ' The table and criteria text come from the first row only, because every joined row
        ' carries the same header values and only FIELD_REPORT varies.
        If recSet2.HasRows Then
                recSet2.Read()
                orderbyfin = recSet2(2)
                campos = recSet2(3)
                ' consultaini holds the FROM/WHERE tail plus the doc_comp filter, and it doubles
                ' as the flag tested once the reader is closed.
                consultaini = " " + recSet2(0) + " " + recSet2(1) + " AND A7.DOC_COMP = @doc_comp"

                While recSet2.Read()
                    campos = campos + ", " + recSet2(3)
                End While
            Else
                ' When the company has no layout, a single grey notice cell is drawn near the top
                ' left and consultaini is emptied, so no data query runs.
                Dim pdftable As New PdfPTable(1)
                pdftable.TotalWidth = GetDotsFromPixels(500)
                pdftable.SetWidths(New Single() {1.0F})
                pdftable.SpacingBefore = 1.0F
                pdftable.SpacingAfter = 1.0F
                Dim cellstitle As New PdfPCell
                cellstitle = pdf_text.CreateCenterAlignedCell("El servicio de impresión PDF no está habilitado para su empresa", 10, "NEG", "", "0")
                cellstitle.Colspan = 1
                cellstitle.Padding = 3.0F
                cellstitle.BorderColor = BaseColor.BLACK
                cellstitle.BackgroundColor = BaseColor.LIGHT_GRAY
                pdftable.AddCell(cellstitle)
                ' Rows 0 to 10 are written with the table's top-left corner at x = 50 px (36
                ' points) and y = 800 - 36 = 764 points, because PDF y grows upward from the page
                ' bottom.
                pdftable.WriteSelectedRows(0, 10, GetDotsFromPixels(50), 800 - GetDotsFromPixels(50), cb)
                consultaini = ""
            End If
            recSet2.Close()
            Sql2.Parameters.Clear()

            If consultaini <> "" Then

                ' The SELECT list and the table/criteria text come from the layout tables, and
                ' only the document key is passed as a parameter.
                consulta = "Select " & campos & consultaini
                Sql2.CommandText = consulta
                ' The document key is dctotoprint, then alias_tip_cons, then the prefix shown in
                ' CB_39.
                Sql2.Parameters.AddWithValue("@doc_comp", dctotoprint.ToString & alias_tip_cons & CB_39.Text)
                Sql2.Connection = datConnection2
                recSet2 = Sql2.ExecuteReader

                ' Only the first returned row is printed.
                If recSet2.HasRows Then

                    recSet2.Read()

                    ' Columns come in groups of four: value, layout code, number format, and a
                    ' fourth value passed in the slot where the page stamp passes "xlCenter". The
                    ' column count must be a multiple of four, otherwise i + 3 runs past the last
                    ' column; with 8 columns, i takes the values 0 and 4.
                    For i As Integer = 0 To recSet2.FieldCount - 2 Step 4

                        ' The layout code is read at fixed positions: 1-3 left, 5-8 top, 10-12
                        ' width, 18-20 font style, 22-23 size, 25-26 box mode and 28 a words flag.
                        ' For example, a left value of "050" gives 36 points.
                        izq = Mid(recSet2(i + 1), 1, 3)
                        arr = Mid(recSet2(i + 1), 5, 4)
                        ancho = Mid(recSet2(i + 1), 10, 3)
                        alto = Mid(recSet2(i + 1), 14, 3)
                        tipoletra = Mid(recSet2(i + 1), 18, 3)
                        let1 = Mid(recSet2(i + 1), 22, 2)
                        conCuadro = Mid(recSet2(i + 1), 25, 2)
                        ' "L" makes a numeric value print in words through Letras after flooring,
                        ' so 1234.56 is passed as 1234.
                        Dim longitud = Mid(recSet2(i + 1), 28, 1)

                        Dim pdftable As New PdfPTable(1)
                        Dim cellstitle As New PdfPCell
                        ' ancho is layout text that is converted implicitly to an integer pixel
                        ' width.
                        pdftable.TotalWidth = GetDotsFromPixels(ancho)
                        pdftable.SetWidths(New Single() {1.0F})
                        pdftable.SpacingBefore = 1.0F
                        pdftable.SpacingAfter = 1.0F
                        Dim separador_decimal As String
                        ' Only "##,##0.00" yields two decimals, and every other format yields
                        ' zero.
                        If recSet2(i + 2) = "##,##0.00" Then
                            separador_decimal = "2"
                        ElseIf recSet2(i + 2) = "##,##0." Or recSet2(i + 2) = "##,##0" Then
                            separador_decimal = "0"
                        Else
                            separador_decimal = "0"
                        End If

                        If IsNumeric(recSet2(i)) And longitud = "L" Then
                            cellstitle = pdf_text.CreateCenterAlignedCell(Letras(Math.Floor(recSet2(i))), let1, tipoletra, recSet2(i + 3), separador_decimal)
                        Else
                            cellstitle = pdf_text.CreateCenterAlignedCell(recSet2(i), let1, tipoletra, recSet2(i + 3), separador_decimal)
                        End If

                        cellstitle.Colspan = 1
                        cellstitle.Padding = 3.0F
                        ' "CC" draws a black box with a grey fill, "FB" draws a black border only,
                        ' and any other code uses a white border that does not show on a white
                        ' page.
                        If conCuadro = "CC" Then
                            cellstitle.BorderColor = BaseColor.BLACK
                            cellstitle.BackgroundColor = BaseColor.LIGHT_GRAY
                        Else
                            If conCuadro = "FB" Then
                                cellstitle.BorderColor = BaseColor.BLACK
                            Else
                                cellstitle.BorderColor = BaseColor.WHITE
                            End If
                        End If
                        pdftable.AddCell(cellstitle)
                        ' Placed like the notice: a top value of "0100" gives 72 points, so y =
                        ' 728.
                        pdftable.WriteSelectedRows(0, 10, GetDotsFromPixels(izq), 800 - GetDotsFromPixels(arr), cb)

                    Next i

                    'Paginación
                    'numero de paginas
                    Dim print_paginas As New PdfPTable(1)
                    ' The page stamp is 72 points wide at x = 482 and y = 800 - 756 = 44 points
                    ' near the bottom edge. It reuses tipoletra from the last field in the loop.
                    Dim cellsNSTAMP As New PdfPCell
                    print_paginas.TotalWidth = GetDotsFromPixels(100)
                    print_paginas.SetWidths(New Single() {1.0F})
                    print_paginas.SpacingBefore = 1.0F
                    print_paginas.SpacingAfter = 1.0F
                    cellsNSTAMP = pdf_text.CreateCenterAlignedCell("Página " & paginas_pdf.ToString & " de " & paginas_totales.ToString, 10, tipoletra, "xlCenter", "0")

                    print_paginas.AddCell(cellsNSTAMP)
                    print_paginas.WriteSelectedRows(0, 10, GetDotsFromPixels(670), 800 - GetDotsFromPixels(1050), cb)

                End If

                recSet2.Close()
                Sql2.Parameters.Clear()
                datConnection2.Close()
            Else
                datConnection2.Close()
            End If

    End Sub
    ''' <summary>
    ''' Converts layout pixels at 100 per inch into PDF points at 72 per inch, with Convert.ToInt32
    ''' rounding to the nearest whole number: 670 gives 482.4, which becomes 482.
    ''' </summary>
    Private Function GetDotsFromPixels(ByVal pPixels As Integer) As Integer
        Return Convert.ToInt32(pPixels * (72 / 100)) ' 72 DPI / 100 DPI = 0.72
    End Function


    ''' <summary>
    ''' Opens the help page in the default browser for three form modes and does nothing for any
    ''' other mode. If the start fails, control passes to the message below.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo Err_


        If nameform = "FACTURA" Then
            System.Diagnostics.Process.Start("http://www.help-center.example")
            Exit Sub
        End If
        If nameform = "COBRO" Then
            System.Diagnostics.Process.Start("http://www.help-center.example")
            Exit Sub
        End If

        If nameform = "ASIGNNOV" Then
            System.Diagnostics.Process.Start("http://www.help-center.example")

        End If

        Exit Sub
Err_:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' Option Compare Text makes these name tests case-insensitive. ND appears in two lists, but
    ''' the first matching branch wins, so ND shows SubMenu_3. Modes in no list show no submenu, and
    ''' ClearMemory runs for every mode.
    ''' </summary>
    Private Sub forms_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Text = "LIBERANDO MEMORIA"


        If (nameform = "FACTURA") Or (nameform = "PEDIDO") Or (nameform = "NC") Or (nameform = "NDE") Then

            SubMenu_2.Show()

        ElseIf (nameform = "COMPRA") Or (nameform = "O_COMPRA") Or (nameform = "AJUSTE") Or (nameform = "TRASLADO") _
        Or (nameform = "ND") Then

            SubMenu_3.Show()

        ElseIf (nameform = "GASTO") Or (nameform = "PAGO2") Or (nameform = "PAGO") Or (nameform = "COBRO") _
        Or (nameform = "ND") Then
            SubMenu_4.Show()

        End If

        ClearMemory()

    End Sub
    ''' <summary>
    ''' Loads bank codes from the local server's Banco table into the payment combos and returns an
    ''' empty string, or av_253 when the company has no banks. Each code is the DOCUMENT text from
    ''' character 6 onward, up to 14 characters, with trailing spaces trimmed.
    ''' </summary>
    Public Function cargar_bancos_local(ByVal company_funt As String, ByVal usuario_funt As String) As String

        ' The local connection string is rebuilt only when the connection is closed.
        If datConnection3.State = ConnectionState.Closed Then
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
        End If

        cargar_bancos_local = ""

        Sql3.Parameters.Clear()
        Sql3.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from Banco where COMPANY = @company"
        Sql3.Parameters.AddWithValue("@company", company_funt)
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader

        ' Both combos are cleared whenever rows exist, but they are refilled only in FACTURA mode.
        ' banco_seleccionado ends up holding the last code read.
        If recSet3.HasRows Then

            CB_30.Items.Clear()
            CB_59.Items.Clear()
            While recSet3.Read = True

                If nameform = "FACTURA" Then
                    CB_30.Items.Add(recSet3(0))
                    CB_59.Items.Add(recSet3(0))
                    banco_seleccionado = recSet3(0)
                End If


            End While

            ' A blank entry is appended so the user can leave the bank unselected.
            CB_30.Items.Add("")
            CB_59.Items.Add("")

        Else
            cargar_bancos_local = av_253
        End If

        recSet3.Close()
        Sql3.Parameters.Clear()
        datConnection3.Close()

    End Function
    ''' <summary>
    ''' Fills the bank combos from the stored procedure for the company and user, returning an empty
    ''' string or av_253 when nothing is returned. CB_30 is filled in every mode, CB_50 and CB_59
    ''' only in FACTURA mode, and CB_39 only in TRASLADO_C_B mode.
    ''' </summary>
    Public Function cargar_bancos(ByVal company_funt As String, ByVal usuario_funt As String) As String

        If datConnection.State = ConnectionState.Closed Then
            conexionppal()
        End If

        cargar_bancos = ""

        Sql.Parameters.Clear()
        Sql.CommandText = "exec spProcedimiento139 @company, @usuario"
        Sql.Parameters.AddWithValue("@company", company_funt)
        Sql.Parameters.AddWithValue("@usuario", usuario_funt)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then

            CB_30.Items.Clear()
            CB_59.Items.Clear()
            If nameform = "FACTURA" Then
                CB_50.Items.Clear()
            End If

            While recSet.Read = True

                CB_30.Items.Add(recSet(0))

                If nameform = "FACTURA" Then
                    CB_50.Items.Add(recSet(0))
                    CB_59.Items.Add(recSet(0))
                End If

                If nameform = "TRASLADO_C_B" Then
                    ' CB_39 is not cleared first, so every call appends to the items it already
                    ' holds.
                    CB_39.Items.Add(recSet(0))
                End If

            End While

            ' The blank choice is appended to CB_50 and CB_59 in every mode, even when they were
            ' not refilled.
            CB_50.Items.Add("")
            CB_59.Items.Add("")

        Else
            cargar_bancos = av_253
        End If

        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()

    End Function

    ''' <summary>
    ''' Results are returned through supplier_funct, precio_funt and invent_funt, and the function's
    ''' own value is always an empty string.
    ''' </summary>
    Public Function Last_query(ByVal codeProd_f As String) As String
        'esta funcion ayuda a averiguar el ultimo proveedor y ultimo precio de cada producto

        conexionppal()

        Sql.Parameters.Clear()
        ' TOP 1 with a descending DOC_COMP order picks the purchase with the highest document key.
        ' The third column sums CANT over every cr_view1 row for the product, whatever its
        ' movement type.
        Sql.CommandText = "SELECT TOP 1 A12.NAME, V1.[PRECIO], (Select sum(B.CANT) From [cr_view1] B Where B.PTO = V1.PTO GROUP BY B.PTO) " & _
            "From [cr_view1] V1, cr_table12 A12, cr_table16 A16 WHERE V1.PTO = @pto AND V1.MVTO = 'COMPRA' " & _
            "AND V1.COMPANY = A16.COMPANY AND A16.DOC_COMP = V1.DOC_COMP " & _
            "And A12.DOCUMENT = A16.COMPANY + A16.PROVEEDOR order by V1.DOC_COMP DESC"
        ' Product keys are stored with the company code prefixed.
        Sql.Parameters.AddWithValue("@pto", codempresa & codeProd_f)

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then

            recSet.Read()
            supplier_funct = recSet(0)
            precio_funt = recSet(1)
            invent_funt = recSet(2)

        Else

            ' When the product has no purchases, the outputs reset to an empty supplier, a price
            ' of 0 and a quantity of 0.
            supplier_funct = ""
            precio_funt = 0
            invent_funt = 0

        End If


        Last_query = ""

        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()

    End Function
    ''' <summary>
    ''' Cash payment: valid text is stored in value_bank2, shown with two decimals, and the totals
    ''' are recalculated. Empty text leaves value_bank2 unchanged.
    ''' </summary>
    Private Sub TB_60_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_60.Leave
        'Pagos en efectivo
        If TB_60.Text <> "" Then
            If IsNumeric(TB_60.Text) Then
                value_bank2 = TB_60.Text
                TB_60.Text = FormatNumber(value_bank2, 2)
                calcpaque()
            Else
                MessageBox.Show(av_111)
                TB_60.Text = ""
            End If
        End If


    End Sub
    ''' <summary>
    ''' The TB_54 and TB_55 Leave events run this same handler, so leaving them also reparses TB_36
    ''' and recalculates. Unlike the RTEIVA and RTEICA handlers, GASTO is not in the recalculating
    ''' list.
    ''' </summary>
    Private Sub TB_36_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_36.Leave, TB_54.Leave, _
    TB_55.Leave
        'retención en la fuente

        If TB_36.Text <> "" Then
            If IsNumeric(TB_36.Text) Then

                rte_fte = TB_36.Text
                TB_36.Text = FormatNumber(rte_fte, 2)
                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If

            Else
                MessageBox.Show(av_111)
                TB_36.Text = ""
            End If
        Else
            ' Empty text means no withholding, so the value is reset to 0 before recalculating.
            rte_fte = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the same parse, format and recalculate rule as the retention field, but stores the
    ''' value in rte_iva and also recalculates for GASTO.
    ''' </summary>
    Private Sub TB_37_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_37.Leave
        'RTEIVA
        If TB_37.Text <> "" Then
            If IsNumeric(TB_37.Text) Then
                rte_iva = TB_37.Text
                TB_37.Text = FormatNumber(rte_iva, 2)
                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" _
                Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If

            Else
                MessageBox.Show(av_111)
                TB_37.Text = ""
            End If
        Else
            rte_iva = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" _
            Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Follows the same rule again, storing the value in rte_ica.
    ''' </summary>
    Private Sub TB_38_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_38.Leave
        'rteica
        If TB_38.Text <> "" Then
            If IsNumeric(TB_38.Text) Then
                rte_ica = TB_38.Text
                TB_38.Text = FormatNumber(rte_ica, 2)
                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" _
            Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If
            Else
                MessageBox.Show(av_111)
                TB_38.Text = ""
            End If
        Else
            rte_ica = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" _
            Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Attached at run time by Color_Textbox and not through a Handles clause.
    ''' </summary>
    Private Sub TieneFoco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This procedure will handle the enter event of the text box this sub will get shared
        'with all the text boxes at once 
        'Use this code if you want to assign this proc to any text box 
        Dim actualbox As TextBox = CType(sender, TextBox)
        actualbox.BorderStyle = Windows.Forms.BorderStyle.Fixed3D


    End Sub
    Private Sub PierdeFoco(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This procedure will handle the leave event of the text box this sub will get shared
        'with all the text boxes at once 
        'Replace the value asigned to the back color of the text box,here your using just 'white'. 
        Dim actualbox As TextBox = CType(sender, TextBox)
        actualbox.BackColor = Color.White


    End Sub
    Private Sub TieneFocoCb(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This procedure will handle the enter event of the combo box this sub will get shared
        'with all the combo boxes at once 
        'Use this code if you want to assign this proc to any combo box 
        Dim actualbox As ComboBox = CType(sender, ComboBox)
        actualbox.FlatStyle = Windows.Forms.FlatStyle.Standard


    End Sub
    Private Sub PierdeFocoCb(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'This procedure will handle the leave event of the combo box this sub will get shared
        'with all the combo boxes at once 
        'Replace the value asigned to the back color of the combo box,here your using just 'white'. 
        Dim actualbox As ComboBox = CType(sender, ComboBox)
        actualbox.BackColor = Color.White


    End Sub
    ''' <summary>
    ''' Walks only the form's direct children, so boxes inside panels or group boxes get no
    ''' handlers. Each call attaches another copy of the handlers.
    ''' </summary>
    Sub Color_Textbox()
        Dim obj As Control
        For Each obj In Me.Controls 'This code perform loop for every ccontrols on the form 
            If TypeOf obj Is System.Windows.Forms.TextBox Then 'check whether the control type is textbox
                Dim actualbox As TextBox = CType(obj, TextBox)
                AddHandler actualbox.Enter, AddressOf TieneFoco
                AddHandler actualbox.Leave, AddressOf PierdeFoco

            End If
            If TypeOf obj Is System.Windows.Forms.ComboBox Then 'check whether the control type is combobox
                Dim actualbox As ComboBox = CType(obj, ComboBox)
                AddHandler actualbox.Enter, AddressOf TieneFocoCb
                AddHandler actualbox.Leave, AddressOf PierdeFocoCb

            End If
        Next
    End Sub
    ''' <summary>
    ''' Validates only in PRESTAMO mode. Numeric text stays exactly as typed and is neither stored
    ''' nor reformatted.
    ''' </summary>
    Private Sub TB_41_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_41.Leave

        If nameform = "PRESTAMO" Then
            If TB_41.Text <> "" Then

                If IsNumeric(TB_41.Text) Then
                Else
                    MessageBox.Show(av_111)
                    TB_41.Text = ""
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds the electronic invoice XML by handing the company, prefix (CB_39) and consecutive
    ''' number to the generator, and shows the text it returns.
    ''' </summary>
    Private Sub fact_elect()


        On Error GoTo Err_

        Me.Text = "POS Mobile Facturación Electrónica Generando xml..."

        Dim factura As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim number As String
        Dim prefix As String
        Dim url_DIAN As String
        Dim url_DIAN2 As String

        prefix = CB_39.Text
        number = consec


        ' Both environments pass the same endpoint and arguments and differ only in the final base
        ' address.
        Select Case tipo_ambiente
            Case "0"
                url_DIAN = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
                url_DIAN2 = "http://www.pos-vendor.example/"
                MsgBox(factura.consultar_POS_MOBILE(codempresa, prefix, number, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Fe0005_EXP", url_DIAN, "tomaURLdelSW", url_DIAN2))

            Case Else
                url_DIAN = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
                url_DIAN2 = "http://203.0.113.10/webService_21/"
                MsgBox(factura.consultar_POS_MOBILE(codempresa, prefix, number, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Fe0005_EXP", url_DIAN, "tomaURLdelSW", url_DIAN2))

        End Select


        Exit Sub
' The handler clears the main command, closes any open reader and connection, shows the error, and
' logs the form name, the last command text and the server, database and user.
Err_:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then

            datConnection.Close()
        End If
        Dim BD_information As String
        BD_information = "SERVER:" & ruta & " DATABASE:" & basedat & " USER:" & user
        MsgBox("error " & Err.Description)
        grabar_log(nameform, Sql.CommandText & " " & BD_information, "0")

    End Sub
    ''' <summary>
    ''' Follows the same flow as fact_elect for a payroll adjustment document, with a fixed
    ''' endpoint, a different document code and no environment switch.
    ''' </summary>
    Private Sub ajuste_nomina_elect()


        On Error GoTo Err_

        Me.Text = "POS Mobile Ajuste de Nómina Electrónica Generando xml..."

        Dim ajuste_nomina As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim number As String
        Dim prefix As String
        Dim url_DIAN As String

        prefix = CB_39.Text
        number = consec

        url_DIAN = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"

        MsgBox(ajuste_nomina.consultar_POS_MOBILE(codempresa, prefix, number, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Ne0003", url_DIAN, "tomaURLdelSW", "http://203.0.113.20/webService_21/"))

        Exit Sub
' Uses the same cleanup and logging as the invoice handler.
Err_:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then

            datConnection.Close()
        End If
        Dim BD_information As String
        BD_information = "SERVER:" & ruta & " DATABASE:" & basedat & " USER:" & user
        MsgBox("error " & Err.Description)
        grabar_log(nameform, Sql.CommandText & " " & BD_information, "0")

    End Sub
End Class
