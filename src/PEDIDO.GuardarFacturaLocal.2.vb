' Saves the current order as an invoice in the local SQL Server database, either inserting a new
' document or updating the one whose number is in TextBox52. A single routine checks the required
' fields, asks for confirmation, and gets the next consecutive number. It can lock the
' installation when the validity period has run out. It then packs every list row into one
' delimited string stored with the invoice, writes the record, prints, and clears the form. Option
' Compare Text makes every string "=" and "<>" here case-insensitive, so duplicado = "si" also
' matches "SI".
Option Compare Text

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.ComponentModel
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' calcpaque runs before the On Error line, so an error raised inside it is not caught by
    ''' MERR_0 and goes straight to the caller. Checks run in a fixed order, and each one exits on
    ''' the first failure, so the user sees only one missing field at a time.
    ''' </summary>
    Private Sub sav_fact_local()
        calcpaque()
        ' Any runtime error after this point jumps to MERR_0. That includes a failed connection, a
        ' non-numeric cell converted to Double, and a Mid with an invalid start.
        On Error GoTo MERR_0
        Dim titulo, malo_m As String

        titulo = Me.Text
        ' verduplicado runs only for T_e "03". The duplicado/ImeiDup check below reads whatever
        ' state it leaves.
        If T_e = "03" Then
            verduplicado()
        End If
        ' Val turns non-numeric or empty text into 0, so CB_30 is demanded whenever CB_31 is not a
        ' positive number and CB_30 is shown, for example CB_31 = "abc".
        If Val(CB_31.Text) <= 0 And CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A total of exactly 0 or 1 is refused in the same way as an empty order.
        If pagtotal = 0 Or pagtotal = 1 Then
            MsgBox(av_206, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" And ImeiDup <> "" Then
            MsgBox(av_106 & "  |  Imei: " & ImeiDup & " |", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Each required-field check applies only while its control is visible, so a hidden empty
        ' control never blocks the save.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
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
        If TB_36.Text = "" And TB_36.Visible = True Then
            MsgBox(aviso9 & " " & rLb_36.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_36.Focus()
            Exit Sub
        End If
        If TB_37.Text = "" And TB_37.Visible = True Then
            MsgBox(aviso9 & " " & rLb_37.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_37.Focus()
            Exit Sub
        End If

        ' While an existing document is loaded, the document type cannot change. The combo is put
        ' back to tip_cons_llamado and the save stops, so the user must press save again.
        If CB_39.Text <> tip_cons_llamado And TextBox52.Text <> "" Then
            MsgBox(av_237, MsgBoxStyle.Critical)
            CB_39.Text = tip_cons_llamado
            Exit Sub
        End If

        ' validacionSQL returning True stops the save and focuses the offending field. Every check
        ' passes the same av_154 message.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If


        If validacionSQL(CB_39.Text, av_154) = True Then
            CB_39.Focus()
            Exit Sub
        End If
        malo_m = ""

        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        ' The connection is rebuilt from the local server settings on each save, and it must be
        ' closed on every exit path because the same object is opened again next time.
        datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
        datConnection3.Open()
        ' With a document number, a row with the same number, company and type means edit mode
        ' (modific "SI"). A NULL stored type is compared as empty text. With no number, the save
        ' is always a new insert.
        If TextBox52.Text <> "" Then
            Sql3.CommandText = "Select DOCUMENT from [cr_table7] Where DOC_COMP = @camp1 AND COMPANY = @camp3 AND IsNull([TIP_CONS],'') = @camp2"
            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Me.CB_39.Text
            Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            ' Sql3 is shared across all queries here, so its parameters are cleared after every
            ' execute and the next command starts with only its own names.
            Sql3.Parameters.Clear()
            If recSet3.HasRows = True Then
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "CysaRio")
            Else
                modific = "NO"
            End If
            recSet3.Close()
        Else
            modific = "NO"
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' Pressing Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13

        ' Nothing is written unless the user answers Yes. On No, control drops to the connection
        ' check at the end of the method.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
#Disable Warning BC42016 ' Conversión de Object a Boolean de forma implícita.
        If Respuesta = vbYes Then
#Enable Warning BC42016 ' Conversión de Object a Boolean de forma implícita.
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' consec becomes the highest consLocal for this company and type plus one. An empty
            ' table gives IsNull 0, so consec is 1. This value is shown and printed, while the
            ' INSERT below recomputes the stored number on the server.
            Sql3.CommandText = "select IsNull(Max(consLocal),0) from [Consecutivos] where Company = @camp2 AND T_C = @camp1"
            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.CB_39.Text
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            recSet3.Read()
            consec = recSet3.Item(0) + 1
            Sql3.Parameters.Clear()
            recSet3.Close()
            ' bloquear_local sets diasvigencia from fecha_pago. A value below 1 takes the locking
            ' branch instead of saving.
            bloquear_local(fecha_pago)
            ' The locking branch encrypts a fixed marker word and the user's mail with Simple3Des.
            ' It writes the marker into ActualUltFecha of the Company row whose stored Mail equals
            ' the encrypted mail. It then shuts the application down without saving the invoice.
            If diasvigencia < 1 Then
                bloquedo_x_fecha = "S"

                Dim Semilla As String = "ENCRYPTION_KEY_PLACEHOLDER"
                Dim Mensaje As String
                Dim FechaEncriptada As String
                Dim mailencriptado As String
                Dim ObjEncriptador As New Simple3Des(Semilla)

                Mensaje = "BLOQUEADO"
                FechaEncriptada = ObjEncriptador.EncryptData(Mensaje)
                mailencriptado = ObjEncriptador.EncryptData(usuario)
                Sql3.CommandText = "UPDATE Company SET ActualUltFecha = @camp1 WHERE Company = @camp2 and Mail = @camp3"
                Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = FechaEncriptada
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = mailencriptado
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                Sql3.Parameters.Clear()
                recSet3.Close()
                MsgBox(av_76, MsgBoxStyle.Critical)
                datConnection3.Close()
                REPORTES.Close()
                CLIENTE.Close()
                Me.Text = ".......DISCONNECTED FROM SERVER..."
                Me.Cursor = Cursors.WaitCursor
                Dim cont1 As Integer
                ' The loop walks backwards because closing a form removes it from OpenForms. It
                ' stops at index 1, so form 0 is never closed here. Forms named AB and inicio are
                ' also skipped; inicio and this form are closed explicitly afterwards.
                For cont1 = Application.OpenForms.Count - 1 To 1 Step -1
                    Dim OpenForm As Form = Application.OpenForms(cont1)
                    If Not OpenForm.Name = "AB" And Not OpenForm.Name = "inicio" Then
                        Me.Text = ".......CLOSING SOFTWARE......" & OpenForm.Text
                        OpenForm.Close()
                    End If

                Next

                Me.Text = ".......CLOSING SOFTWARE ......CLEANING MEMORY"
                ClearMemory()
                Me.Cursor = Cursors.Default
                inicio.Close()
                Me.Close()
                Exit Sub
            End If
            Dim cantidad As Integer
            Dim i As Integer
            Dim fecha_llamado As Date
            Dim camp1 As String
            Dim camp1_valor, camp2_valor, camp3_valor, camp111_valor As Double
            Dim camp4_valor, camp5_valor As Double
            Dim camp7_valor As Double
            Dim camp6 As String
            ' Each list row becomes one record of CampFinal. The loop is 1-based, so items are
            ' read at i - 1.
            cantidad = rLbx_2.Items.Count
            For i = 1 To cantidad

                camp1 = rLbx_2.Items(i - 1).SubItems(1).Text


                ' Lists with more than 8 columns use the wide layout, taking values from subitems
                ' 3 to 11. camp1_valor and camp2_valor are assigned only in this branch.
                If rLbx_2.Columns.Count > 8 Then


                    ' Assigning cell text to a Double converts it implicitly, so a non-numeric
                    ' cell raises an error and ends in MERR_0.
                    camp1_valor = rLbx_2.Items(i - 1).SubItems(3).Text
                    camp2_valor = rLbx_2.Items(i - 1).SubItems(5).Text
                    camp3_valor = rLbx_2.Items(i - 1).SubItems(7).Text
                    camp4_valor = rLbx_2.Items(i - 1).SubItems(6).Text
                    camp5_valor = rLbx_2.Items(i - 1).SubItems(8).Text
                    fecha_llamado = rLbx_2.Items(i - 1).SubItems(4).Text
                    camp111_valor = rLbx_2.Items(i - 1).SubItems(10).Text
                    ' The second character of ParametrosAndroid being "1" enables the extra
                    ' column. Otherwise that field is stored as 0.
                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                        camp7_valor = rLbx_2.Items(i - 1).SubItems(11).Text
                    Else
                        camp7_valor = 0
                    End If
                Else
                    camp3_valor = 0
                    camp4_valor = rLbx_2.Items(i - 1).SubItems(3).Text
                    camp5_valor = rLbx_2.Items(i - 1).SubItems(4).Text
                    ' In the narrow layout, subitem 6 is text (camp6) when TB_17 is visible, and a
                    ' number (camp111_valor) otherwise.
                    If TB_17.Visible = True Then
                        camp6 = rLbx_2.Items(i - 1).SubItems(6).Text
                        camp111_valor = 0
                    Else
                        camp6 = ""
                        camp111_valor = rLbx_2.Items(i - 1).SubItems(6).Text

                    End If
                    If Mid(ParametrosAndroid, 2, 1) = "1" Then
                        camp7_valor = rLbx_2.Items(i - 1).SubItems(7).Text
                    Else
                        camp7_valor = 0
                    End If
                    ' The narrow layout has no date column, so a fixed date is written into the
                    ' date field.
                    fecha_llamado = CDate("2016-01-01")
                End If

                ' Each record is codempresa joined to camp1, then 12 "¬"-separated fields, ending
                ' in the next row number and "~". Only the first record gets the "1~" prefix. Two
                ' rows give "1~<key>¬…¬2~<key>¬…¬3~". Numbers use ToString, so the decimal
                ' separator follows the current culture.
                If i = 1 Then
                    CampFinal = i.ToString & "~" & codempresa & camp1 & "¬" & camp5_valor.ToString & "¬" & camp1_valor.ToString & "¬" & camp2_valor.ToString & "¬" & camp3_valor.ToString & "¬" & camp111_valor.ToString & "¬" & 0.ToString & "¬" & camp4_valor.ToString & "¬" & "_" & "¬" & Trim(camp6) & "¬" & Format(fecha_llamado, "yyyyMMdd") & "¬" & camp7_valor.ToString & "¬" & (i + 1).ToString & "~"
                Else
                    CampFinal = CampFinal & codempresa & camp1 & "¬" & camp5_valor.ToString & "¬" & camp1_valor.ToString & "¬" & camp2_valor.ToString & "¬" & camp3_valor.ToString & "¬" & camp111_valor.ToString & "¬" & 0.ToString & "¬" & camp4_valor.ToString & "¬" & "_" & "¬" & Trim(camp6) & "¬" & Format(fecha_llamado, "yyyyMMdd") & "¬" & camp7_valor.ToString & "¬" & (i + 1).ToString & "~"

                End If
            Next
            ' The trailer "¤¤" plus the row count ends the string. For the two rows above, it ends
            ' "…¬3~¤¤2".
            CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString
            camp_Final_w = CampFinal

            ' A string over 7999 characters is refused before any INSERT or UPDATE. Only the
            ' read-only consecutive query has run, so nothing needs undoing.
            If Len(CampFinal) > 7999 Then
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                Sql3.Parameters.Clear()
                If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
                MessageBox.Show(av_256, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If


            ' New invoice: one batch inserts the row and takes DOC_COMP as MAX(consLocal)+1 on the
            ' server. It then selects the highest DOC_COMP for the company and type, which is the
            ' first result set read into consec_id. Finally it increments consLocal so the next
            ' save gets the following number.
            If modific = "NO" Then
                ' Lb_3 text is converted to a date, then sent as a "yyyy/MM/dd" string like every
                ' other value in this statement.
                fecha_pago = Lb_3.Text
                Me.Text = ".......INSERTING DATA invoice......"
                Sql3.CommandText = "INSERT INTO cr_table7 (DOC_COMP, Company, TOTAL_FACT, OBSERV, IMP, VENDEDOR, FORMA_PAGO, CAMPO1, CAMPO2, VALT1, VALT2, VALT3, VALT4, VALT5, TIP_CONS, [CLIENTE],[FECHA_FRA], DCTO, P_VERS, RTE_ICA, CadenaFra) VALUES ((Select IsNull(Max(consLocal),0)+1 as total from [Consecutivos] Where COMPANY = @camp2 AND T_C = @camp12), @camp2, @camp3, @camp4, @camp5, @camp6, @camp7, @camp8, @camp9, @camp10, @camp11, @camp111, @camp112, @camp113, @camp12, @camp13,@camp14,@camp16,@camp17, @camp18, @camp19) select IsNull(Max(DOC_COMP),0) from [cr_table7] where COMPANY = @camp2 AND TIP_CONS = @camp12 Update Consecutivos set consLocal = consLocal+1 where Company = @camp2 AND T_C = @camp12"
                Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql3.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                ' The seller stored is the first two characters of usuario.
                Sql3.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql3.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                Sql3.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                Sql3.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                Sql3.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                Sql3.Parameters.Add("@camp11", SqlDbType.VarChar).Value = camp2_valor.ToString
                Sql3.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString
                Sql3.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString
                Sql3.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString
                Sql3.Parameters.Add("@camp12", SqlDbType.VarChar).Value = Me.CB_39.Text
                Sql3.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Me.Lb_12.Text
                Sql3.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                Sql3.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                ' The version tag is "W_" plus the last eight characters of av_40. For a
                ' 20-character av_40, Mid starts at 13 and takes 8. If av_40 is shorter than 8,
                ' the start falls below 1 and Mid raises an error.
                Sql3.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql3.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString
                Sql3.Parameters.Add("@camp19", SqlDbType.VarChar).Value = CampFinal
                Sql3.Connection = datConnection3
                recSet3 = Sql3.ExecuteReader
                recSet3.Read()
                consec_id = recSet3.Item(0)
                Sql3.Parameters.Clear()
                recSet3.Close()
                mensajefin = aviso20 & consec.ToString
                Me.Text = titulo
                ' In "P_I" mode, printing is handed to DIALOGO1 with the local number consec.
                ' datConnection, a different connection from the one used here, is closed first.
                If pregunta_imp = "P_I" Then
                    datConnection.Close()
                    DIALOGO1.doc_a_imp = consec
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.tip_doc = "1"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe
                    DIALOGO1.Show()
                Else
                    MsgBox("PREPARE LA IMPRESORA")
                    ' Comparing CB_31.Text with 0 converts the text to a number. Payment 0 with
                    ' icon type P or A prints with imp_local. Payment 0 with a nit_puertocom
                    ' starting "COM" closes the connection and calls imp_et2 twice. Every other
                    ' case also uses imp_local.
                    If CB_31.Text = 0 And (tipo_ico = "P" Or tipo_ico = "A") Then
                        consec_dialo1 = consec
                        imp_local()
                        datConnection3.Close()
                    Else
                        If CB_31.Text = 0 And Mid(nit_puertocom, 1, 3) = "COM" Then
                            datConnection3.Close()
                            imp_et2()
                            imp_et2()
                        Else
                            consec_dialo1 = consec
                            imp_local()
                            datConnection3.Close()
                        End If
                    End If
                End If
                ' Only the in-memory counter advances here. The stored counter was advanced by the
                ' batch above.
                consec = consec + 1
            Else
                ' Editing requires "11S" somewhere in permisos, matched case-insensitively.
                ' Without it, nothing is written and av_100 becomes the final message, flagged as
                ' an error through malo_m.
                If InStr(1, permisos, "11S", CompareMethod.Text) = 0 Then
                    malo_m = "S"
                    mensajefin = av_100
                ElseIf modific = "SI" Then
                    fecha_pago = Lb_3.Text
                    Me.Text = ".......UPDATING DATA TABLE7......"
                    ' The edit rewrites the totals, payment, customer, date, discount,
                    ' withholdings and packed rows of the matching document, and stamps the server
                    ' time and the two-character user.
                    Sql3.CommandText = "UPDATE cr_table7 Set [TOTAL_FACT] = @camp3, [VALT1] = @camp10, [VALT2] = @camp11, [NOW_MODIFI] = GETDATE(), [USER_MODIFIC] = @camp6, FORMA_PAGO = @camp7, [OBSERV] = @camp4, CAMPO1 = @camp8, VALT4 = @camp112, VALT5 = @camp113, [CLIENTE] = @camp13, [FECHA_FRA] = @camp14, DCTO = @camp16, RTE_ICA = @camp18, P_VERS_MODIF = @camp17, CadenaFra = @camp19 WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 and [TIP_CONS] = @camp12"
                    Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
                    Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql3.Parameters.Add("@camp3", SqlDbType.VarChar).Value = pagtotal.ToString
                    Sql3.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql3.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "S"
                    Sql3.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                    Sql3.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CB_31.Text
                    Sql3.Parameters.Add("@camp8", SqlDbType.VarChar).Value = CB_30.Text
                    Sql3.Parameters.Add("@camp9", SqlDbType.VarChar).Value = ""
                    Sql3.Parameters.Add("@camp10", SqlDbType.VarChar).Value = porc_iva.ToString
                    Sql3.Parameters.Add("@camp11", SqlDbType.VarChar).Value = camp2_valor.ToString
                    Sql3.Parameters.Add("@camp111", SqlDbType.VarChar).Value = vr_recibido.ToString
                    Sql3.Parameters.Add("@camp112", SqlDbType.VarChar).Value = rte_fte.ToString
                    Sql3.Parameters.Add("@camp113", SqlDbType.VarChar).Value = rte_iva.ToString
                    Sql3.Parameters.Add("@camp12", SqlDbType.VarChar).Value = Me.CB_39.Text
                    Sql3.Parameters.Add("@camp13", SqlDbType.VarChar).Value = Me.Lb_12.Text
                    Sql3.Parameters.Add("@camp14", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql3.Parameters.Add("@camp16", SqlDbType.VarChar).Value = val10_dcto.ToString
                    Sql3.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql3.Parameters.Add("@camp18", SqlDbType.VarChar).Value = rte_ica.ToString
                    Sql3.Parameters.Add("@camp19", SqlDbType.VarChar).Value = CampFinal


                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader
                    Sql3.Parameters.Clear()
                    recSet3.Read()

                    recSet3.Close()
                    datConnection3.Close()
                    Me.Text = titulo
                End If
            End If

            ' Outside "P_I" mode, the final message always appears, with an error icon if malo_m
            ' is "S". In "P_I" mode, both branches show only the refusal for an existing document,
            ' so success messages are not shown here.
            If pregunta_imp <> "P_I" Then
                If malo_m = "S" Then
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If malo_m = "S" And hab_Pos_m_fe = "S" And TextBox52.Text <> "" Then
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    If malo_m = "S" And TextBox52.Text <> "" Then
                        MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If

            ' The form is cleared after every confirmed attempt, including a refused edit.
            limpiar()
            ProgressBar1.Visible = False

            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' This closes the connection on paths that left it open, such as a No answer or the "P_I"
        ' print path.
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        Exit Sub
' The error handler restores the title and cursor and clears shared parameters. It closes any open
' reader and connection so the next save can reopen them, then shows the runtime error text.
MERR_0:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql3.Parameters.Clear()
        If recSet3.IsClosed = False Then recSet3.Close()
        If datConnection3.State = ConnectionState.Open Then datConnection3.Close()
        MsgBox("error " & Err.Description)

    End Sub

End Class
