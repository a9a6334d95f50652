' Saves an electronic debit note from the data on this form into cr_table34 (header) and
' cr_table34det (one detail row per item of rLbx_2), after screening the inputs and asking stored
' procedures whether the listed invoices may be used. sav_NDE drives the whole flow: optional
' electronic-invoicing checks, per-invoice checks, input screening through validacionSQL, lookup
' of an existing DOC_COMP, a confirmation, and then an insert or an update inside one transaction.
' All queries share the class-level Sql command, the recSet reader and datConnection, so
' parameters are cleared after every execution and each reader is closed before the next command
' runs. combPagoPrestamo and combPrestamo fill the period text, and sic_off_line forwards fields
' to an offline synchronisation call.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes camp2_ofl to camp25_ofl unchanged and in order to GeneraXmlData.sincroniza_off_line.
    ''' It adds Swb, a fixed client code, the service URL and a namespace URL, and returns that
    ''' call's Integer result as its own.
    ''' </summary>
    Private Function sic_off_line(ByVal camp2_ofl As String, ByVal camp3_ofl As String, ByVal camp4_ofl As String, ByVal camp5_ofl As String, ByVal camp6_ofl As String, ByVal camp7_ofl As String, ByVal camp8_ofl As String, ByVal camp9_ofl As String, ByVal camp10_ofl As String, ByVal camp11_ofl As String, ByVal camp12_ofl As String, ByVal camp13_ofl As String, ByVal camp14_ofl As String, ByVal camp15_ofl As String, ByVal camp16_ofl As String, ByVal camp17_ofl As String, ByVal camp18_ofl As String, ByVal camp19_ofl As String, ByVal camp20_ofl As String, ByVal camp21_ofl As String, ByVal camp22_ofl As String, ByVal camp23_ofl As String, ByVal camp24_ofl As String, ByVal camp25_ofl As String) As Integer
        Dim xmlGenera As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim json_nom As String

        json_nom = CB_39.Text
        Dim consec_1 As String
        consec_1 = consec
        Dim w_url As String
        w_url = "http://pos-service.example/service/ServicioRes.asmx"
        sic_off_line = xmlGenera.sincroniza_off_line(camp2_ofl, camp3_ofl, camp4_ofl, camp5_ofl, camp6_ofl, camp7_ofl, camp8_ofl, camp9_ofl, camp10_ofl, camp11_ofl, camp12_ofl, camp13_ofl, camp14_ofl, camp15_ofl, camp16_ofl, camp17_ofl, camp18_ofl, camp19_ofl, camp20_ofl, camp21_ofl, camp22_ofl, camp23_ofl, camp24_ofl, camp25_ofl, Swb, "CLIENT_CODE", w_url, "http://pos-service.example/")
    End Function
    ''' <summary>
    ''' When the rLb_30 caption reads "BANCO", this loads the bank list through cargar_bancos and
    ''' treats any non-empty returned string as an error to show. It then stamps today's date into
    ''' TB_4 in yyyy-MM-dd form, the current moment into fecha_pago, and the period into TB_2.
    ''' </summary>
    Private Sub combPagoPrestamo()
        If rLb_30.Text = "BANCO" Then
            Dim var_msj As String

            var_msj = cargar_bancos(codempresa, usuario)
            If var_msj <> "" Then
                MessageBox.Show(var_msj, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        TB_4.Text = Format(Now, "yyyy-MM-dd")
        fecha_pago = DateTime.Now
        Dim periodo As String
        ' The period is the year, an underscore, then the month without zero padding, so March
        ' gives a text ending in "_3", not "_03".
        periodo = Year(Date.Today).ToString & "_" & Month(Date.Today).ToString
        TB_2.Text = periodo
    End Sub

    ''' <summary>
    ''' Does the same as combPagoPrestamo, including the bank loading and the period in TB_2, but
    ''' leaves TB_4 and fecha_pago untouched.
    ''' </summary>
    Private Sub combPrestamo()
        If rLb_30.Text = "BANCO" Then
            Dim var_msj As String

            var_msj = cargar_bancos(codempresa, usuario)
            If var_msj <> "" Then
                MessageBox.Show(var_msj, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

        Dim periodo As String
        periodo = Year(Date.Today).ToString & "_" & Month(Date.Today).ToString
        TB_2.Text = periodo
    End Sub
    ''' <summary>
    ''' Returns True and shows mensaje when the upper-cased text contains any of the keyword values
    ''' held in the class fields or any of the characters &gt; &lt; &amp; ' !, and returns False
    ''' otherwise. With Option Compare Text, InStr matches without regard to case, and because Or
    ''' does not short-circuit, every test is always evaluated. The function has no declared return
    ''' type, so callers compare its result with True.
    ''' </summary>
    Function validacionSQL(ByVal name As String, ByVal mensaje As String)

        If InStr(1, UCase(name), delete) > 0 Or InStr(1, UCase(name), insert) > 0 Or InStr(1, UCase(name), update_1) > 0 Or InStr(1, UCase(name), back) > 0 Or InStr(1, UCase(name), select_1) > 0 Or InStr(1, UCase(name), drop_1) > 0 Or InStr(1, UCase(name), ">") > 0 Or InStr(1, UCase(name), "<") > 0 Or InStr(1, UCase(name), "&") > 0 Or InStr(1, UCase(name), "'") > 0 Or InStr(1, UCase(name), "!") > 0 Or InStr(1, UCase(name), truncate_1) > 0 Or InStr(1, UCase(name), replace_1) > 0 Then
            MessageBox.Show(mensaje)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' cadena, cadena1 and cadena2 use "N" to mean no message, and any other value is text for the
    ''' user. trans starts as Nothing so the error handler rolls back only when a transaction was
    ''' actually begun.
    ''' </summary>
    Private Sub sav_NDE()
        Dim cadena As String = "N"
        Dim cadena1 As String = "N"
        Dim cadena2 As String = "N"
        Dim trans As System.Data.SqlClient.SqlTransaction = Nothing

        ' Any runtime error from here on jumps to error_, which restores the caption and cursor,
        ' closes the reader, rolls back an open transaction, closes the connection and shows
        ' Err.Description.
        On Error GoTo error_

        ' The response code is one-based: the first list entry (index 0) gives 1, and no selection
        ' (index -1) gives 0.
        response_code_nc = CB_51.SelectedIndex + 1

        ' The current caption is saved so it can be put back after the progress texts shown below.
        titulo = Me.Text

        ' Runs only when electronic invoicing is enabled with "S". spProcedimiento131 receives the
        ' company, the CB_39 text and the Lb_12 text, and the first three columns of its first row
        ' fill cadena, cadena1 and cadena2. When it returns no rows, all three stay "N".
        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"
            conexionppal()
            Sql.CommandText = "EXEC [spProcedimiento131] @camp1, @camp2, @camp3"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                cadena = recSet.Item(0)
                cadena1 = recSet.Item(1)
                cadena2 = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' cadena1 and cadena2 are only shown to the user and do not stop the save. cadena is the
        ' value that blocks the save further down.
        If cadena1 <> "N" Then
            MessageBox.Show(cadena1)
        End If
        If cadena2 <> "N" Then
            MessageBox.Show(cadena2)
        End If
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando que las facturas existan......"
        conexionppal()
        ' For each listed invoice, a check that returns a row sets cadena while it is still "N".
        ' The first blocking value, from here or from the earlier check, is kept.
        For nn As Integer = 1 To rLbx_2.Items.Count
            c1 = rLbx_2.Items.Item(nn - 1).SubItems(1).Text
            ' Column 7 is read only when the list has more than seven columns; otherwise an empty
            ' value is sent as @camp2.
            If rLbx_2.Columns.Count > 7 Then
                c2 = rLbx_2.Items.Item(nn - 1).SubItems(7).Text
            Else
                c2 = ""
            End If
            Sql.CommandText = "EXEC [spProcedimiento132] @camp1, @camp2, @camp3, @camp4"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                If cadena = "N" Then cadena = recSet.Item(0)
            End If
            recSet.Close()
        Next
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        ' This test comes after the invoice loop, which ran zero times for an empty list, so the
        ' av_105 message is the first thing the user sees in that case.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If

        ' The observation, the document number and CB_30 are screened in this order. The first one
        ' that fails receives focus, and the save stops before anything is written.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Return
        End If

        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Return
        End If

        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Return
        End If

        ' CB_51 is required only while it is visible.
        If Me.CB_51.Text = "" And CB_51.Visible = True Then
            CB_51.Focus()
            MsgBox(aviso9 & " " & rLb_51.Text & " " & aviso10, vbCritical)
            Exit Sub
        End If

        ' A blocking value from either stored procedure stops the save here, shown together with
        ' the TB_14 text.
        If cadena <> "N" Then
            MsgBox(cadena & TB_14.Text, vbCritical)
            Exit Sub
        End If

        ' Only the presence of a row matters: a DOC_COMP equal to TextBox52 for this company sets
        ' modific to "SI", otherwise to "NO". This connection stays open until the branch below or
        ' the close at the end of the method.
        conexionppal()
        Sql.CommandText = "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table34] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' The question defaults to the No button. Only Yes continues; any other answer skips to
        ' the final close and the caption restore.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question
        Mensaje = aviso14 & aviso36
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUNNING QUERY CONSEC......"
            ' The new number is one above the company's highest DOC_COMP: with a highest value of
            ' 41 the note gets 42, and with no notes IsNull gives 0, so the first note gets 1. It
            ' is computed in every branch but is used only by the insert branch.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table34] Where COMPANY = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet.Item(0) + 1
            recSet.Close()

            ' New note: the header and all detail rows are written inside one transaction and
            ' committed together after the loop.
            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA NOTA DÉBITO ELECTRÓNICA......"
                trans = datConnection.BeginTransaction()
                Sql.Transaction = trans
                ' PLATAFORMA_VERSION is "W_" followed by the last eight characters of av_40. For a
                ' 10-character value, Mid starts at position 3 and takes 8 characters. If av_40 is
                ' shorter than eight characters the start falls below 1, Mid raises an error, and
                ' the error handler rolls the transaction back. The totals are formatted with the
                ' invariant culture so the decimal separator is always a dot, and RTE_ICA is
                ' written as '0'.
                Sql.CommandText = "insert into [cr_table34] (DOC_COMP, COMPANY, [OBSERV], BANK, TOTAL_ND, IVA,FORMA_PAGO,CLIENTE, [USER], PLATAFORMA_VERSION, RESPONSECODE, RTE_ICA, CustomizationID) values(" & consec & ", @camp2, @camp1, @camp3, " & pagtotal.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & porc_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4, @camp5, @camp6, 'W_" & Mid(av_40, Len(av_40) - 7, 8) & "', " &
                    "@camp7, '" &
                    0.ToString & "', " &
                    "@camp8)"
                ' SqlClient binds these parameters by name, so the order in which they are added
                ' does not matter.
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CodCliente
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = response_code_nc
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = custo_ID
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                ' Detail lines are linked by DOCUMENT, which is read back as the highest value of
                ' the company with this DOC_COMP and user right after the header insert.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table34] Where COMPANY = @camp1 AND DOC_COMP = @consec AND [USER] = @usuario"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@consec", SqlDbType.Int).Value = CInt(consec)
                Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                ' consec_id is the DOCUMENT key that every detail row inserted below refers to.
                consec_id = recSet.Item(0)
                recSet.Close()
                ' For each row, column 1 becomes FACTURA and the company code joined to column 2
                ' becomes PTO, while the bare column 2 (c3) is used only for the lookup below.
                ' Columns 6, 4 and 5 feed VR_1, VR_4 and VR_5. The texts are converted when
                ' assigned to val1, val4 and val5.
                For NN As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(NN - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items.Item(NN - 1).SubItems(2).Text
                    c3 = rLbx_2.Items.Item(NN - 1).SubItems(2).Text
                    val1 = rLbx_2.Items.Item(NN - 1).SubItems(6).Text
                    val4 = rLbx_2.Items.Item(NN - 1).SubItems(4).Text
                    val5 = rLbx_2.Items.Item(NN - 1).SubItems(5).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items.Item(NN - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If

                    ' When column 4 holds 0, it is replaced by the highest DOC_COMP among
                    ' non-annulled notes whose detail PTO equals c3. If there is no such note, the
                    ' value stays 0.
                    If val4 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A34.DOC_COMP),0) FROM cr_table34 A34, cr_table34det B34 whEre A34.COMPANY = @camp1 AND A34.DOCUMENT = B34.DOCUMENT AND B34.PTO = @camp2 AND B34.COMPANY = A34.COMPANY AND (A34.ANNUL IS NULL OR A34.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val4 = recSet.Item(0)
                        recSet.Close()
                    End If
                    Me.Text = ".......INSERTING DATA DETALLE EN NOTA DÉBITO ELECTRÓNICA......"
                    ' rte_fte and rte_iva are class-level values, so the same VR_2 and VR_3 are
                    ' written on every detail row of the note.
                    Sql.CommandText = "insert into [cr_table34det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS) values(" & consec_id & ", @camp1, @camp2, @camp3, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                ' Both references are cleared after the commit so later commands do not join the
                ' finished transaction and the error handler does not try to roll it back.
                trans.Commit()
                Sql.Transaction = Nothing
                trans = Nothing

                mensajefin = aviso20 & consec.ToString
                ' fact_elect_nde runs after the commit and before the connection is closed.
                If hab_Pos_m_fe = "S" Then
                    fact_elect_nde()
                End If
                datConnection.Close()

                ' The dialog receives the new DOC_COMP together with document type "2" and the
                ' environment settings, and is shown without waiting for it to close.
                My.Forms.DIALOGO1.doc_a_imp = consec
                My.Forms.DIALOGO1.tip_doc = "2"
                My.Forms.DIALOGO1.tipo_ambiente = tipo_ambiente
                My.Forms.DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                My.Forms.DIALOGO1.Show()

                ' The next save does not depend on this increment, because it recomputes consec
                ' from the MAX query.
                consec = consec + 1

            ElseIf modific = "SI" And modificando = "" Then
                ' The document exists but the form is not in modifying mode, so nothing is written
                ' and only the av_335 message is prepared.
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' Modifying an existing note: the header is updated by DOC_COMP, and its detail
                ' rows are deleted and written again in the same transaction. This branch never
                ' reads consec_id, so it must already hold the DOCUMENT key of the note being
                ' modified.
                Me.Text = ".......UPDATING DATA Nota Débito Electrónica......"
                trans = datConnection.BeginTransaction()
                Sql.Transaction = trans
                Sql.CommandText = "Update [cr_table34] Set " &
                    "[OBSERV] = @camp1" &
                    ", TOTAL_ND = " & pagtotal.ToString(System.Globalization.CultureInfo.InvariantCulture) & "" &
                    ", BANK = @camp3 " &
                    ", FORMA_PAGO = @camp4" &
                    ", IVA = " & porc_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) &
                    ", CLIENTE = @camp5" &
                    ", RESPONSECODE = @camp6" &
                    ", CustomizationID = @camp7 " &
                    "WHERE DOC_COMP = @camp2 AND COMPANY = @camp8"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CodCliente
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = response_code_nc
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = custo_ID
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Sql.CommandText = "Delete from [cr_table34det] where DOCUMENT = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id.ToString
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                For NN As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(NN - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items.Item(NN - 1).SubItems(2).Text
                    c3 = rLbx_2.Items.Item(NN - 1).SubItems(2).Text
                    val1 = rLbx_2.Items.Item(NN - 1).SubItems(6).Text
                    val4 = rLbx_2.Items.Item(NN - 1).SubItems(4).Text
                    val5 = rLbx_2.Items.Item(NN - 1).SubItems(5).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items.Item(NN - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If

                    If val4 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A34.DOC_COMP),0) FROM cr_table34 A34, cr_table34det B34 WHERE A34.COMPANY = @camp1 AND A34.DOCUMENT = B34.DOCUMENT AND B34.PTO = @camp2 AND B34.COMPANY = A34.COMPANY AND (A34.ANNUL IS NULL OR A34.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val4 = recSet.Item(0)
                        recSet.Close()
                    End If

                    ' An empty FACTURA falls back to column 1 of the first row of the list.
                    If c1 = "" Then
                        c1 = rLbx_2.Items.Item(0).SubItems(1).Text
                    End If

                    Me.Text = ".......INSERTING DATA DETALLES De La Nota Débito Electrónica......"
                    Sql.CommandText = "insert into [cr_table34det] (DOCUMENT, COMPANY, FACTURA, PTO, VR_1, VR_2, VR_3, VR_4, VR_5, TIP_CONS) values(" & consec_id & ", @camp1, @camp2, @camp3, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c4
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                trans.Commit()
                Sql.Transaction = Nothing
                trans = Nothing
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If

            ' The final message appears only for an existing document, whether it was refused or
            ' updated. The insert branch reports through the dialog instead.
            If modific = "SI" Then
                MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' The form is cleared after every confirmed run, whichever branch was taken.
            limpiar()
        End If

        ' After a No answer, the connection opened for the DOC_COMP lookup is still open, so it is
        ' closed here.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub

error_:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        ' trans is Nothing after a commit, so only a transaction that failed before committing is
        ' rolled back.
        If trans IsNot Nothing Then trans.Rollback()
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

End Class
