' Builds PDF pages from a layout stored in the database, loads bank lists into combo boxes, looks
' up a product's latest purchase, and checks the withholding and bank amount boxes before
' re-running calcpaque. The routines share form-level connections, commands and readers
' (datConnection, Sql and recSet, plus their 2 and 3 variants). Each routine clears the
' parameters, opens, reads and closes its set in turn. Behaviour branches on nameform, and Option
' Compare Text makes that test, and every other string comparison here, case-insensitive. Results
' go back through form fields and combo boxes, and the functions return an error text that is
' empty on success.
Option Compare Text

Imports System.Drawing.Printing
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.ComponentModel
Imports WIA


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page onto cb in two passes on datConnection2. First it reads the layout definition
    ''' named codempresa &amp; nameform &amp; "PDF" &amp; print_fact_exp. Then it runs the data
    ''' query that definition describes, and places each returned field plus a "Página n de m"
    ''' footer.
    ''' </summary>
    Private Sub savepdf_paginas(ByVal print_fact_exp As String, ByVal alias_tip_cons As String, ByVal paginas_pdf As Integer, ByVal paginas_totales As Integer)
        'genera el formato de acuerdo a los parámetros generados por el usuario
        Dim idx As Integer

        'lee la consulta con el formato de impresion
        datConnection2.Open()
        ' One row comes back per field of the layout, in ORDER_REPORT order. Every row repeats the
        ' same header columns (tables, criteria, order by), and only FIELD_REPORT differs.
        Sql2.CommandText = "Select " & _
            "A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, " & _
            "A2.FIELD_REPORT " & _
            "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " & _
            "WHERE A1.NAME = @name AND " & _
            "A1.COMPANY = A2.COMPANY AND " & _
            "A1.COMPANY = @company AND " & _
            "A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        Sql2.Parameters.Clear()
        Sql2.Parameters.AddWithValue("@name", codempresa & nameform & "PDF" & print_fact_exp)
        Sql2.Parameters.AddWithValue("@company", "" & codempresa)
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader()
        Sql2.Parameters.Clear()
        ' Key of the document being printed, bound later to @doc_comp; it joins dctotoprint, the
        ' alias and the current text of CB_39 with no separator.
        Dim doc_comp As String = dctotoprint.ToString + alias_tip_cons + CB_39.Text
        If recSet2.HasRows Then
            recSet2.Read()

            'actualiza las variables con la información tomada de la base de datos
            orderbyfin = recSet2.Item(2)
            ' The first row seeds the field list, and the loop below appends the FIELD_REPORT of
            ' every later row after a comma, so three rows give "f1, f2, f3".
            campos = recSet2.Item(3)

            'conformo la primera parte de la consulta
            consultaini = " " + _
            recSet2.Item(0) + " " + _
            recSet2.Item(1) + _
            " AND A7.DOC_COMP = @doc_comp"
            While recSet2.Read
                campos = campos + ", " + recSet2.Item(3)
            End While
        Else
            ' With no layout defined for this company and form, a grey boxed notice is drawn near
            ' the top of the page instead of any data.
            Dim tabla4 As New PdfPTable(1)
            Dim detalle_4 As New PdfPCell

            tabla4.TotalWidth = GetDotsFromPixels(500)
            tabla4.SetWidths(New Single() {1})
            tabla4.SpacingBefore = 1
            tabla4.SpacingAfter = 1

            detalle_4 = pdf_text.CreateCenterAlignedCell("El servicio de impresión PDF no está habilitado para su empresa", 10, "NEG", "", "0")
            detalle_4.Colspan = 1
            detalle_4.Padding = 3
            detalle_4.BorderColor = BaseColor.BLACK
            detalle_4.BackgroundColor = BaseColor.LightGray
            tabla4.AddCell(detalle_4)
            ' The y position is counted down from 800, so a top offset of 30 becomes 800 - 22 =
            ' 778.
            tabla4.WriteSelectedRows(0, 10, GetDotsFromPixels(20), 800 - GetDotsFromPixels(30), cb)
            consultaini = ""
        End If
        recSet2.Close()

        ' An empty consultaini means no layout query was built, so nothing more is run or drawn.
        If consultaini = "" Then datConnection2.Close() : Exit Sub

        'conformo la consulta completa 
        consulta = "Select " & campos & consultaini

        'lee la consulta
        Sql2.CommandText = consulta
        Sql2.Parameters.Clear()
        Sql2.Parameters.AddWithValue("@doc_comp", doc_comp)
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader()
        Sql2.Parameters.Clear()
        ' Only the first row of the data query is used; all fields for the page come from its
        ' columns.
        If recSet2.HasRows Then
            recSet2.Read()

            'lee las coordenadas y dimensiones de los campos a ubicar
            For idx = 0 To recSet2.FieldCount - 2 Step 4

                ' The position string is fixed-width with one separator between slots. For "020
                ' 0150 200 020 NEG 10 CC L" it gives x 020, y 0150, width 200, height 020, font
                ' type NEG, size 10, box CC and alignment L.
                izq = Mid((recSet2.Item(idx + 1)), 1, 3) 'coordenada x
                arr = Mid((recSet2.Item(idx + 1)), 5, 4) 'coordenada y
                ancho = Mid((recSet2.Item(idx + 1)), 10, 3)
                alto = Mid((recSet2.Item(idx + 1)), 14, 3)
                tipoletra = Mid((recSet2.Item(idx + 1)), 18, 3)
                let1 = Mid((recSet2.Item(idx + 1)), 22, 2)
                conCuadro = Mid((recSet2.Item(idx + 1)), 25, 2)
                Dim alineacion As String = Mid((recSet2.Item(idx + 1)), 28, 1)

                'ubico los campos sobre el formato
                Dim tabla1 As New PdfPTable(1)
                Dim detalle_1 As New PdfPCell

                tabla1.TotalWidth = GetDotsFromPixels(ancho)
                tabla1.SetWidths(New Single() {1})
                tabla1.SpacingBefore = 1
                tabla1.SpacingAfter = 1

                'variable del tipo de moneda
                Dim tip_mon As String

                'Evaluacion para el numero de decimales
                If (recSet2.Item(idx + 2)) = "##,##0.00" Then
                    tip_mon = "2"
                ElseIf (recSet2.Item(idx + 2)) = "##,##0." Or (recSet2.Item(idx + 2)) = "##,##0" Then
                    tip_mon = "0"
                Else
                    tip_mon = "0"
                End If
                'invoca la función que genera la tabla nuevamente de acuerdo a los parámetros dados
                If IsNumeric(recSet2.Item(idx)) And alineacion = "L" Then
                    detalle_1 = pdf_text.CreateCenterAlignedCell(Letras(Math.Floor(CDbl(recSet2.Item(idx)))), let1, tipoletra, recSet2.Item(idx + 3), tip_mon)
                Else
                    detalle_1 = pdf_text.CreateCenterAlignedCell(recSet2.Item(idx), let1, tipoletra, recSet2.Item(idx + 3), tip_mon)
                End If
                detalle_1.Colspan = 1
                detalle_1.Padding = 3
                ' CC draws a black border on grey, FB a black border only, and any other code a
                ' white border.
                If conCuadro = "CC" Then
                    detalle_1.BorderColor = BaseColor.BLACK
                    detalle_1.BackgroundColor = BaseColor.LightGray
                ElseIf conCuadro = "FB" Then
                    detalle_1.BorderColor = BaseColor.BLACK
                Else
                    detalle_1.BorderColor = BaseColor.WHITE
                End If
                tabla1.AddCell(detalle_1)
                ' Example: x 020 and y 0150 land at 14 and 800 - 108 = 692 dots.
                tabla1.WriteSelectedRows(0, 10, GetDotsFromPixels(izq), 800 - GetDotsFromPixels(arr), cb)

            Next
            Dim tabla As New PdfPTable(1)
            Dim detalle As New PdfPCell

            tabla.TotalWidth = GetDotsFromPixels(100)
            tabla.SetWidths(New Single() {1})
            tabla.SpacingBefore = 1
            tabla.SpacingAfter = 1

            ' The footer reuses the font type of the last field in the loop and sits at 482, 800 -
            ' 756 = 44.
            detalle = pdf_text.CreateCenterAlignedCell("Página " & paginas_pdf.ToString & " de " & paginas_totales.ToString, 10, tipoletra, "xlCenter", "0")
            tabla.AddCell(detalle)
            tabla.WriteSelectedRows(0, 10, GetDotsFromPixels(670), 800 - GetDotsFromPixels(1050), cb)
        End If
        recSet2.Close()
        datConnection2.Close()

    End Sub
    ''' <summary>
    ''' Multiplies by 0.72 and rounds to the nearest integer, so 500 gives 360 and 20 gives 14
    ''' (14.4).
    ''' </summary>
    Private Function GetDotsFromPixels(ByVal pPixels As Integer) As Integer
        'creo la funcion para poder trabajar en dots (puntos)
        Return System.Convert.ToInt32(0.72 * pPixels) 'comvertir pixeles a dots
    End Function
    ''' <summary>
    ''' Opens the help page for three form names and does nothing for any other. If starting the
    ''' process fails, control jumps to L0 and a message box appears.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo L0
        If nameform = "FACTURA" Then
            Diagnostics.Process.Start("http://www.help-center.example")
            Exit Sub
        End If
        If nameform = "COBRO" Then
            Diagnostics.Process.Start("http://www.help-center.example")
            Exit Sub
        End If
        If nameform = "ASIGNNOV" Then
            Diagnostics.Process.Start("http://www.help-center.example")
            Exit Sub
        End If
        Exit Sub
L0:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub
    ''' <summary>
    ''' When the form closes, the submenu that matches nameform is shown again, then ClearMemory
    ''' runs. A name listed in none of the groups shows no menu.
    ''' </summary>
    Private Sub forms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Text = "LIBERANDO MEMORIA"
        If nameform = "FACTURA" Or nameform = "PEDIDO" Or nameform = "NC" Or nameform = "NDE" Then
            SubMenu_2.Show()
        ElseIf nameform = "COMPRA" Or nameform = "O_COMPRA" Or nameform = "AJUSTE" Or nameform = "TRASLADO" Or nameform = "ND" Then
            SubMenu_3.Show()
        ElseIf nameform = "GASTO" Or nameform = "PAGO2" Or nameform = "PAGO" Or nameform = "COBRO" Or nameform = "ND" Then
            SubMenu_4.Show()
        End If
        ClearMemory()

    End Sub
    ''' <summary>
    ''' Lists bank codes from the local server's master catalog: characters 6 to 19 of DOCUMENT,
    ''' with trailing spaces trimmed. The connection string is rebuilt only while datConnection3 is
    ''' closed. A company with no banks returns av_253 and leaves the combos as they were.
    ''' </summary>
    Public Function cargar_bancos_local(ByVal company_funt As String, ByVal usuario_funt As String) As String
        If datConnection3.State = ConnectionState.Closed Then
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()
        End If
        Dim text_erro As String = ""
        Sql3.CommandText = "Select RTRIM(substring(DOCUMENT,6,14)) from Banco where COMPANY = @company"
        Sql3.Parameters.Clear()
        Sql3.Parameters.AddWithValue("@company", "" & company_funt)
        Sql3.Connection = datConnection3
        recSet3 = Sql3.ExecuteReader()
        Sql3.Parameters.Clear()
        If recSet3.HasRows Then
            CB_30.Items.Clear()
            CB_59.Items.Clear()
            ' Items are added only when nameform is FACTURA, yet both combos were already cleared.
            ' banco_seleccionado ends as the last bank read.
            While recSet3.Read

                If nameform = "FACTURA" Then
                    CB_30.Items.Add(recSet3(0))
                    CB_59.Items.Add(recSet3(0))
                    banco_seleccionado = recSet3(0)
                End If
            End While
            ' The blank entry added last lets the user choose no bank.
            CB_30.Items.Add("")
            CB_59.Items.Add("")
        Else
            text_erro = av_253
        End If
        recSet3.Close()
        datConnection3.Close()
        Return text_erro
    End Function
    ''' <summary>
    ''' Loads banks from spProcedimiento139 for the company and user on the main connection, opening
    ''' it through conexionppal when closed. CB_30 receives every bank for any form name, CB_50 and
    ''' CB_59 only for FACTURA, and CB_39 only for TRASLADO_C_B.
    ''' </summary>
    Public Function cargar_bancos(ByVal company_funt As String, ByVal usuario_funt As String) As String
        If datConnection.State = ConnectionState.Closed Then conexionppal()
        Dim text_erro As String = ""
        Sql.CommandText = "exec spProcedimiento139 @company, @usuario"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@company", "" & company_funt)
        Sql.Parameters.AddWithValue("@usuario", "" & usuario_funt)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            CB_30.Items.Clear()
            CB_59.Items.Clear()
            If nameform = "FACTURA" Then CB_50.Items.Clear()

            While recSet.Read
                CB_30.Items.Add(recSet(0))
                If nameform = "FACTURA" Then
                    CB_50.Items.Add(recSet(0))
                    CB_59.Items.Add(recSet(0))
                End If
                If nameform = "TRASLADO_C_B" Then CB_39.Items.Add(recSet(0))
            End While
            CB_50.Items.Add("")
            CB_59.Items.Add("")
        Else
            text_erro = av_253
        End If
        recSet.Close()
        datConnection.Close()
        Return text_erro
    End Function
    ''' <summary>
    ''' Finds the newest purchase of product codempresa &amp; codeProd_f by taking the top DOC_COMP
    ''' in descending order. It returns that supplier's name and price, plus the summed CANT of
    ''' every cr_view1 row for the product, in supplier_funct, precio_funt and invent_funt. It calls
    ''' conexionppal every time, and its return text is always empty.
    ''' </summary>
    Public Function Last_query(ByVal codeProd_f As String) As String
        conexionppal()
        Sql.CommandText = "SELECT TOP 1 A12.NAME, V1.[PRECIO], " & _
            "(Select sum(B.CANT) From [cr_view1] B Where B.PTO = V1.PTO GROUP BY B.PTO) " & _
            "From [cr_view1] V1, cr_table12 A12, cr_table16 A16 " & _
            "WHERE V1.PTO = @pto AND " & _
            "V1.MVTO = 'COMPRA' AND " & _
            "V1.COMPANY = A16.COMPANY AND " & _
            "A16.DOC_COMP = V1.DOC_COMP And " & _
            "A12.DOCUMENT = A16.COMPANY + A16.PROVEEDOR order by V1.DOC_COMP DESC"
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@pto", codempresa & codeProd_f)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            supplier_funct = recSet(0)
            precio_funt = recSet(1)
            invent_funt = recSet(2)
        Else
            ' With no purchase on record, the outputs are reset so values from an earlier product
            ' do not carry over.
            supplier_funct = ""
            precio_funt = 0
            invent_funt = 0
        End If
        Dim text_erro As String = ""
        recSet.Close()
        datConnection.Close()
        Return text_erro
    End Function
    ''' <summary>
    ''' An empty box is left alone. A numeric entry is stored in value_bank2 and shown with two
    ''' decimals, for example 1500 as "1,500.00", and totals are recalculated; other text shows
    ''' av_111 and is cleared.
    ''' </summary>
    Private Sub TB_60_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_60.Leave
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
    ''' Leaving TB_54 or TB_55 also runs this check, but only on the text of TB_36. Totals are
    ''' recalculated for the listed form names, which here do not include GASTO, unlike TB_37 and
    ''' TB_38.
    ''' </summary>
    Private Sub TB_36_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_36.Leave, TB_54.Leave, TB_55.Leave
        If TB_36.Text <> "" Then

            If IsNumeric(TB_36.Text) Then
                rte_fte = TB_36.Text
                ' The reformatted text, such as "1,234.50", still passes IsNumeric, so leaving the
                ' box again repeats the same path.
                TB_36.Text = FormatNumber(rte_fte, 2)

                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If
            Else
                MessageBox.Show(av_111)
                TB_36.Text = ""
            End If
        Else
            ' Clearing the box zeroes this withholding and recalculates totals, as TB_37 does.
            rte_fte = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as TB_36 but stores rte_iva, and also recalculates for GASTO.
    ''' </summary>
    Private Sub TB_37_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_37.Leave
        If TB_37.Text <> "" Then

            If IsNumeric(TB_37.Text) Then
                rte_iva = TB_37.Text
                TB_37.Text = FormatNumber(rte_iva, 2)
                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If
            Else
                MessageBox.Show(av_111)
                TB_37.Text = ""
            End If
        Else
            rte_iva = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as TB_37 but stores rte_ica.
    ''' </summary>
    Private Sub TB_38_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_38.Leave
        If TB_38.Text <> "" Then

            If IsNumeric(TB_38.Text) Then
                rte_ica = TB_38.Text
                TB_38.Text = FormatNumber(rte_ica, 2)
                If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                    calcpaque()
                End If
            Else
                MessageBox.Show(av_111)
                TB_38.Text = ""
            End If
        Else
            rte_ica = 0
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Or nameform = "COMPRA" Or nameform = "ND" Or nameform = "GASTO" Or nameform = "NUEVO_GASTO" Then
                calcpaque()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter handler attached by Color_Textbox; it gives the focused box a 3D border.
    ''' </summary>
    Private Sub TieneFoco(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oTB As TextBox = sender
        oTB.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub PierdeFoco(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oTB As TextBox = sender
        oTB.BackColor = System.Drawing.Color.White
    End Sub
    ''' <summary>
    ''' Enter handler for combo boxes; it sets the standard flat style.
    ''' </summary>
    Private Sub TieneFocoCb(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oCb As ComboBox = sender
        oCb.FlatStyle = System.Windows.Forms.FlatStyle.Standard
    End Sub
    Private Sub PierdeFocoCb(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oCb As ComboBox = sender
        oCb.BackColor = System.Drawing.Color.White
    End Sub
    ''' <summary>
    ''' Attaches the focus handlers to the text and combo boxes that sit directly on the form;
    ''' Me.Controls does not reach controls held inside panels or group boxes.
    ''' </summary>
    Public Sub Color_Textbox()
        For Each C As Control In Me.Controls
            If TypeOf C Is TextBox Then
                Dim TB As TextBox = C
                AddHandler TB.Enter, AddressOf TieneFoco
                AddHandler TB.Leave, AddressOf PierdeFoco
            End If
            If TypeOf C Is ComboBox Then
                Dim oCombo As ComboBox = C
                AddHandler oCombo.Enter, AddressOf TieneFocoCb
                AddHandler oCombo.Leave, AddressOf PierdeFocoCb
            End If
        Next
    End Sub
End Class
