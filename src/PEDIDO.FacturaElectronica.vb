Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_16_Leave(sender As Object, e As System.EventArgs) Handles TB_16.Leave
        On Error GoTo err_Renamed
        ' When TAAB is set, the lookup is skipped and control jumps straight to AA, which only
        ' resets filaini to 0.
        If TAAB Then GoTo AA
        ' Text that is not a number ends the handler with no message. Empty text also leaves here,
        ' because IsNumeric("") is False.
        If Not IsNumeric(TB_16.Text) Then Exit Sub
        ' Invoices and orders need a customer in Lb_12 before searching, because Lb_12 is sent to
        ' the procedure as its fourth parameter.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And Lb_12.Text = "" Then
            MsgBox(av_115)
            Exit Sub
        End If
        ' A True result from validacionSQL returns focus to TB_16 and stops the search before any
        ' connection is opened.
        If validacionSQL(TB_16.Text, av_154) = True Then
            TB_16.Focus()
            Exit Sub
        End If

        If TB_16.Text = "" Then Exit Sub
        conexionppal()
        ' fromcontrl and tabla are shared fields set by form mode: cr_table5 for the purchase and
        ' sales modes, cr_table11 for PAGO2 and NUEVO_GASTO. Any other mode leaves both with
        ' whatever values they held before.
        If nameform = "COMPRA" Or nameform = "TRASLADO" Or nameform = "NC" Or nameform = "NDE" Or nameform = "ND" Or nameform = "AJUSTE" Or nameform = "ASIGNNOV" Or nameform = "O_COMPRA" Then
            fromcontrl = "TB_16"
            tabla = "cr_table5"
        ElseIf nameform = "FACTURA" Or nameform = "PEDIDO" Then
            fromcontrl = "TB_16"
            tabla = "cr_table5"
        ElseIf nameform = "PAGO2" Or nameform = "NUEVO_GASTO" Then
            fromcontrl = "TB_16"
            tabla = "cr_table11"
        End If
        ' The procedure receives the mode, company, typed text, customer, company type and the
        ' control name, all as VarChar.
        Sql.CommandText = "exec spProcedimiento95 @camp1,@camp2,@camp3,@camp4,@camp5,@camp7 "
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nameform
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_16.Text
        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = tipoemp
        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = fromcontrl
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            ' Old results are removed on every search. Columns are rebuilt only while the list is
            ' hidden, so a list that is already showing keeps its layout and width.
            rrLbx_3.Items.Clear()
            If rrLbx_3.Visible = False Then
                rrLbx_3.Columns.Clear()
                rrLbx_3.Visible = True
                rrLbx_3.Left = 0
                rrLbx_3.Top = TB_16.Top + 26
                rrLbx_3.Width = rLbx_2.Width
                rrLbx_3.Columns.Add("DOCUMENT ", 100)
                rrLbx_3.Columns.Add("NOMBRE", 450)
                ' The header count follows the mode. FACTURA and PEDIDO get four extra columns,
                ' filled from fields 2 to 5 below. Any other mode except PAGO2 gets one extra
                ' column.
                If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                    rrLbx_3.Columns.Add(av_161, 100)
                    rrLbx_3.Columns.Add(av_162, 100)
                    rrLbx_3.Columns.Add(av_163, 100)
                    rrLbx_3.Columns.Add(av_213, 100)
                ElseIf nameform <> "PAGO2" Then
                    rrLbx_3.Columns.Add(av_163, 100)
                End If
            End If

            While recSet.Read
                Dim Item As New ListViewItem(recSet(0).ToString)
                Item.SubItems.Add(recSet(1))
                ' The subitems mirror the headers. PAGO2 and NUEVO_GASTO rows carry only the code
                ' and the name.
                If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                    Item.SubItems.Add(recSet(2))
                    Item.SubItems.Add(recSet(3))
                    Item.SubItems.Add(recSet(4))
                    Item.SubItems.Add(recSet(5))
                ElseIf nameform <> "PAGO2" And nameform <> "NUEVO_GASTO" Then
                    Item.SubItems.Add(recSet(2))
                End If
                rrLbx_3.Items.Add(Item)
            End While
        Else
            ' When nothing matches, a message is shown and the list is hidden. In O_COMPRA mode,
            ' focus then moves on to TB_8.
            MsgBox(av_84)
            If nameform = "O_COMPRA" Then
                TB_8.Focus()
            End If
            rrLbx_3.Visible = False
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
' The error path resets the shared command, reader and connection, then falls through to AA, so
' filaini is also reset after an error.
err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
AA:
        filaini = 0

    End Sub
    Private Sub TB_41_Leave(sender As Object, e As System.EventArgs) Handles TB_41.Leave
        ' The check runs only in PRESTAMO mode. Text that is not a number is cleared after the
        ' warning.
        If nameform = "PRESTAMO" And TB_41.Text <> "" Then
            If Not IsNumeric(TB_41.Text) Then
                MessageBox.Show(av_111)
                TB_41.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' The document's series (CB_39) and number (consec) are sent to
    ''' GeneraXmlData.consultar_POS_MOBILE, and the service's reply is shown as is. The title bar
    ''' keeps the progress text after this call.
    ''' </summary>
    Private Sub fact_elect()

        On Error GoTo err_Renamed
        Me.Text = "POS Mobile Facturación Electrónica Generando xml..."
        Dim Fact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim tipo_comprobante As String = CB_39.Text
        Dim consec_doc As String = consec

        Dim URL As String = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        ' Both branches pass the same arguments except the last one, the base address. Which
        ' branch runs depends only on whether tipo_ambiente is "0".
        If tipo_ambiente <> "0" Then
            URL = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            Dim response As String = Fact.consultar_POS_MOBILE(codempresa, tipo_comprobante, consec_doc, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Fe0005_EXP", URL, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
            MsgBox(response)
        Else
            Dim response As String = Fact.consultar_POS_MOBILE(codempresa, tipo_comprobante, consec_doc, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Fe0005_EXP", URL, "tomaURLdelSW", "http://ws.example/")
            MsgBox(response)
        End If
        Exit Sub
' Before the error text is shown, the shared query objects are reset the same way as in the lookup
' handlers.
err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
ir:
    End Sub
    ''' <summary>
    ''' This follows the pattern of fact_elect with a single endpoint and a different layout code.
    ''' The document type still comes from CB_39.
    ''' </summary>
    Private Sub ajuste_nomina_elect()
        On Error GoTo err_Renamed
        Me.Text = "POS Mobile Ajuste de Nómina Electrónica Generando xml..."
        Dim Fact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim tipo_comprobante As String = CB_39.Text
        Dim consec_doc As String = consec
        Dim URL As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"

        Dim response As String = Fact.consultar_POS_MOBILE(codempresa, tipo_comprobante, consec_doc, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Ne0003", URL, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
        MsgBox(response)

        Exit Sub
err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
ir:

    End Sub
    ''' <summary>
    ''' This is the same call as nomina_elect, except that the fourth argument is "G" instead of
    ''' "nada" and a different layout code is passed.
    ''' </summary>
    Private Sub doc_sop_elect()
        On Error GoTo err_Renamed
        Me.Text = "POS Mobile Documento Soporte Electrónico Generando xml..."
        Dim Fact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim tipo_comprobante As String = CB_39.Text
        Dim consec_doc As String = consec
        Dim URL As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"

            Dim response As String = Fact.consultar_POS_MOBILE(codempresa, tipo_comprobante, consec_doc, "G", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Doc_Sop_1", URL, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
            MsgBox(response)

        Exit Sub
err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
ir:
    End Sub
    ''' <summary>
    ''' This uses the same endpoint as ajuste_nomina_elect, with its own layout code.
    ''' </summary>
    Private Sub nomina_elect()
        On Error GoTo err_Renamed
        Me.Text = "POS Mobile Nómina Electrónica Generando xml..."
        Dim Fact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim tipo_comprobante As String = CB_39.Text
        Dim consec_doc As String = consec
        Dim URL As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"

        Dim response As String = Fact.consultar_POS_MOBILE(codempresa, tipo_comprobante, consec_doc, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Fe0009", URL, "tomaURLdelSW", "http://203.0.113.20/webService_21/")
            MsgBox(response)

        Exit Sub
err_Renamed:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
ir:
    End Sub
    ''' <summary>
    ''' The PDF at NombreArchivo, written by Print_Pdf, is turned into Base64 by
    ''' SINC.ConvertFileToBase64. It is then sent with the recipient list to Add_pdf_to_server,
    ''' which is told to send the e-mail. If the file is missing, only the error message av_320 is
    ''' shown.
    ''' </summary>
    Private Sub enviar_pdf(ByVal prefijo As String, ByVal number_1 As String, ByVal correos_1 As String)
        On Error GoTo err_Renamed
        exists = IO.File.Exists(Me.NombreArchivo)
        If exists = True Then
            On Error GoTo err_Renamed
            Me.Text = "POS Mobile converting pdf to BASE64..."
            Dim base64 As String = SINC.ConvertFileToBase64(Me.NombreArchivo)
            Me.Text = "POS Mobile Saving pdf in server and sending e-mail..."
            Dim Fact As New generaxml_data.facturaDIAN.GeneraXmlData
            Dim URL As String = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
            Dim Type_doc As String = ""
            ' Mode maps to type code: FACTURA gives FE, NC gives NC, NDE gives ND, NUEVO_GASTO
            ' gives NO and AJUSTE_ANE gives NOA. Any other mode sends an empty type.
            If nameform = "FACTURA" Then
                Type_doc = "FE"
            ElseIf nameform = "NC" Then
                Type_doc = "NC"
            ElseIf nameform = "NDE" Then
                Type_doc = "ND"
            ElseIf nameform = "NUEVO_GASTO" Then
                Type_doc = "NO"
            ElseIf nameform = "AJUSTE_ANE" Then
                Type_doc = "NOA"
            End If
            Dim response_pdf As String = Fact.Add_pdf_to_server(codempresa, number_1, prefijo, correos_1, Type_doc, "YOUR_SERVICE_KEY", base64, Swb, "send_email", URL, "http://203.0.113.10/webService_21/")

            ' The normal title is restored only after a successful upload. On the error path, the
            ' progress text stays in the title bar.
            Me.Text = titulo
            MessageBox.Show(response_pdf, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show(av_320, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Exit Sub
err_Renamed:
        MsgBox("error " & Err.Description)

    End Sub
    Private Sub TB_56_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TB_56.MouseDoubleClick
        ' The start and end dates live in fecha_ini_nom and fecha_fin_nom. TB_56_Leave reads them
        ' when it writes the line, so a double-click sets both the field and the shown text.
        fecha_fin_nom = Date.Now
        TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
    End Sub
    Private Sub TB_6_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TB_6.MouseDoubleClick
        fecha_ini_nom = Date.Now
        TB_6.Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
    End Sub
    Private Sub TB_56_Leave(sender As Object, e As System.EventArgs) Handles TB_56.Leave
        ' An empty box leaves everything unchanged. Text that is not a date is cleared after a
        ' warning.
        If TB_56.Text = "" Then Exit Sub
        If Not IsDate(TB_56.Text) Then
            MessageBox.Show(av_111)
            TB_56.Text = ""
            Exit Sub
        End If
        ' The text is converted to a date and shown again in a fixed format. For example, text the
        ' current culture reads as 5 March 2024 at 9:05 becomes "2024-03-05 09:05".
        fecha_fin_nom = TB_56.Text
        TB_56.Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
        ' A line is written only in NUEVO_GASTO or AJUSTE_ANE mode, and only when a code has been
        ' chosen, val1 is set and a series is selected in CB_39.
        If (nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE") And codeProd <> "" And val1 <> Nothing And CB_39.Text <> "" Then
            ' An empty indexlistv means a new line. Otherwise the row chosen in
            ' rrLbx_5_SelectedIndexChanged is overwritten. The new row number is the count plus
            ' one, so with 4 rows the new row is numbered 5.
            If indexlistv = "" Then
                Dim Item As New ListViewItem(rrLbx_5.Items.Count + 1)
                Item.SubItems.Add(codeProd)
                Item.SubItems.Add(TB_16.Text)
                Item.SubItems.Add(Trim(TB_10.Text))
                Item.SubItems.Add(FormatNumber(val1, 2))
                Item.SubItems.Add(FormatNumber(val4, 2))
                Item.SubItems.Add(FormatNumber(val5, 2))
                ' The column 7 total is quantity times price. For example, 3 × 12.5 gives "37.50".
                ' The columns follow the order that rrLbx_5_SelectedIndexChanged reads back.
                Item.SubItems.Add(FormatNumber(val4 * val5, 2))
                Item.SubItems.Add(Format(fecha_ini_nom, "yyyy-MM-dd HH:mm"))
                Item.SubItems.Add(Format(fecha_fin_nom, "yyyy-MM-dd HH:mm"))
                rrLbx_5.Items.Add(Item)
                rrLbx_5.Items(rrLbx_5.Items.Count - 1).EnsureVisible()
                ' Clearing codeProd makes the condition above fail on the next Leave, so the same
                ' line cannot be added twice.
                codeProd = ""
                TB_16.Text = ""
                TB_10.Text = ""
                TB_5.Text = ""
                TB_6.Text = ""
                TB_8.Text = ""
                TB_9.Text = ""
                TB_56.Text = ""
                ' recalcular_base_sp runs only when a line is added. Both paths then run
                ' calcpaque.
                recalcular_base_sp() 'CambiosConta (recalcular bases sp)
            ElseIf rrLbx_5.SelectedItems.Count > 0 Then
                rrLbx_5.SelectedItems(0).SubItems(1).Text = codeProd
                rrLbx_5.SelectedItems(0).SubItems(2).Text = TB_16.Text
                rrLbx_5.SelectedItems(0).SubItems(3).Text = Trim(TB_10.Text)
                rrLbx_5.SelectedItems(0).SubItems(4).Text = FormatNumber(val1, 2)
                rrLbx_5.SelectedItems(0).SubItems(5).Text = FormatNumber(val4, 2)
                rrLbx_5.SelectedItems(0).SubItems(6).Text = FormatNumber(val5, 2)
                rrLbx_5.SelectedItems(0).SubItems(7).Text = FormatNumber(val4 * val5, 2)
                rrLbx_5.SelectedItems(0).SubItems(8).Text = Format(fecha_ini_nom, "yyyy-MM-dd HH:mm")
                rrLbx_5.SelectedItems(0).SubItems(9).Text = Format(fecha_fin_nom, "yyyy-MM-dd HH:mm")
                codeProd = ""
                TB_16.Text = ""
                TB_10.Text = ""
                TB_5.Text = ""
                TB_6.Text = ""
                TB_8.Text = ""
                TB_9.Text = ""
                TB_56.Text = ""
            End If
            ' Clearing indexlistv ends edit mode, so the next entry becomes a new line.
            indexlistv = ""
            calcpaque()
            TB_10.Focus()
        End If
    End Sub
    Private Sub CB_31_Leave(sender As Object, e As System.EventArgs) Handles CB_31.Leave
        ' On an invoice where CB_31 is "0", an extra block is laid out under Lb_15. Each row's Top
        ' is the row above plus its height, and the note sits 30 pixels lower.
        If nameform = "FACTURA" And CB_31.Text = "0" Then
            ' The labels line up with rLb_15 on the left, and each value control starts where its
            ' label ends.
            rLb_58.Top = Lb_15.Top + Lb_15.Height + 30
            rLb_58.Left = rLb_15.Left
            rLb_58.Text = av_451
            rLb_58.Width = rLb_15.Width + 60
            Lb_58.Top = Lb_15.Top + Lb_15.Height + 30
            Lb_58.Left = rLb_58.Left + rLb_58.Width
            Lb_58.Width = Lb_15.Width - 40
            rLb_59.Top = rLb_58.Top + Lb_58.Height
            rLb_59.Left = rLb_58.Left
            rLb_59.Text = av_449
            rLb_59.Width = rLb_58.Width
            CB_59.Top = Lb_58.Top + Lb_58.Height
            CB_59.Left = Lb_58.Left
            CB_59.Width = Lb_58.Width
            rLb_60.Width = rLb_59.Width
            rLb_60.Top = CB_59.Top + CB_59.Height
            rLb_60.Left = rLb_59.Left
            rLb_60.Text = av_450
            TB_60.Top = CB_59.Top + CB_59.Height
            TB_60.Left = CB_59.Left
            TB_60.Width = CB_59.Width
            Label1.Left = rLb_60.Left
            Label1.Top = TB_60.Top + TB_60.Height + 30
            Label1.Width = rLb_60.Width + TB_60.Width
            Label1.Text = av_452
            Label1.Visible = True
            rLb_58.Visible = True
            rLb_59.Visible = True
            rLb_60.Visible = True
            CB_59.Visible = True
            Lb_58.Visible = True
            TB_60.Visible = True
        Else
            ' Any other case hides the block and resets value_bank2 to 0, so no amount is left
            ' from the hidden controls.
            value_bank2 = 0
            rLb_58.Visible = False
            rLb_59.Visible = False
            rLb_60.Visible = False
            CB_59.Visible = False
            Lb_58.Visible = False
            TB_60.Visible = False
            Label1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Writes the current document (number dctotoprint, series CB_39) to the PDF file NombreArchivo in
    ''' the company's folder, items_factura lines a page: on each page the logo (D1, Logo.jpg) and the
    ''' QR image (D2, LOGO2.png) where the form's PDF rows of cr_parametro place them, the fields of
    ''' the layout company + form + "PDF" (savepdf_paginas; the document key is number + series) and
    ''' the page's lines from the layout company + form + "PDFDET", placed as the printed invoice
    ''' places IMPDET lines. It then readies what enviar_Mail reads: the sender settings that CLIENTE
    ''' CONSECUTIVO keeps in cr_table1 and the customer's e-mail (a note's customer is CodCliente, which
    ''' outlasts limpiar after the save). An invoice or note that DIALOGO1 hands over is consec_dialo1;
    ''' with the DIAN's acceptance (nit_fe) it goes to the vendor's service, which mails it (enviar_pdf).
    ''' </summary>
    Public Sub Print_Pdf()
        ' An empty TextBox52 means the document was just saved, so its number comes from
        ' consec_dialo1 or consec. Otherwise the typed number is reprinted, and CInt needs numeric
        ' text.
        If TextBox52.Text = "" Then
            dctotoprint = If(nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE", consec_dialo1, consec)
        Else
            dctotoprint = CInt(TextBox52.Text)
        End If
        ' The document key is the number followed by the series. For example, 125 and "A" give
        ' "125A", which filters the detail lines and names the file.
        Dim doc_pdf As String = dctotoprint.ToString + CB_39.Text
        ' savepdf_paginas opens datConnection2 itself, so this starts from a closed one.
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
        conexionppal2()
        Sql2.Parameters.Clear()
        Sql2.Connection = datConnection2
        ' IsNull turns missing sender settings into 'N' and a missing customer e-mail into ''. The
        ' customer is found by company + "_" + code. Read assumes the company row exists.
        Sql2.CommandText = "SELECT IsNull(A1.COMENT2, 'N'), IsNull(A1.EMAIL_S, 'N'), IsNull(A1.PASSWORD_S, 'N'), IsNull(A1.PUERTO_MAIL, 'N'), " &
            "IsNull((SELECT A2.MAIL FROM cr_table2 A2 WHERE A2.DOCUMENT = A1.COMPANY + '_' + @cliente), '') FROM cr_table1 A1 WHERE A1.COMPANY = @company"
        Sql2.Parameters.AddWithValue("@cliente", If(nameform = "NC" Or nameform = "NDE", CodCliente, Lb_12.Text))
        Sql2.Parameters.AddWithValue("@company", codempresa)
        recSet2 = Sql2.ExecuteReader()
        Sql2.Parameters.Clear()
        recSet2.Read()
        ' These shared fields are what the mail and upload steps read later.
        smtp_mail_1 = recSet2(0) : correo_pdf = recSet2(1) : passw_pdf = recSet2(2) : puerto_mail_1 = recSet2(3) : correos_cliente_pdf = recSet2(4)
        recSet2.Close()

        Dim imagenes As New List(Of Object())
        Sql2.CommandText = "Select CONTROL, [HEIGHT], [LEFT], [TOP], [WIDTH] from [cr_parametro] where FORMULARIO = @formulario AND COMPANY = @company"
        Sql2.Parameters.AddWithValue("@formulario", nameform & "PDF")
        Sql2.Parameters.AddWithValue("@company", codempresa)
        recSet2 = Sql2.ExecuteReader()
        Sql2.Parameters.Clear()
        Do While recSet2.Read()
            ' The image code is the two characters after a five-character prefix and the form name
            ' plus "PDF". For FACTURA, Len("FACTURAPDF") = 10, so characters 16 and 17 are read.
            ' "D1" picks Logo.jpg and any other code picks LOGO2.png.
            Dim archivo_img As String = rutahelp & codempresa & "\" & If(Mid(recSet2(0), 6 + Len(nameform & "PDF"), 2) = "D1", "Logo.jpg", "LOGO2.png")
            ' Each image is kept as path, height, left, top, width, the order used when it is
            ' placed on the page. Files that are missing are skipped without a message.
            If IO.File.Exists(archivo_img) Then imagenes.Add({archivo_img, recSet2(1), recSet2(2), recSet2(3), recSet2(4)})
        Loop
        recSet2.Close()

        Dim lineas As New List(Of Object())
        Dim campos_det As String = "", consulta_det As String = ""
        ' The detail fields arrive in ORDER_REPORT order. The tables, criteria and sort clause are
        ' taken from the first row only.
        Sql2.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.NAME = @name AND A1.COMPANY = A2.COMPANY AND A1.COMPANY = @company AND A1.NAME = A2.NAME ORDER BY A2.ORDER_REPORT ASC"
        Sql2.Parameters.AddWithValue("@name", codempresa & nameform & "PDFDET")
        Sql2.Parameters.AddWithValue("@company", codempresa)
        recSet2 = Sql2.ExecuteReader()
        Sql2.Parameters.Clear()
        Do While recSet2.Read()
            ' The document filter goes between the criteria and the ORDER BY text, so the stored
            ' criteria must be able to take a trailing AND.
            If consulta_det = "" Then consulta_det = " " & recSet2(0) & " " & recSet2(1) & " AND A7.DOC_COMP = @doc_comp " & recSet2(2)
            campos_det = campos_det & If(campos_det = "", "", ", ") & recSet2(3)
        Loop
        recSet2.Close()
        ' With no detail layout there are no lines, but one page with the header and images is
        ' still written.
        If consulta_det <> "" Then
            Sql2.CommandText = "Select " & campos_det & consulta_det
            Sql2.Parameters.AddWithValue("@doc_comp", doc_pdf)
            recSet2 = Sql2.ExecuteReader()
            Sql2.Parameters.Clear()
            Do While recSet2.Read()
                ' Each row keeps all of its values, which are read four at a time per field below.
                Dim fila(recSet2.FieldCount - 1) As Object
                recSet2.GetValues(fila)
                lineas.Add(fila)
            Loop
            recSet2.Close()
        End If
        datConnection2.Close()

        IO.Directory.CreateDirectory(rutahelp & codempresa)
        NombreArchivo = rutahelp & codempresa & "\" & nameform & doc_pdf & ".pdf"
        ' enviar_Mail attaches NombreArchivo and NombreArchivo2: the document has one PDF.
        NombreArchivo2 = NombreArchivo
        ' The page count is lines divided by items_factura, rounded up, with at least 1. For
        ' example, 23 lines at 10 per page give 3 pages, and 0 lines give 1.
        Dim paginas As Integer = Math.Max(1, Math.Ceiling(lineas.Count / items_factura))
        Dim documento As New iTextSharp.text.Document(iTextSharp.text.PageSize.LETTER)
        Dim escritor = iTextSharp.text.pdf.PdfWriter.GetInstance(documento, New IO.FileStream(NombreArchivo, IO.FileMode.Create))
        documento.Open()
        cb = escritor.DirectContent
        For pagina As Integer = 1 To paginas
            ' Every page after the first starts a new page, and the images are drawn again on each
            ' one.
            If pagina > 1 Then documento.NewPage()
            For Each img In imagenes
                Dim imagen = iTextSharp.text.Image.GetInstance(IO.File.ReadAllBytes(img(0)))
                ' Sizes are converted with GetDotsFromPixels. PDF y counts up from the bottom, so
                ' the image's bottom edge is 800 minus top plus height. For example, top 20 and
                ' height 60 give 800 − dots(80).
                imagen.ScaleAbsolute(GetDotsFromPixels(img(4)), GetDotsFromPixels(img(1)))
                imagen.SetAbsolutePosition(GetDotsFromPixels(img(2)), 800 - GetDotsFromPixels(img(3) + img(1)))
                cb.AddImage(imagen)
            Next
            consultaini = ""
            savepdf_paginas("", "", pagina, paginas)
            ' Each page takes its own slice of lines. With 10 per page and 23 lines, page 2 covers
            ' 10 to 19 and page 3 covers 20 to 22.
            For i As Integer = (pagina - 1) * items_factura To Math.Min(pagina * items_factura, lineas.Count) - 1
                Dim fila = lineas(i)
                ' Each field spans four values: the text, the placement code, the number format,
                ' and a fourth value passed on to the cell.
                For j As Integer = 0 To fila.Length - 2 Step 4
                    ' Left 1-3, top 5-7, width 9-11, height 13-15, font 17-19, size 21-22, box 24-25.
                    Dim lugar As String = fila(j + 1)
                    ' Format "##,##0.00" asks the cell for 2 decimals, and any other format asks
                    ' for 0.
                    Dim celda = pdf_text.CreateCenterAlignedCell(fila(j).ToString, Mid(lugar, 21, 2), Mid(lugar, 17, 3), fila(j + 3), If(fila(j + 2) = "##,##0.00", "2", "0"))
                    celda.Padding = 3
                    ' A box code of "CC" draws a black border. Any other code draws a white one.
                    celda.BorderColor = If(Mid(lugar, 24, 2) = "CC", iTextSharp.text.BaseColor.BLACK, iTextSharp.text.BaseColor.WHITE)
                    Dim tabla_det As New iTextSharp.text.pdf.PdfPTable(1)
                    tabla_det.TotalWidth = GetDotsFromPixels(Mid(lugar, 9, 3))
                    tabla_det.AddCell(celda)
                    ' Each cell is a one-column table drawn at an absolute position. Top moves
                    ' down one row height per line. For example, top 300, height 15 and the fifth
                    ' line (i Mod items_factura = 4) give 360.
                    tabla_det.WriteSelectedRows(0, 10, GetDotsFromPixels(Mid(lugar, 1, 3)), 800 - GetDotsFromPixels(Mid(lugar, 5, 3) + (i Mod items_factura) * Mid(lugar, 13, 3)), cb)
                Next
            Next
        Next
        ' Closing the document finishes the file before enviar_pdf reads it.
        documento.Close()

        If nit_fe <> "" Then
            enviar_pdf(CB_39.Text, dctotoprint.ToString, correos_cliente_pdf)
            ' nit_fe is cleared after sending, so a later print does not upload again unless it is
            ' set anew.
            nit_fe = ""
        End If
    End Sub

End Class
