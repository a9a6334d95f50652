' Saves a payroll adjustment document for the PEDIDO form, either creating a new one through a
' stored procedure or rewriting an existing one's header and detail rows. When CB_39 holds a
' value, a stored procedure first returns three messages, one of which can block the save. Then
' the visible required fields, SQL text checks and payment date are validated before the user is
' asked to confirm. The shared Sql command, recSet reader and datConnection are reused for every
' query, so each step clears parameters and closes the reader before the next. Option Compare Text
' makes the string = and < tests below case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stops with a message at the first failed check, and writes to cr_table17 only after every
    ''' check passes and the user answers Yes; any runtime error jumps to HayError.
    ''' </summary>
    Private Sub sav_Ajuste_nom_elec_Optimizado()
        On Error GoTo HayError

        ' verduplicado runs first because the duplicado flag tested further down is read after it.
        verduplicado()

        ' Each message defaults to "N", meaning nothing to report, and changes only when the
        ' stored procedure returns a row; with CB_39 empty all three stay "N", so none of them can
        ' block the save.
        Dim msn_nom As String = "N"
        Dim msn_prov As String = "N"
        Dim msn_cost As String = "N"

        titulo = Me.Text
        ' A non-empty CB_39 turns on the electronic payroll path (hab_Pos_m_fe = "S"), which gates
        ' both the pre-check query here and the ajuste_nomina_elect call after a new save.
        If CB_39.Text <> "" Then
            hab_Pos_m_fe = "S"
        Else
            hab_Pos_m_fe = "N"
        End If

        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la Nómina electrónica......"

            conexionppal()
            ' The first three columns of the returned row are read as the payroll, supplier and
            ' cost messages, in that order; they are assigned straight into strings, so a NULL
            ' there raises an error that goes to HayError.
            Sql.CommandText = "EXEC [spProcedimiento186] @empresa, @tipcons, @prov"
            Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after execution because the same Sql object is reused
            ' for every command in this method, so the next command starts with only its own
            ' parameters.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()

                msn_nom = recSet.Item(0)
                msn_prov = recSet.Item(1)
                msn_cost = recSet.Item(2)

            End If
            recSet.Close()
            ' The connection is closed here, and conexionppal is called again before the save
            ' queries.
            datConnection.Close()

            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' The supplier and cost messages are only shown as notices and, unlike msn_nom, never stop
        ' the save.
        If msn_prov <> "N" Then
            MessageBox.Show(msn_prov)
        End If
        If msn_cost <> "N" Then
            MessageBox.Show(msn_cost)
        End If

        ' The list that must have items depends on the path: rLbx_2 when CB_39 is empty, rrLbx_5
        ' when it is not.
        If Me.rLbx_2.Items.Count < 1 And CB_39.Text = "" Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If

        If Me.rrLbx_5.Items.Count < 1 And CB_39.Text <> "" Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If

        If duplicado = "SI" Then
            MsgBox(av_106, vbCritical)
            Exit Sub
        End If

        ' Each required field is enforced only while visible, so hidden controls may stay empty;
        ' Lb_12 is a label, so it gets no Focus call.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, vbCritical)
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, vbCritical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, vbCritical)
            CB_31.Focus()
            Exit Sub
        End If
        If CB_51.Text = "" And CB_51.Visible = True Then
            MsgBox(aviso9 & " " & rLb_51.Text & " " & aviso10, vbCritical)
            CB_51.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_40.Text = "" And TB_40.Visible = True Then
            MsgBox(aviso9 & " " & rLb_40.Text & " " & aviso10, vbCritical)
            TB_40.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, vbCritical)
            TB_1.Focus()
            Exit Sub
        End If

        ' A True result from validacionSQL rejects the field: focus moves to that control and
        ' nothing is saved.
        If validacionSQL(Trim(Me.TB_10.Text), av_154) = True Then
            Me.TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_40.Text, av_154) = True Then
            Me.TB_40.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.TB_1.Text, av_154) = True Then
            Me.TB_1.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.TB_5.Text, av_154) = True Then
            Me.TB_5.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            Me.CB_31.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            Me.CB_30.Focus()
            Exit Sub
        End If

        ' Payment dates earlier than 2015-01-01 are refused, and focus returns to TB_40.
        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If

        ' A payroll message from the procedure is the only pre-check result that blocks the save.
        If msn_nom <> "N" Then
            MsgBox(msn_nom, vbCritical)
            Exit Sub
        Else
            conexionppal()
            ' Looks for an existing document whose DOC_COMP equals TextBox52. TIP0 must be 'E'
            ' when the row's TIP_CONS matches CB_39 and 'G' otherwise, and the MAX queries below
            ' use the same filter, so each type keeps its own numbering. A NULL ESTADO_CUNE reads
            ' as '1'.
            Sql.CommandText = "Select DOCUMENT, IsNull(ESTADO_CUNE, '1') from [cr_table17] Where DOC_COMP = @camp1 AND COMPANY = @empresa AND TIP0 = CASE WHEN TIP_CONS = @tipcons THEN 'E' ELSE 'G' END"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            ' est_cune defaults to "4" when no document is found, but it is only checked in the
            ' modify branches, which need a found row.
            Dim est_cune As String = "4"

            If recSet.HasRows Then
                ' modific records whether this is an update ("SI") or a new document ("NO"), and
                ' it decides both the consecutive number and the branch taken below.
                modific = "SI"
                recSet.Read()
                est_cune = recSet.Item(1)
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
            Else
                modific = "NO"
            End If
            recSet.Close()

            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Mensaje = aviso14
            Título = aviso13

            ' Nothing is written unless the user answers Yes, and the default button is No.
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = MsgBoxResult.Yes Then

                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Me.Text = ".......RUN QUERY CONSEC......"

                ' Example: if the highest DOC_COMP is 57, a new document gets consec 58 while a
                ' modification gets 57; an empty table gives 0, so the first new document is 1.
                Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] Where COMPANY = @empresa AND TIP0 = CASE WHEN TIP_CONS = @tipcons THEN 'E' ELSE 'G' END"
                Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                If modific = "SI" Then
                    consec = recSet.Item(0)
                Else
                    consec = recSet.Item(0) + 1
                End If
                recSet.Close()

                Dim rLbx_2_items, rLbx_2_items1 As Integer
                Dim rrLbx_5_items, rrLbx_5_items2 As Integer

                If modific = "NO" Then

                    ' On the new-document path, the rrLbx_5 rows are packed into one string for
                    ' the stored procedure instead of being inserted one by one.
                    rrLbx_5_items = Me.rrLbx_5.Items.Count

                    ' The counter is 1-based because it also supplies the sequence numbers in the
                    ' packed string, hence the -1 when indexing Items.
                    For rrLbx_5_items2 = 1 To rrLbx_5_items

                        ' Each row gives the account ("NOMIN" plus column 1), then columns 7, 3,
                        ' 4, 5 and 6, then the period dates from columns 8 and 9.
                        c1 = "NOMIN" & Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(1).Text
                        val4 = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(7).Text
                        c2 = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(3).Text
                        val1 = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(4).Text
                        val2 = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(5).Text
                        val3 = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(6).Text
                        fecha_ini_nom = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(8).Text
                        fecha_fin_nom = Me.rrLbx_5.Items(rrLbx_5_items2 - 1).SubItems(9).Text
                        ' Both period dates are sent as yyyyMMdd HH:mm text.
                        c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                        c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString

                        If rrLbx_5_items2 = 1 Then
                            ' Only the first row begins with "1~". Every row is eight fields
                            ' joined by "¬", followed by the next row number and "~". Two rows
                            ' give 1~NOMINa¬…¬2~NOMINb¬…¬3~, and the line after the loop appends
                            ' ¤¤2, the row count.
                            CampFinal = rrLbx_5_items2.ToString & "~" & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (rrLbx_5_items2 + 1).ToString & "~"
                        Else
                            CampFinal = CampFinal & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (rrLbx_5_items2 + 1).ToString & "~"
                        End If
                    Next

                    CampFinal = CampFinal & "¤¤" & Me.rrLbx_5.Items.Count.ToString

                    ' Parameters are bound by name, so their Add order need not match the EXEC
                    ' list; the second argument is the literal 0.
                    Sql.CommandText = "exec [spProcedimiento192] @empresa,0, @rtefte,@camp7,@camp5,@camp6,@camp1,@pagtotal,@camp2, @iva, @usuario, @campfinal,@camp15, @fechapago, @camp17, @camp18, @camp19"

                    Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@rtefte", SqlDbType.Float).Value = rte_fte
                    Sql.Parameters.Add("@pagtotal", SqlDbType.Float).Value = pagtotal
                    Sql.Parameters.Add("@iva", SqlDbType.Float).Value = porc_iva
                    Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@campfinal", SqlDbType.VarChar).Value = CampFinal
                    Sql.Parameters.Add("@fechapago", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(Me.TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Me.TB_1.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Me.TB_5.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Me.CB_30.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "0"
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Me.Lb_12.Text
                    ' SelectedIndex is 0-based, so the first adjustment type is sent as 1, and no
                    ' selection (-1) is sent as 0.
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = (CB_51.SelectedIndex + 1)
                    ' Takes the last eight characters of av_40 after "W_"; if av_40 has fewer than
                    ' eight characters, Mid gets a start below 1 and raises an error that goes to
                    ' HayError.
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = "E"
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    Me.Text = ".......CONSULTING CONSEC......"

                    ' After the procedure runs, the highest DOCUMENT for the same company and type
                    ' is read back as consec_id.
                    Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table17] Where COMPANY = @empresa AND TIP0 = CASE WHEN TIP_CONS = @tipcons THEN 'E' ELSE 'G' END"
                    Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    consec_id = recSet.Item(0)
                    recSet.Close()

                    ' The final message reports consec, the DOC_COMP number, not the internal
                    ' DOCUMENT id.
                    mensajefin = aviso20 & consec.ToString

                    ' ajuste_nomina_elect runs only on the electronic path, and only after consec
                    ' and consec_id have been set.
                    If hab_Pos_m_fe = "S" Then
                        ajuste_nomina_elect()
                    End If

                    Me.Text = titulo

                    ' With pregunta_imp = "P_I", printing is handed to DIALOGO1 with document type
                    ' "6"; otherwise the user is asked, and imp() prints directly. The connection
                    ' is closed first in both cases.
                    If pregunta_imp = "P_I" Then
                        datConnection.Close()
                        DIALOGO1.doc_a_imp = consec
                        DIALOGO1.tipo_ambiente = tipo_ambiente
                        DIALOGO1.tip_doc = "6"
                        DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                        DIALOGO1.Show()
                    Else
                        datConnection.Close()
                        Mensaje = aviso27
                        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                        Título = "PRINT"
                        Respuesta = MsgBox(Mensaje, Estilo, Título)
                        If Respuesta = MsgBoxResult.Yes Then
                            imp()
                        End If
                    End If

                ElseIf InStr(1, permisos, "33S") = 0 Then
                    ' The update branches are reached only when modific is "SI". A permissions
                    ' string without "33S" refuses the change first.
                    mensajefin = av_100
                ElseIf est_cune = "3" Or est_cune = "4" Then
                    ' An ESTADO_CUNE of 3 or 4 locks the document against changes.
                    mensajefin = av_398
                ElseIf modific = "SI" And modificando = "" Then
                    ' An empty modificando means the document was not opened for editing, so
                    ' nothing is written.
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then

                    ' consec_id is not set on this path, so it must already hold the DOCUMENT id
                    ' of the loaded document; the header is updated in place and its detail rows
                    ' are replaced.
                    Me.Text = ".......UPDATING DATA TABLE17......"

                    Sql.CommandText = "Update [cr_table17] Set Vr_2 = @rtefte, PROVEEDOR = @prov, [OBSERV] = @camp1, IVA = @iva, TIPO_AJUSTE_NOMINA = @camp15, TOTAL_ND = @pagtotal, FECHA_FRA = @fechapago, PAGO = @camp3, [USER MODIFIC] = @usuario, P_VERS_MODIF = @camp17, [NOW MODIFI] = getdate() WHERE DOCUMENT = @docid AND COMPANY = @empresa"
                    Sql.Parameters.Add("@rtefte", SqlDbType.Float).Value = rte_fte
                    Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
                    Sql.Parameters.Add("@iva", SqlDbType.Float).Value = porc_iva
                    Sql.Parameters.Add("@pagtotal", SqlDbType.Float).Value = pagtotal
                    Sql.Parameters.Add("@fechapago", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.Add("@usuario", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(Me.TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Me.TB_1.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Me.TB_5.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = (CB_51.SelectedIndex + 1)
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' All detail rows are deleted before reinserting so that the detail matches
                    ' rLbx_2 exactly; an empty rLbx_2 leaves the document with no detail rows.
                    Sql.CommandText = "Delete from [cr_table17det3] where DOCUMENT = @docid AND COMPANY = @empresa"
                    Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    rLbx_2_items1 = Me.rLbx_2.Items.Count

                    ' Each row becomes one detail record: account "NOMIN" plus column 1, amount
                    ' from column 3 and note from column 4, all with FraPV as FACTURA.
                    For rLbx_2_items = 1 To rLbx_2_items1

                        c1 = "NOMIN" & Me.rLbx_2.Items(rLbx_2_items - 1).SubItems(1).Text
                        val4 = Me.rLbx_2.Items(rLbx_2_items - 1).SubItems(3).Text
                        c2 = Me.rLbx_2.Items(rLbx_2_items - 1).SubItems(4).Text

                        Me.Text = ".......INSERTING DATA TABLA17DET......"

                        Sql.CommandText = "insert into [cr_table17det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1,OBSERV) values(@docid, @empresa, @camp2, @cuenta, @vr1, @observ)"
                        Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id
                        Sql.Parameters.Add("@empresa", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                        Sql.Parameters.Add("@cuenta", SqlDbType.VarChar).Value = c1
                        ' val4 is text sent as a Float parameter, so a non-numeric amount fails at
                        ' execution and jumps to HayError.
                        Sql.Parameters.Add("@vr1", SqlDbType.Float).Value = val4
                        Sql.Parameters.Add("@observ", SqlDbType.VarChar).Value = c2
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next

                    Sql.Parameters.Clear()
                    recSet.Close()

                    datConnection.Close()
                    mensajefin = aviso19 & TextBox52.Text
                End If
                ' Shown on every confirmed branch, either as the success text or as the reason the
                ' update was refused; the form is then cleared by limpiar.
                Respuesta = MsgBox(mensajefin)
                limpiar()
                Me.ProgressBar1.Visible = False
                Me.Cursor = Cursors.Default
                Me.Text = titulo
            End If
        End If

        ' Closes the connection when a branch left it open, such as the user answering No at the
        ' confirmation.
        If datConnection.State <> ConnectionState.Open Then Exit Sub

        datConnection.Close()
        Exit Sub

' Restores the cursor and title and clears leftover parameters so the next use of Sql starts
' clean; it then closes an open reader and connection and shows the error text.
HayError:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
