' Saves the order on screen as an invoice, either inserting a new document or rewriting an
' existing one, and then starts printing. sav_fact_optimizado runs a fixed sequence: an optional
' electronic-invoicing pre-check through spProcedimiento131_N, advance-payment notices, a chain of
' validations where the first failure shows a message and exits, a yes/no confirmation, and
' fetching the last consecutive with spProcedimiento112. It then inserts through
' spProcedimiento52_windows_2, or updates through spProcedimiento122_W and rebuilds the
' cr_table7det rows. All database work shares the form-level Sql command, recSet reader and
' datConnection, so each step clears parameters and closes the reader before the next command
' reuses them. The error_al_grabar flag links one call to the next: the Catch sets it, and the
' following save runs spProcedimiento183 instead of inserting. Option Compare Text makes every
' string comparison and InStr here case-insensitive, so "s" passes tests written against "S".
Option Compare Text

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Security.Cryptography

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads line items from rLbx_2 and header values from the form controls, and keeps its
    ''' progress in form-level fields (consec, consec_id, mensajefin, malo_m, modific). An early
    ''' return during validation leaves the entered data on screen.
    ''' </summary>
    Private Sub sav_fact_optimizado()
        ' Runs on every call, before any check, even when a validation below later aborts the
        ' save.
        calcpaque()
        ' "N" means "no message". These three values stay "N" unless electronic invoicing is
        ' enabled and spProcedimiento131_N returns a row. Any other value is shown to the user
        ' later.
        Dim consecutivofe As String = "N"
        Dim codresfe As String = "N"
        Dim respuestafe As String = "N"
        Try

            ' Caption saved so each exit path can restore it after the progress texts written into
            ' Me.Text.
            titulo = Me.Text

            ' The pre-check runs only when hab_Pos_m_fe is "S". It runs before any validation, so
            ' its messages can appear even when the save is rejected afterwards.
            If hab_Pos_m_fe = "S" Then
                Cursor = Cursors.WaitCursor
                Me.Text = ".......Verificando Datos correctos para la facturación electrónica......"
                conexionppal()
                fecha_pago = Lb_3.Text
                ' The date is written into the SQL text as yyyyMMdd, while company, CB_39 and
                ' Lb_12 go as parameters.
                Sql.CommandText = "EXEC [spProcedimiento131_N] @camp1, @camp2, @camp3, '" & Format(fecha_pago, "yyyyMMdd") & "'" 'Actualización de consecutivo
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' Columns 0, 1 and 2 of the first row become the consecutive, resolution and
                ' response messages. With no row, the "N" defaults remain.
                If recSet.HasRows Then
                    recSet.Read()

                    consecutivofe = recSet.Item(0)
                    codresfe = recSet.Item(1)
                    respuestafe = recSet.Item(2)
                End If
                recSet.Close()
                datConnection.Close()
                Cursor = Cursors.Default
                Me.Text = titulo
            End If
            ' These two messages are only informative. Of the three values, only consecutivofe
            ' blocks the save, at the end of the validation chain.
            If codresfe <> "N" Then
                MessageBox.Show(codresfe)
            End If
            If respuestafe <> "N" Then
                MessageBox.Show(respuestafe)
            End If
            ' Both branches need TB_49 shown and an advance balance no larger than the remainder
            ' after earlier advances. Example: pagtotal 100000, val_tot_anticipo 20000 and
            ' saldo_anticipo 30000 give 30000 <= 80000 and > 0, so av_251 shows 30000 with two
            ' decimals. With saldo_anticipo 0, the second branch shows the remaining 80000.
            If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo And saldo_anticipo > 0 Then
                MessageBox.Show(av_251 & (FormatNumber(saldo_anticipo, 2)).ToString, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo Then
                MessageBox.Show(av_252 & (FormatNumber(pagtotal - val_tot_anticipo - saldo_anticipo, 2)).ToString, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The duplicado and ImeiDup test in the chain below is evaluated after this call.
            If T_e = "03" Then
                'aqui verifica si ya esta registrado el preventa para que no se duplique
                verduplicado()
            End If

            ' Val turns blank or non-numeric text into 0, so only a positive CB_31 counts. That
            ' case on a new invoice (TextBox52 empty) calls vercartera. Otherwise CB_30 becomes
            ' mandatory whenever it is shown.
            If Val(CB_31.Text) > 0 Then
                If TextBox52.Text = "" Then
                    vercartera()
                End If
            ElseIf CB_30.Text = "" And CB_30.Visible = True Then
                MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
                CB_30.Focus()
                Exit Sub
            End If

            ' An order with no rows in rLbx_2 is never saved.
            If rLbx_2.Items.Count < 1 Then
                MsgBox(av_105, MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Validation chain: the conditions are tested in order, and only the first match shows
            ' its message, usually focuses the offending control, and ends the method. A hidden
            ' control is never required.
            If CB_50.Visible = True And saldo_anticipo > 0 And CB_50.Text = "" Then
                MessageBox.Show(av_249, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                CB_50.Focus()
                Exit Sub
            ElseIf TB_49.Visible = True And saldo_anticipo > pagtotal - val_tot_anticipo Then
                ' Reached when the advance exceeds pagtotal - val_tot_anticipo. With the numbers
                ' above, a saldo_anticipo of 90000 against 80000 stops the save and reports 80000.
                MessageBox.Show(av_250 & (FormatNumber(pagtotal - val_tot_anticipo, 2)).ToString, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                TB_49.Focus()
                Exit Sub
            ElseIf pagtotal = 0 Or pagtotal = 1 Then
                ' Totals of exactly 0 or 1 are rejected. Any other value passes this test.
                MsgBox(av_206, MsgBoxStyle.Critical)
                Exit Sub
            ElseIf duplicado = "SI" And ImeiDup <> "" Then
                ' A duplicate flag blocks the save only when ImeiDup also names an IMEI.
                MsgBox(av_106 & "  |  Imei: " & ImeiDup & " |", MsgBoxStyle.Critical)
                Exit Sub
            ElseIf Lb_12.Text = "" And Lb_12.Visible = True Then
                MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
                Exit Sub
            ElseIf CB_31.Text = "" And CB_31.Visible = True Then
                MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical)
                CB_31.Focus()
                Exit Sub
            ElseIf TB_14.Text = "" And TB_14.Visible = True Then
                MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_14.Focus()
                Exit Sub
            ElseIf TB_1.Text = "" And TB_1.Visible = True Then
                MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_1.Focus()
                Exit Sub
            ElseIf TB_6.Text = "" And TB_6.Visible = True Then
                MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_6.Focus()
                Exit Sub
            ElseIf TB_7.Text = "" And TB_7.Visible = True Then
                MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_7.Focus()
                Exit Sub
            ElseIf TB_36.Text = "" And TB_36.Visible = True Then
                MsgBox(aviso9 & " " & rLb_36.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_36.Focus()
                Exit Sub
            ElseIf TB_37.Text = "" And TB_37.Visible = True Then
                MsgBox(aviso9 & " " & rLb_37.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_37.Focus()
                Exit Sub
            ElseIf TB_52.Text <> "" And vend_pedido = "" And TB_52.Visible = True Then
                MsgBox(aviso9 & " " & rLb_52.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_52.Focus()
                Exit Sub
            ElseIf CB_53.Text = "" And CB_53.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
                ' The three export fields CB_53, TB_54 and TB_55 are required only when
                ' tip_tributo_exportador is "5" through "8".
                MsgBox(av_324, MsgBoxStyle.Critical)
                CB_53.Focus()
                Exit Sub
            ElseIf TB_54.Text = "" And TB_54.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
                MsgBox(av_325, MsgBoxStyle.Critical)
                TB_54.Focus()
                Exit Sub
            ElseIf TB_55.Text = "" And TB_55.Visible = True And (tip_tributo_exportador = "5" Or tip_tributo_exportador = "6" Or tip_tributo_exportador = "7" Or tip_tributo_exportador = "8") Then
                MsgBox(av_326, MsgBoxStyle.Critical)
                TB_55.Focus()
                Exit Sub
            ElseIf CB_39.Text <> tip_cons_llamado And TextBox52.Text <> "" Then
                ' On a modification, CB_39 may not differ from tip_cons_llamado. The message is
                ' shown and CB_39 is set back before returning, so the next attempt passes this
                ' test.
                MsgBox(av_237, MsgBoxStyle.Critical)
                CB_39.Text = tip_cons_llamado
                Exit Sub
            ElseIf value_bank2 > 0 And CB_59.Text = "" Then
                ' A positive value_bank2 needs a second account in CB_59, and the following test
                ' also requires it to differ from CB_30.
                MsgBox(av_454, MsgBoxStyle.Critical)
                CB_59.Focus()
                Exit Sub
            ElseIf CB_30.Text = CB_59.Text And value_bank2 > 0 Then
                MsgBox(av_455, MsgBoxStyle.Critical)
                CB_59.Focus()
                Exit Sub
            ElseIf CB_39.Text = "" Then
                MsgBox(av_237, MsgBoxStyle.Critical)
                CB_39.Focus()
                Exit Sub
            ElseIf cupo_asig > 0 And deuda_pend + valtotal > cupo_asig And Val(CB_31.Text) > 0 And TextBox52.Text = "" Then
                ' Limit check for new invoices with a positive CB_31. Example: cupo_asig 1000000,
                ' deuda_pend 800000 and valtotal 300000 give 1100000 > 1000000, so the save stops.
                ' A cupo_asig of 0 turns the check off.
                MsgBox(av_85 & " " & av_86 & FormatNumber(deuda_pend, 0) & " " & av_87 & FormatNumber(cupo_asig, 0), MsgBoxStyle.Critical)
                Exit Sub
            ElseIf consecutivofe <> "N" Then
                ' Text returned as the consecutive message by spProcedimiento131_N stops the save.
                ' Because this test comes last, it only shows once every field above is valid.
                MsgBox(consecutivofe, MsgBoxStyle.Critical)
                Exit Sub
            Else
                ' Values that are later sent to SQL are passed to Validacionsql with av_154. A
                ' True result rejects the value and focuses its control.
                If Validacionsql(Trim(TB_10.Text), av_154) = True Then
                    TB_10.Focus()
                    Exit Sub
                ElseIf Validacionsql(CB_30.Text, av_154) = True Then
                    CB_30.Focus()
                    Exit Sub
                ElseIf Validacionsql(CB_31.Text, av_154) = True Then
                    CB_31.Focus()
                    Exit Sub
                ElseIf Validacionsql(CB_39.Text, av_154) = True Then
                    CB_39.Focus()
                    Exit Sub
                End If
                Dim VENDE As String = ""
                ' Seller code: with TB_52 empty it is the first two characters of usuario ("XY01"
                ' gives "XY"). Otherwise it is vend_pedido, which the chain requires to be filled
                ' whenever TB_52 is visible and not empty.
                If TB_52.Text = "" Then
                    'aqui cuando no se digita vendedor desde este diseño
                    VENDE = Mid(usuario, 1, 2)
                Else
                    VENDE = vend_pedido
                End If


                ' malo_m marks a failed outcome ("S") for the final message. It is reset here so a
                ' previous call cannot leave it set.
                malo_m = ""
                Cursor = Cursors.WaitCursor
                Me.Text = ".......Connecting......"
                conexionppal()
                ' A filled TextBox52 names an existing document. modific becomes "SI" only when
                ' cr_table7 holds a row for that DOC_COMP, company and TIP_CONS (NULL compared as
                ' an empty string). Otherwise it becomes "NO", which turns the save into a new
                ' invoice.
                If TextBox52.Text <> "" Then
                    Sql.CommandText = "Select DOCUMENT from [cr_table7] Where DOC_COMP = @camp1 AND COMPANY = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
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
                ' Yes/No question with No as the default button. Any answer other than Yes skips
                ' saving and falls through to the connection close at the end of the Try.
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Mensaje = aviso14
                Título = aviso13
                Respuesta = MsgBox(Mensaje, Estilo, Título)


                If Respuesta = vbYes Then
                    Cursor = Cursors.WaitCursor
                    Me.Text = ".......RUN QUERY CONSEC......"
                    Sql.CommandText = "Exec spProcedimiento112 @camp1, @camp5"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    ' The result of Read is not tested, so an empty result makes Item(0) raise and
                    ' control goes to the Catch.
                    recSet.Read()

                    ' A value of -100 shuts the application down instead of saving.
                    If recSet.Item(0) = -100 Then

                        MsgBox(av_76, MsgBoxStyle.Critical)

                        Sql.Parameters.Clear()
                        recSet.Close()

                        datConnection.Close()

                        ' After the message, an external page is started through the shell, and
                        ' this form, REPORTES and CLIENTE are closed.
                        System.Diagnostics.Process.Start("http://www.vendor-portal.example")
                        Me.Close()
                        REPORTES.Close()
                        CLIENTE.Close()

                        Me.Text = ".......DISCONNECTED FROM SERVER..."
                        recSet = Nothing
                        Cursor = Cursors.WaitCursor

                        ' Walks the open forms from the end down to index 1, because closing a
                        ' form removes it from Application.OpenForms and shifts later indices.
                        ' Index 0 and forms named AB or inicio stay open.
                        For I = Application.OpenForms.Count - 1 To 1 Step -1
                            Dim F = Application.OpenForms.Item(I)
                            If F.Name <> "AB" And F.Name <> "inicio" Then

                                Me.Text = ".......CLOSING SOFTWARE......" & F.Text
                                F.Close()
                            End If

                        Next

                        Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
                        ClearMemory()

                        Cursor = Cursors.Default
                        Exit Sub

                    End If

                    ' The next document number is the returned value plus one (1540 gives 1541).
                    ' It feeds the success message and printing.
                    consec = recSet.Item(0) + 1
                    Sql.Parameters.Clear()
                    recSet.Close()
                    If modific = "NO" Then
                        ' error_al_grabar is set to "S" only by the Catch of an earlier call. In
                        ' that case the insert is not repeated: spProcedimiento183 runs with the
                        ' current total, item count, CB_39 and Lb_12, and the flag is cleared
                        ' whatever it returns.
                        If error_al_grabar = "S" Then
                            Sql.CommandText = "exec [spProcedimiento183] @camp1, @camp2, " & valtotal.ToString & "," & rLbx_2.Items.Count.ToString & ", @camp3, @camp4, '2'"

                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_39.Text
                            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()

                            recSet.Read()
                            Dim prub As String = recSet.Item(0)
                            mensajefin = recSet.Item(1)
                            recSet.Close()

                            datConnection.Close()
                            error_al_grabar = "N"
                            Cursor = Cursors.Default
                            Me.Text = titulo
                            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' Only a first column of "3" clears the form. Any other answer keeps
                            ' the order on screen so it can be saved again, now with the flag
                            ' cleared.
                            If prub <> "3" Then
                                Exit Sub
                            End If

                            LIMPIAR()
                            Exit Sub
                        Else
                            fecha_pago = Lb_3.Text
                            Me.Text = ".......INSERTING DATA invoice......"
                            Dim fecha_det As Date

                            ' Builds CampFinal, one record per line item in list order, so the
                            ' insert procedure receives the whole detail in one parameter.
                            For i = 1 To rLbx_2.Items.Count
                                c1 = rLbx_2.Items.Item(i - 1).SubItems(1).Text

                                ' Wide list layout (more than 8 columns): amounts, item code and a
                                ' date in column 4 come from fixed subitem positions. Column 11 is
                                ' read only when the second character of ParametrosAndroid is "1".
                                If rLbx_2.Columns.Count > 8 Then
                                    val1 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                                    val2 = rLbx_2.Items.Item(i - 1).SubItems(5).Text
                                    val3 = rLbx_2.Items.Item(i - 1).SubItems(7).Text
                                    val4 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                    val5 = rLbx_2.Items.Item(i - 1).SubItems(8).Text
                                    fecha_det = rLbx_2.Items.Item(i - 1).SubItems(4).Text
                                    val6 = rLbx_2.Items.Item(i - 1).SubItems(10).Text
                                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                        val7 = rLbx_2.Items.Item(i - 1).SubItems(11).Text
                                    Else
                                        val7 = 0
                                    End If
                                Else
                                    ' Narrow layout: val3 is 0 and the date is fixed. Column 6
                                    ' holds c2 when TB_17 is shown (val6 then 0), or val6
                                    ' otherwise (c2 then empty).
                                    val3 = 0
                                    val4 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                                    val5 = rLbx_2.Items.Item(i - 1).SubItems(4).Text
                                    If TB_17.Visible = True Then
                                        c2 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                        val6 = 0
                                    Else
                                        c2 = ""
                                        val6 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                    End If
                                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                        val7 = rLbx_2.Items.Item(i - 1).SubItems(7).Text
                                    Else
                                        val7 = 0
                                    End If
                                    fecha_det = "2016-01-01"
                                End If

                                ' Each record holds: company+c1 ¬ val5 ¬ val1 ¬ val2 ¬ val3 ¬ val6
                                ' ¬ 0 ¬ val4 ¬ _ ¬ c2 ¬ yyyyMMdd ¬ val7 ¬ next index ~. Each
                                ' record closes with the index of the one after it, so only the
                                ' first gets a leading "1~". Two rows give "1~<row 1>¬2~<row
                                ' 2>¬3~".
                                If i = 1 Then
                                    CampFinal = i.ToString & "~" & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬_¬" & Trim(c2) & "¬" & Format(fecha_det, "yyyyMMdd") & "¬" & val7.ToString & "¬" & (i + 1).ToString & "~"
                                Else
                                    CampFinal = CampFinal & codempresa & c1 & "¬" & val5.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & val6.ToString & "¬" & 0.ToString & "¬" & val4.ToString & "¬_¬" & Trim(c2) & "¬" & Format(fecha_det, "yyyyMMdd") & "¬" & val7.ToString & "¬" & (i + 1).ToString & "~"
                                End If
                            Next
                            ' The row count is appended after "¤¤", so two rows end in "¬3~¤¤2".
                            CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString
                            ' Payloads of 8000 characters or more are refused before anything is
                            ' inserted, and the form data stays in place.
                            If Len(CampFinal) > 7999 Then
                                Cursor = Cursors.Default
                                Me.Text = titulo

                                Sql.Parameters.Clear()
                                If datConnection.State = ConnectionState.Open Then
                                    datConnection.Close()
                                End If

                                MessageBox.Show(av_256, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            Else

                                ' An empty CB_53 sets the currency to COP.
                                If CB_53.Text = "" Then
                                    moneda_exp = "COP"
                                Else
                                    moneda_exp = CB_53.Text
                                End If

                                ' Every value is sent as VarChar, numbers through ToString, so
                                ' their text follows the current culture.
                                Sql.CommandText = "Exec spProcedimiento52_windows_2 @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp111, @camp112, @camp113, @camp12, @camp13, @camp14, @camp16, @camp17, @camp18, @camp21, @camp22, @camp23, @camp24, @camp25, @camp26, @camp27, @camp28, @camp29, @camp30"

                                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)

                                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"

                                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = VENDE
                                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""   'CAMPO 9 NO SE USA POR ESO VA VACIO
                                Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                                ' val2 holds the value left in it by the line-item loop above.
                                Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = val2.ToString  'VALOR_IVA
                                Sql.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString  'vr_recibido
                                Sql.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString  'por_rte_fte
                                Sql.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString  'por_rte_iva

                                Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = CB_39.Text
                                Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Lb_12.Text
                                Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                                Sql.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                                ' "W_" plus the last eight characters of av_40. For a 20-character
                                ' av_40, Mid starts at 13 and takes characters 13 to 20. An av_40
                                ' shorter than eight characters gives a start below 1, which Mid
                                ' rejects with an exception.
                                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)

                                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString  'por_rte_ica

                                Sql.Parameters.Add("@camp28", SqlDbType.VarChar).Value = CB_59.Text
                                Sql.Parameters.Add("@camp29", SqlDbType.VarChar).Value = value_bank2.ToString

                                ' Repeats the advance conditions from the start of the method.
                                ' Both branches give "1", so the value is "1" whenever TB_49 is
                                ' shown and saldo_anticipo <= pagtotal - val_tot_anticipo, and "N"
                                ' otherwise.
                                Dim Est_fact As String = "N"
                                If TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo And saldo_anticipo > 0 Then
                                    Est_fact = "1"
                                ElseIf TB_49.Visible = True And saldo_anticipo <= pagtotal - val_tot_anticipo Then
                                    Est_fact = "1"
                                End If
                                Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = Est_fact
                                Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = CB_50.Text
                                Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = saldo_anticipo.ToString
                                Sql.Parameters.Add("@camp24", SqlDbType.VarChar).Value = usuario
                                Sql.Parameters.Add("@camp25", SqlDbType.VarChar).Value = moneda_exp
                                Sql.Parameters.Add("@camp26", SqlDbType.VarChar).Value = trm_valor.ToString
                                Sql.Parameters.Add("@camp27", SqlDbType.VarChar).Value = flete_valor.ToString
                                Sql.Parameters.Add("@camp30", SqlDbType.VarChar).Value = CampFinal
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                recSet.Read()
                                ' consec_id keeps the first column returned by the insert. The
                                ' detail delete and reinsert on the modification path also key
                                ' their rows on consec_id.
                                consec_id = recSet.Item(0)
                                Sql.Parameters.Clear()
                                recSet.Close()
                                mensajefin = aviso20 & consec.ToString

                                ' Electronic invoicing runs after the insert and before printing,
                                ' while the connection is still open.
                                If hab_Pos_m_fe = "S" Then
                                    fact_elect()
                                End If

                                Me.Text = titulo

                                ' "P_I" hands printing to DIALOGO1, shown without blocking and
                                ' loaded with the new consecutive and settings. Otherwise printing
                                ' starts here after a prompt.
                                If pregunta_imp = "P_I" Then
                                    datConnection.Close()
                                    DIALOGO1.doc_a_imp = consec
                                    DIALOGO1.tipo_ambiente = tipo_ambiente
                                    DIALOGO1.tip_doc = "1"
                                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                                    DIALOGO1.Show()
                                Else
                                    MsgBox("PREPARE LA IMPRESORA")
                                    ' CB_31.Text = 0 compares the text numerically with zero. With
                                    ' zero, tipo_ico P or A prints through imp, and a
                                    ' nit_puertocom beginning with COM calls imp_et2 twice. Every
                                    ' other case prints through imp.
                                    If CB_31.Text = 0 And (tipo_ico = "P" Or tipo_ico = "A") Then
                                        consec_dialo1 = consec
                                        imp()
                                        datConnection.Close()
                                    ElseIf CB_31.Text = 0 And Mid(nit_puertocom, 1, 3) = "COM" Then

                                        datConnection.Close()
                                        imp_et2()
                                        imp_et2()
                                    Else
                                        consec_dialo1 = consec
                                        imp()
                                        datConnection.Close()
                                    End If
                                End If
                                consec = consec + 1

                            End If

                        End If

                    ElseIf InStr(1, permisos, "11S") = 0 Then    ' PERMISOS MODIFICAR 
                        ' These branches run only when the document already exists. Without "11S"
                        ' in permisos, the change is refused with av_100.
                        malo_m = "S"
                        mensajefin = av_100
                    ElseIf hab_Pos_m_fe = "S" Then    ' PERMISOS MODIFICAR 
                        ' With electronic invoicing enabled, an existing document is never
                        ' changed.
                        malo_m = "S"
                        mensajefin = "Las facturas electrónicas no se pueden modificar"
                    ElseIf modific = "SI" And modificando = "" Then
                        ' Found, but with modificando empty: only av_335 is prepared, malo_m stays
                        ' empty and nothing is written.
                        mensajefin = av_335
                    ElseIf modific = "SI" And modificando = "S" Then

                        ' Rewrites an existing document's header through spProcedimiento122_W.
                        ' Totals, rates and the date are embedded as text and the other values
                        ' passed as parameters.
                        fecha_pago = Lb_3.Text
                        Me.Text = ".......UPDATING DATA TABLE7......"
                        Sql.CommandText = "exec [spProcedimiento122_W] @camp2, @camp6, " & pagtotal.ToString & ", " & porc_iva.ToString & ", @camp19, @camp7, @camp4, @camp1, @camp3, " & rte_fte.ToString & ", " & rte_iva.ToString & ", @camp8, '" & Format(fecha_pago, "yyyy/MM/dd") & "', " & val10_dcto.ToString & ", @camp14, 'venta', @camp17, @camp18"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_30.Text
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = fecha_pago
                        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Lb_12.Text
                        Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_39.Text
                        Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = VENDE
                        Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                        ' AddWithValue lets the SQL type of @camp19 follow the type of val2
                        ' instead of fixing VarChar.
                        Sql.Parameters.AddWithValue("@camp19", val2)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        Dim error_modif As String = recSet.Item(0).ToString
                        recSet.Close()
                        ' A returned "S" lets the detail rows be replaced. Any other text becomes
                        ' the error shown to the user.
                        If error_modif = "S" Then
                            malo_m = ""
                            ' Details are replaced, not merged: all of the document's rows in
                            ' cr_table7det for the company are deleted, then each list row is
                            ' inserted again.
                            Sql.CommandText = "Delete from [cr_table7det] where DOCUMENT = @camp1 AND COMPANY = @camp2"
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = consec_id.ToString
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()

                            For i = 1 To rLbx_2.Items.Count
                                c1 = rLbx_2.Items.Item(i - 1).SubItems(1).Text
                                If rLbx_2.Columns.Count > 8 Then
                                    ORDEN = rLbx_2.Items.Item(i - 1).SubItems(0).Text
                                    val1 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                                    val2 = rLbx_2.Items.Item(i - 1).SubItems(5).Text
                                    val3 = rLbx_2.Items.Item(i - 1).SubItems(7).Text
                                    val4 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                    val5 = rLbx_2.Items.Item(i - 1).SubItems(8).Text
                                    ' fecha_pago is reused for each row's FECHA_ENTREGA,
                                    ' overwriting the header date read from Lb_3.
                                    fecha_pago = rLbx_2.Items.Item(i - 1).SubItems(4).Text
                                    val6 = rLbx_2.Items.Item(i - 1).SubItems(10).Text
                                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                        val7 = rLbx_2.Items.Item(i - 1).SubItems(11).Text
                                    Else
                                        val7 = 0
                                    End If
                                Else
                                    val3 = 0
                                    val4 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                                    val5 = rLbx_2.Items.Item(i - 1).SubItems(4).Text
                                    If TB_17.Visible = True Then
                                        c2 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                        val6 = 0
                                    Else
                                        val6 = rLbx_2.Items.Item(i - 1).SubItems(6).Text
                                    End If
                                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                                        val7 = rLbx_2.Items.Item(i - 1).SubItems(7).Text
                                    Else
                                        val7 = 0
                                    End If
                                    fecha_pago = "2016-01-01"
                                End If
                                Me.Text = ".......INSERTING DATA TABLA7DET......"

                                ' ORDENPTOS takes the list position i, so the stored order follows
                                ' rLbx_2. VALOR6 is always 0 and DATO1 is empty.
                                Sql.CommandText = "insert into [cr_table7det] (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, ORDENPTOS, [IVA_PTO]) values(" & consec_id & ", @camp1, @camp2, @camp3, @camp5, @camp6, @camp7, @camp8, @camp9, " & 0.ToString & ", @camp10, '', @camp4, '" & Format(fecha_pago, "yyyy/MM/dd") & "', " & i.ToString & ", @camp11)"
                                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
                                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Lb_12.Text
                                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & c1
                                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c2
                                Sql.Parameters.AddWithValue("@camp5", val5)
                                Sql.Parameters.AddWithValue("@camp6", val1)
                                Sql.Parameters.AddWithValue("@camp7", val2)
                                Sql.Parameters.AddWithValue("@camp8", val3)
                                Sql.Parameters.AddWithValue("@camp9", val6)
                                Sql.Parameters.AddWithValue("@camp10", val4)
                                Sql.Parameters.AddWithValue("@camp11", val7)
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()

                            Next
                            ' The success message names the modified document from TextBox52.
                            mensajefin = aviso19 & TextBox52.Text
                        Else
                            malo_m = "S"
                            mensajefin = error_modif
                        End If
                        datConnection.Close()
                        Me.Text = titulo

                    End If
                    ' Without the print dialog, every outcome is shown, as an error when malo_m is
                    ' "S". With "P_I", a message appears only for modifications (TextBox52
                    ' filled), since a new invoice has already opened DIALOGO1.
                    If pregunta_imp <> "P_I" Then
                        If malo_m = "S" Then
                            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    ElseIf malo_m = "S" And hab_Pos_m_fe = "S" And TextBox52.Text <> "" Then
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ElseIf malo_m = "S" And TextBox52.Text <> "" Then
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ElseIf modificando = "" And TextBox52.Text <> "" Then
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ElseIf malo_m = "" And TextBox52.Text <> "" Then
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                    ' Each path that reaches this point clears the form, whether the save
                    ' succeeded or a modification was refused.
                    LIMPIAR()
                    ProgressBar1.Visible = False
                    Cursor = Cursors.Default
                    Me.Text = titulo

                End If

            End If

            ' Also reached when the user answers No, so the connection opened for the lookup is
            ' closed here.
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
        Catch ex As Exception
            ' Any exception restores caption and cursor, drops pending parameters, and closes the
            ' shared reader and connection so the next call can open them again.
            Cursor = Cursors.Default
            Me.Text = titulo
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            MsgBox("error " & Err.Description)
            ' Marks the failure so the next confirmed save takes the spProcedimiento183 branch
            ' instead of inserting.
            error_al_grabar = "S"
        End Try

    End Sub


End Class
