Option Compare Text
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json.Linq
Imports ClosedXML.Excel
Imports System.Web.UI
Imports generaxml_data
Imports ThoughtWorks.QRCode.Codec
Imports Microsoft.Reporting.WebForms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel2 = Microsoft.Office.Interop.Excel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flattens every row of rLbx_2 into the class field CampFinal, ending with "¤¤" and the row
    ''' count. When the text passes 8000 characters it only warns: it neither shortens CampFinal nor
    ''' tells the caller to stop. Only the i = 1 branch starts CampFinal afresh, so with an empty
    ''' list the earlier contents stay and just "¤¤0" is appended.
    ''' </summary>
    Private Sub revisar_camP_Final(pto_33 As String)
        For i As Integer = 1 To rLbx_2.Items.Count
            c1 = rLbx_2.Items(i - 1).SubItems(1).Text
            ' More than 8 columns is the detailed layout, with the numbers read from subitems 3 to
            ' 10. The short layout has only total, quantity and subitem 6, and leaves the price
            ' and IVA fields at zero.
            If rLbx_2.Columns.Count > 8 Then
                val1 = rLbx_2.Items(i - 1).SubItems(3).Text
                val2 = rLbx_2.Items(i - 1).SubItems(5).Text
                val3 = rLbx_2.Items(i - 1).SubItems(7).Text
                val4 = rLbx_2.Items(i - 1).SubItems(6).Text
                val5 = rLbx_2.Items(i - 1).SubItems(8).Text
                val6 = rLbx_2.Items(i - 1).SubItems(10).Text
                c2 = ""
                ' The second character of ParametrosAndroid is a switch. "1" reads val7 from
                ' subitem 11 here, or subitem 7 in the short layout. Anything else gives 0,
                ' including a string shorter than two characters, where Mid returns "".
                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                    val7 = rLbx_2.Items(i - 1).SubItems(11).Text
                Else
                    val7 = 0
                End If
            Else
                val1 = 0
                val2 = 0
                val3 = 0
                val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                ' In the short layout, subitem 6 means different things depending on TB_17. When
                ' TB_17 is visible, the cell goes out as the text field c2 and val6 is zero. When
                ' it is hidden, the cell goes out as the number val6 and c2 is empty.
                If TB_17.Visible Then
                    c2 = rLbx_2.Items(i - 1).SubItems(6).Text
                    val6 = 0
                Else
                    c2 = ""
                    val6 = rLbx_2.Items(i - 1).SubItems(6).Text
                End If
                If Mid(ParametrosAndroid, 2, 1) = "1" Then
                    val7 = rLbx_2.Items(i - 1).SubItems(7).Text
                Else
                    val7 = 0
                End If
            End If
            ' Each row contributes, in order: code prefixed by codempresa, quantity, unit price,
            ' IVA, IVA value, val6, a literal 0, total, "_", trimmed c2, the fixed date, val7,
            ' then the next row number and "~". This order differs from the string
            ' sav_Ped_Optimizado builds, so whatever reads each must match its own layout.
            If i = 1 Then
                CampFinal = i.ToString & "~" & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬" & "_" & "¬" & Trim(c2) & "¬" & Format("2016-01-01", "yyyyMMdd") & "¬" & val7.ToString & "¬" & (i + 1).ToString & "~"
            Else
                CampFinal = CampFinal & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬" & "_" & "¬" & Trim(c2) & "¬" & Format("2016-01-01", "yyyyMMdd") & "¬" & val7.ToString & "¬" & (i + 1).ToString & "~"
            End If
        Next
        CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString
        If Len(CampFinal) > 8000 Then
            ' The count in the message is Items.Count minus one, shown together with pto_33.
            MessageBox.Show(av_256 + " " + (rLbx_2.Items.Count - 1).ToString + av_261 + pto_33, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Runs the save in three phases. First come checks, each of which shows a message and returns
    ''' before any connection opens. Next, a lookup of TextBox52 sets modific. After a Yes, it
    ''' either calls spProcedimiento67 with the packed lines, or updates the header and then deletes
    ''' and reinserts its lines. Any runtime error from any step jumps to ErrHand.
    ''' </summary>
    Private Sub sav_Ped_Optimizado()
        On Error GoTo ErrHand
        ' calcpaque and verduplicado must run first, because duplicado is tested further down.
        calcpaque()
        verduplicado()
        ' The caption is saved here because the steps below write progress text into Me.Text, and
        ' every exit puts titulo back.
        titulo = Me.Text
        ' vercartera runs under the same condition the credit-limit check uses further down: a
        ' numeric CB_31 above zero.
        If Val(CB_31.Text) > 0 Then
            vercartera()
        End If
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Items without IVA block the save only for company CR020; for any other company a
        ' "SIN_IVA" result passes this point.
        If duplicado = "SIN_IVA" And codempresa = "CR020" Then
            MsgBox("POR FAVOR REVISE LOS ITEMS SIN IVA", MsgBoxStyle.Critical, "POS Mobile")
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "POS Mobile")
            Exit Sub
        End If
        ' A field is required only while its control is visible, and the first empty one stops the
        ' save. Lb_12 gets no focus, unlike the others.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        If CB_32.Text = "" And CB_32.Visible = True Then
            MsgBox(aviso9 & " " & rLb_32.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_32.Focus()
            Exit Sub
        End If
        If TB_23.Text = "" And TB_23.Visible = True Then
            MsgBox(aviso9 & " " & rLb_23.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_23.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_6.Text = "" And TB_6.Visible = True Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_6.Focus()
            Exit Sub
        End If
        If TB_7.Text = "" And TB_7.Visible = True Then
            MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_7.Focus()
            Exit Sub
        End If
        ' A cupo_asig of zero or less never refuses. Example: with debt 500, this order 250 and a
        ' limit of 700, the sum 750 exceeds 700, so the save stops.
        If cupo_asig > 0 And deuda_pend + valtotal > cupo_asig And Val(CB_31.Text) > 0 Then
            MsgBox(av_85 & " " & av_86 & FormatNumber(deuda_pend, 0) & " " & av_87 & FormatNumber(cupo_asig, 0), MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A True from validacionSQL means the text was rejected. TB_10 is checked trimmed, the
        ' same form in which it is later stored.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_23.Text, av_154) = True Then
            TB_23.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_32.Text, av_154) = True Then
            CB_32.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        conexionppal()
        If TextBox52.Text <> "" Then
            ' A match on DOC_COMP for this company marks the save as a change (modific = "SI").
            ' Sql is one shared command, so its parameter is cleared right after the run.
            Sql.CommandText = "Select DOCUMENT from [cr_table22] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Cursor = Cursors.Default
                Me.Text = titulo
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
            Else
                modific = "NO"
            End If
            recSet.Close()
        Else
            modific = "NO"
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        ' On No, nothing is written, and control falls through to the connection check at the end.
        If Respuesta = MsgBoxResult.Yes Then
            Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' IsNull returns 0 for a company with no orders. This query adds no parameters, so
            ' there is nothing to clear.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table22] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            If modific = "SI" Then
                consec = recSet(0)
            Else
                consec = CStr(recSet(0) + 1)
            End If
            ' Whatever the branch above chose, consec leaves here as the maximum plus one; a
            ' maximum of 9 gives 10.
            consec = CStr(recSet(0) + 1)
            recSet.Close()
            Dim fecha_actual As Date
            If modific = "NO" Then
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    If rLbx_2.Columns.Count > 8 Then
                        c1 = codempresa & rLbx_2.Items(i - 1).SubItems(1).Text
                        val1 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val2 = rLbx_2.Items(i - 1).SubItems(5).Text
                        val3 = rLbx_2.Items(i - 1).SubItems(7).Text
                        val4 = rLbx_2.Items(i - 1).SubItems(6).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(8).Text
                        fecha_pago = rLbx_2.Items(i - 1).SubItems(4).Text
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(10).Text
                    Else
                        c1 = codempresa & rLbx_2.Items(i - 1).SubItems(1).Text
                        val1 = 0
                        val2 = 0
                        val3 = 0
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                        fecha_pago = "2016-01-01"
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(6).Text
                    End If
                    If i = 1 Then
                        ' Per line, in order: prefixed code, quantity, unit price, IVA, IVA value,
                        ' val6, total, CB_30, date, "_", val7, then the next line number and "~".
                        ' Order and separators must stay fixed for the procedure reading @camp7.
                        CampFinal = i.ToString & "~" & c1.ToString & "¬" & val5.ToString(CultureInfo.InvariantCulture) & "¬" & val1.ToString(CultureInfo.InvariantCulture) & "¬" & val2.ToString(CultureInfo.InvariantCulture) & "¬" & val3.ToString(CultureInfo.InvariantCulture) & "¬" & val6.ToString(CultureInfo.InvariantCulture) & "¬" & val4.ToString(CultureInfo.InvariantCulture) & "¬" & CB_30.Text & "¬" & Format(fecha_pago, "yyyy/MM/dd") & "¬" & "_" & "¬" & val7.ToString(CultureInfo.InvariantCulture) & "¬" & (i + 1).ToString & "~"
                    Else
                        CampFinal = CampFinal & c1.ToString & "¬" & val5.ToString(CultureInfo.InvariantCulture) & "¬" & val1.ToString(CultureInfo.InvariantCulture) & "¬" & val2.ToString(CultureInfo.InvariantCulture) & "¬" & val3.ToString(CultureInfo.InvariantCulture) & "¬" & val6.ToString(CultureInfo.InvariantCulture) & "¬" & val4.ToString(CultureInfo.InvariantCulture) & "¬" & CB_30.Text & "¬" & Format(fecha_pago, "yyyy/MM/dd") & "¬" & "_" & "¬" & val7.ToString(CultureInfo.InvariantCulture) & "¬" & (i + 1).ToString & "~"
                    End If
                Next
                ' The line count follows "¤¤", so two lines end the string with "3~¤¤2".
                CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString
                fecha_actual = Date.Now()
                ' Arguments are positional and must follow the procedure's order. Company, seller
                ' code, pagtotal, today's date as yyyy-MM-dd, val10_dcto and porc_iva are written
                ' into the command text; the rest are parameters.
                Sql.CommandText = "exec [spProcedimiento67] '" & codempresa & "'," & pagtotal.ToString(CultureInfo.InvariantCulture) & ",@camp1,'S','" & Mid(usuario, 1, 2) & "',@camp3,'',@camp6,@camp5,@camp2,@camp4,@camp7, '" & Format(fecha_actual, "yyyy-MM-dd") & "', " & val10_dcto.ToString(CultureInfo.InvariantCulture) & ", " & porc_iva.ToString(CultureInfo.InvariantCulture) & ",@camp17"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_23.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_32.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CampFinal
                ' Mid starts at Len(av_40) - 7, so av_40 must have at least 8 characters. With
                ' length 10, characters 3 to 10 are taken; a shorter string raises an error and
                ' jumps to ErrHand.
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' The new order's DOCUMENT is taken as the highest one for this company and seller
                ' code, the same first two characters of usuario passed to the procedure.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table22] Where COMPANY = '" & codempresa & "'" & " AND VENDEDOR = '" & Mid(usuario, 1, 2) & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                ' The message reports consec, not consec_id; consec is then advanced by one.
                mensajefin = aviso20 & consec.ToString
                datConnection.Close()
                consec = consec + 1
            ElseIf modific = "SI" And modificando = "" Then
                ' An existing order found while not in edit mode is not written; only av_335 is
                ' shown.
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' TB_7 counts only when it is visible and non-empty. FormatNumber then rounds each
                ' of the three values to two decimals.
                If TB_7.Text <> "" And TB_7.Visible = True Then
                    val3 = CDbl(TB_7.Text)
                Else
                    val3 = 0
                End If
                val3 = FormatNumber(val3, 2)
                pagtotal = FormatNumber(pagtotal, 2)
                val2 = FormatNumber(val2, 2)
                Me.Text = ".......UPDATING DATA PEDIDOS......"
                ' CDbl(...).ToString(InvariantCulture) always writes a dot as the decimal
                ' separator, whatever the regional settings. consec_id is not set on this path, so
                ' it must already hold the edited order's DOCUMENT. USER MODIFIC receives the full
                ' usuario, not just its first two characters.
                Sql.CommandText = "Update [cr_table22] Set  TOTAL_PED = " & CDbl(pagtotal).ToString(CultureInfo.InvariantCulture) & ", VALT1 = " & CDbl(porc_iva).ToString(CultureInfo.InvariantCulture) & ", VALT2 = " & CDbl(val2).ToString(CultureInfo.InvariantCulture) & ", FORMA_PAGO = @camp3, CLIENTE = @camp6, [OBSERV] = @camp1, CAMPO1 = 'S', O_COMPRA = @camp2, ADRESS = @camp4, [NOW MODIFI] = getdate(), [USER MODIFIC] = '" & usuario & "', DCTO = " & CDbl(val10_dcto).ToString(CultureInfo.InvariantCulture) & " WHERE DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_23.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_32.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' The header update, this delete and each insert are separate statements. An error
                ' partway through leaves the header changed and only the lines inserted so far.
                ' Deleting and then reinserting means rows removed on screen disappear.
                Sql.CommandText = "Delete from [cr_table22det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
                For i As Integer = 1 To rLbx_2.Items.Count
                    ' c1 is left unprefixed on this path; the company prefix is added in @camp8.
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val2 = rLbx_2.Items(i - 1).SubItems(5).Text
                        val3 = rLbx_2.Items(i - 1).SubItems(7).Text
                        val4 = rLbx_2.Items(i - 1).SubItems(6).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(8).Text
                        fecha_pago = rLbx_2.Items(i - 1).SubItems(4).Text
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(10).Text
                    Else
                        val1 = 0
                        val2 = 0
                        val3 = 0
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                        fecha_pago = "2016-01-01"
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(6).Text
                    End If
                    Me.Text = ".......INSERTING DATA PEDIDO DET......"
                    ' AddWithValue takes each SQL type from the runtime type of its value, so a
                    ' value held as text goes as text and the server converts it. VALOR5 is always
                    ' 0, DATO2 is empty, and FECHA_ENTREGA receives the date as yyyy/MM/dd text.
                    Sql.CommandText = "insert into [cr_table22det] (DOCUMENT, COMPANY, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, IVA) " & "values(" & consec_id & ", '" & codempresa & "', @camp8, @camp9, @camp10, @camp11, @camp12, " & 0 & ", @camp13, @camp14, @camp5,'', @camp15, @camp16)"
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = codempresa & c1
                    Sql.Parameters.AddWithValue("@camp9", val5)
                    Sql.Parameters.AddWithValue("@camp10", val1)
                    Sql.Parameters.AddWithValue("@camp11", val2)
                    Sql.Parameters.AddWithValue("@camp12", val3)
                    Sql.Parameters.AddWithValue("@camp13", val6)
                    Sql.Parameters.AddWithValue("@camp14", val4)
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.AddWithValue("@camp16", val7)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If
            ' limpiar runs before the message is shown. If modificando is neither "" nor "S", none
            ' of the branches above sets mensajefin, so it still holds its earlier value.
            limpiar()
            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Me.Text = titulo
            TB_16.Focus()
        End If
        ' This point is reached after a No as well as after a save, and the connection is closed
        ' only if still open.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
' Restores cursor and caption, and clears parameters so the next command starts empty. It then
' closes any open reader and the connection before showing the error text.
ErrHand:
        Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
