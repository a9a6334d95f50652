' Saves the form's expense document (types G and E) to the database, as a new record or as an edit
' of an existing one. When hpm2 is "D" or a CB_39 value is present, it first asks a stored
' procedure for warnings. It then validates the form and checks whether the number in TextBox52
' already exists. After the user confirms, it either inserts through spProcedimiento187, with all
' list rows packed into one delimited string, or updates the header and rewrites the detail rows.
' One shared command (Sql), connection (datConnection) and reader (recSet) serve every query, so
' parameters are cleared after each execute and each reader is closed before the next command
' runs. Option Compare Text makes every string comparison here case-insensitive, so "d", "cop" or
' "si" match like their upper-case forms.
Option Compare Text

Imports System.Printing
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.IO.Ports
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The locals start at "N", which later checks read as "nothing to report" when no procedure
    ''' row sets them.
    ''' </summary>
    Private Sub sav_Gasto_Optimizado()
        ' Any runtime error jumps to ManejoError, which restores the cursor and title and releases
        ' the command, reader and connection.
        On Error GoTo ManejoError

        Dim mje1 As String = "N"
        Dim verificar As String = "N"
        Dim documento_sop As String = "N"

        Dim o_doc_soporte As String = "N"
        Dim o_nomina_elect As String = "N"

        titulo = Me.Text

        ' hab_Pos_m_fe becomes "S" only when CB_39 has text and hpm2 is not "D". It picks the
        ' pre-check below and the row layout used for the save.
        If CB_39.Text = "" Or hpm2 = "D" Then
            hab_Pos_m_fe = "N"
        Else
            hab_Pos_m_fe = "S"
        End If

        ' Exactly one of the two pre-checks runs: spProcedimiento210 when hpm2 is "D",
        ' spProcedimiento186 when hab_Pos_m_fe is "S", and neither when CB_39 is empty and hpm2 is
        ' not "D".
        If hpm2 = "D" Then
            Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para Documento Soporte electrónico......"

            conexionppal()

            Sql.CommandText = "EXEC [spProcedimiento210] '" & codempresa & "', @tipcons, @nit"
            Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@nit", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Only the first row is read. Its second and third columns are messages, and they stay
            ' "N" when the procedure returns no rows.
            If (recSet.HasRows) Then
                recSet.Read()
                o_doc_soporte = recSet.Item(0)
                verificar = recSet.Item(1)
                documento_sop = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Cursor = Cursors.Default
            Me.Text = titulo
        ElseIf hab_Pos_m_fe = "S" Then
            Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la Nómina electrónica......"

            conexionppal()

            Sql.CommandText = "EXEC [spProcedimiento186] '" & codempresa & "', @tipcons, @nit"
            Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@nit", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If (recSet.HasRows) Then
                recSet.Read()
                o_nomina_elect = recSet.Item(0)
                verificar = recSet.Item(1)
                documento_sop = recSet.Item(2)
            End If
            recSet.Close()
            datConnection.Close()
            Cursor = Cursors.Default
            Me.Text = titulo
        End If


        ' Messages from the pre-check are only shown. They do not stop the save.
        If verificar <> "N" Then
            MessageBox.Show(verificar)
        End If
        If documento_sop <> "N" Then
            MessageBox.Show(documento_sop)
        End If

        ' The detail list that must be non-empty depends on mode: rLbx_2 for the plain or "D"
        ' case, rrLbx_5 when hpm2 is "E".
        If rLbx_2.Items.Count < 1 And (CB_39.Text = "" Or hpm2 = "D") Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If rrLbx_5.Items.Count < 1 And hpm2 = "E" Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' duplicado is a form-level flag set elsewhere. "SI" blocks the save.
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Each required field is enforced only while its control is visible, so hidden fields may
        ' stay empty. The message wraps the field's caption label between aviso9 and aviso10.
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

        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        ' With hpm2 "E", slary_campf must be non-zero. Its value is sent later as @camp22.
        If slary_campf = 0 And hpm2 = "E" Then
            MsgBox(av_392 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        If TB_40.Text = "" And TB_40.Visible = True Then
            MsgBox(aviso9 & " " & rLb_40.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_40.Focus()
            Exit Sub
        End If

        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If

        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 & " " & rLb_15.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If

        ' For each free-text field, a True result from validacionSQL cancels the save and puts
        ' focus on the offending field. av_154 is passed along with the text.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_40.Text, av_154) = True Then
            TB_40.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If

        If validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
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

        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If

        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If

        ' Currency and exchange rate must agree when hpm2 is "D". A currency other than COP needs
        ' trm_valor > 0, and COP needs trm_valor = 0. Because of Option Compare Text, "cop" counts
        ' as COP.
        If CB_53.Text <> "COP" And hpm2 = "D" And trm_valor = 0 Then
            MsgBox(av_463, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If CB_53.Text = "COP" And hpm2 = "D" And trm_valor > 0 Then
            MsgBox(av_462, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' This connection stays open through the lookup, the confirmation and the save. Each
        ' branch below closes it, and so does the check before Exit Sub.
        conexionppal()

        ' Looks for an existing G or E document with the same DOC_COMP (TextBox52), company and
        ' consecutive type (an empty TIP_CONS matches an empty CB_39). A hit switches the method
        ' into edit mode (modific = "SI").
        Sql.CommandText = "Select DOCUMENT from [cr_table16] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @tipcons AND (TIPO = 'G' OR TIPO = 'E')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If

        ' A hidden Lb_34 means no VAT withholding applies, so rte_iva is forced to 0 before it is
        ' written by either the insert or the update.
        If Lb_34.Visible = False Then
            rte_iva = 0
        End If

        recSet.Close()

        ' DefaultButton2 makes "No" the default, so pressing Enter does not save.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        Mensaje = aviso14
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = MsgBoxResult.Yes Then
            ' When the first character of ParametrosAndroid is "0", supplier NIT, invoice and
            ' payment days are all sent as "0" instead of the form values.
            If Mid(ParametrosAndroid, 1, 1) = "0" Then
                NitPV = "0" : FraPV = "0" : DiasPagoPV = "0"
            Else
                NitPV = Lb_12.Text : FraPV = TB_40.Text : DiasPagoPV = CB_31.Text
            End If

            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' ISNULL turns an empty table into 0. For example, if the highest DOC_COMP is 41, a
            ' new document gets 42, and the first document ever gets 1. In edit mode the maximum
            ' is kept as is.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table16] Where COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @tipcons AND (TIPO = 'G' OR TIPO = 'E')"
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

            ' An empty currency box defaults to COP for both the insert and the update.
            If CB_53.Text = "" Then
                moneda_exp = "COP"
            Else
                moneda_exp = CB_53.Text
            End If

            ' The insert path runs only for new documents. Existing ones go through the permission
            ' and modificando checks further down.
            If modific = "NO" Then

                ' CDbl on non-numeric text raises an error that lands in ManejoError. In the
                ' payroll branch, val1 and val3 are overwritten per row anyway.
                If TB_1.Text = "" Then
                    val3 = 0
                Else
                    val3 = CDbl(TB_1.Text)
                End If

                If TB_5.Text = "" Then
                    val1 = 0
                Else
                    val1 = CDbl(TB_5.Text)
                End If

                If hab_Pos_m_fe = "S" Then
                    ' Each payroll row becomes eight "¬"-separated fields: "NOMIN" plus column 1,
                    ' then columns 7, 3, 4, 5 and 6, then start and end formatted as yyyyMMdd
                    ' HH:mm. Each row ends with the next row number and "~", and the first row is
                    ' prefixed by "1~".
                    For i As Integer = 1 To rrLbx_5.Items.Count
                        c1 = "NOMIN" & rrLbx_5.Items.Item(i - 1).SubItems(1).Text
                        val4 = rrLbx_5.Items.Item(i - 1).SubItems(7).Text
                        c2 = rrLbx_5.Items.Item(i - 1).SubItems(3).Text

                        val1 = rrLbx_5.Items.Item(i - 1).SubItems(4).Text
                        val2 = rrLbx_5.Items.Item(i - 1).SubItems(5).Text
                        val3 = rrLbx_5.Items.Item(i - 1).SubItems(6).Text

                        fecha_ini_nom = rrLbx_5.Items.Item(i - 1).SubItems(8).Text
                        fecha_fin_nom = rrLbx_5.Items.Item(i - 1).SubItems(9).Text

                        c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                        c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString
                        If i = 1 Then
                            CampFinal = i.ToString & "~" & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (i + 1).ToString & "~"
                        Else
                            CampFinal = CampFinal & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & val1.ToString & "¬" & val2.ToString & "¬" & val3.ToString & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (i + 1).ToString & "~"
                        End If
                    Next

                    ' The row count goes after "¤¤". After the loop, fecha_ini_nom and
                    ' fecha_fin_nom hold the last row's dates, and those dates are passed as the
                    ' procedure's final two arguments.
                    CampFinal = CampFinal & "¤¤" & rrLbx_5.Items.Count.ToString

                    ' Both calls to spProcedimiento187 differ only in the literal type 'E'
                    ' (payroll) or 'G' (plain expense) and in the CampFinal layout.
                    Sql.CommandText = "exec [spProcedimiento187] '" & codempresa & "',0, '0',@nitpv,@camp5,@camp6,@camp1," & pagtotal.ToString & ",@camp2, " & porc_iva.ToString & _
                           ", '" & usuario & "', @campfinal," & rte_fte.ToString & ", " & rte_iva.ToString & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18, 'E', @camp20, @camp21, @camp22, @camp23, '" & Format(fecha_ini_nom, "yyyy/MM/dd") & "', '" & Format(fecha_fin_nom, "yyyy/MM/dd") & "'"
                Else
                    ' For two rows with codes A1 and B2, values 100 and 50, notes x and y, and
                    ' codempresa "01", CampFinal becomes "1~01A1¬100¬x¬2~01B2¬50¬y¬3~¤¤2".
                    For i As Integer = 1 To rLbx_2.Items.Count
                        c1 = codempresa & rLbx_2.Items.Item(i - 1).SubItems(1).Text
                        val4 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                        c2 = rLbx_2.Items.Item(i - 1).SubItems(4).Text
                        If i = 1 Then
                            CampFinal = i.ToString & "~" & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & (i + 1).ToString & "~"
                        Else
                            CampFinal = CampFinal & c1.ToString & "¬" & val4.ToString & "¬" & c2.ToString & "¬" & (i + 1).ToString & "~"
                        End If
                    Next

                    CampFinal = CampFinal & "¤¤" & rLbx_2.Items.Count.ToString

                    ' In this branch fecha_ini_nom and fecha_fin_nom are not assigned here, so the
                    ' call uses whatever values those fields already hold.
                    Sql.CommandText = "exec [spProcedimiento187] '" & codempresa & "',0, '0',@nitpv,@camp5,@camp6,@camp1," & pagtotal.ToString & ",@camp2, " & porc_iva.ToString & _
                           ", '" & usuario & "', @campfinal," & rte_fte.ToString & ", " & rte_iva.ToString & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18, 'G', @camp20, @camp21, @camp22, @camp23, '" & Format(fecha_ini_nom, "yyyy/MM/dd") & "', '" & Format(fecha_fin_nom, "yyyy/MM/dd") & "'"
                End If

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = DiasPagoPV
                ' Takes the last eight characters of av_40, so av_40 must be at least 8 long.
                ' Otherwise Mid gets a start below 1 and the error goes to ManejoError.
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = trm_valor.ToString
                Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = moneda_exp
                Sql.Parameters.Add("@camp22", SqlDbType.VarChar).Value = slary_campf.ToString
                ' @camp23 is always the constant "15".
                Sql.Parameters.Add("@camp23", SqlDbType.VarChar).Value = 15.ToString
                Sql.Parameters.Add("@nitpv", SqlDbType.VarChar).Value = NitPV
                Sql.Parameters.Add("@campfinal", SqlDbType.VarChar).Value = CampFinal

                Sql.Connection = datConnection
                ' The procedure's output is not read. The reader is opened only to execute it and
                ' is closed right away.
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                ' The new row's internal DOCUMENT key is read back as the highest DOCUMENT for
                ' this company and consecutive type. The print dialog and electronic-document
                ' routines below depend on that consec_id.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table16] Where COMPANY = '" & codempresa & "' AND IsNull(TIP_CONS, '') = @tipcons AND (TIPO = 'G' OR TIPO = 'E')"
                Sql.Parameters.Add("@tipcons", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet.Item(0)
                recSet.Close()

                mensajefin = aviso20 & consec.ToString

                ' Right after the insert, the matching electronic document is generated: payroll
                ' when hab_Pos_m_fe is "S", the support document when hpm2 is "D", and nothing
                ' otherwise.
                If hab_Pos_m_fe = "S" Then
                    nomina_elect()
                ElseIf hpm2 = "D" Then
                    doc_sop_elect()
                End If

                Me.Text = titulo

                ' With pregunta_imp "P_I", printing is handed to DIALOGO1, which receives
                ' consecutive, environment, document type "5" and mode, and opens non-modally.
                ' Otherwise the user is asked and imp() prints directly.
                If pregunta_imp = "P_I" Then
                    datConnection.Close()

                    DIALOGO1.doc_a_imp = consec
                    DIALOGO1.tipo_ambiente = tipo_ambiente
                    DIALOGO1.tip_doc = "5"
                    DIALOGO1.hab_Pos_m_fe = hab_Pos_m_fe


                    DIALOGO1.Show()

                Else
                    datConnection.Close()
                    Mensaje = aviso27
                    Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título)

                    If Respuesta = MsgBoxResult.Yes Then
                        imp()
                    End If
                End If
            ElseIf InStr(1, permisos, "33S", vbTextCompare) = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                If TB_5.Text = "" Then
                    TB_5.Text = 0
                End If
                Me.Text = ".......UPDATING DATA TABLE16......"
                ' The update targets consec_id, which is not set on this path and so comes from
                ' form state. It resets VALOR1 and VALOR2 to 0 and stamps the modifying user,
                ' server time and version tag.
                Sql.CommandText = "Update [cr_table16] Set  VALOR1 = 0, VALOR2 = 0, PROVEEDOR = @nitpv, BANK = @camp5, FORMA_PAGO = @camp6, [OBSERV] = @camp1, VAL_1 = " & porc_iva.ToString & ", VAL_2 = " & rte_fte.ToString & ", VAL_3 = " & rte_iva.ToString & _
            ", VAL_TOTAL = " & pagtotal.ToString & ", FECHA_M = '" & Format(fecha_pago, "yyyy/MM/dd") & "', FACTURA = @camp2, [USER MODIFIC] = '" & usuario & "',[NOW MODIFI]= getdate(), P_VERS_MODIF = @camp17, " & _
            "TRM = @camp20, MONEDA = @camp21 " & _
            "WHERE DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = DiasPagoPV
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@camp20", SqlDbType.VarChar).Value = trm_valor.ToString
                Sql.Parameters.Add("@camp21", SqlDbType.VarChar).Value = moneda_exp
                Sql.Parameters.Add("@nitpv", SqlDbType.VarChar).Value = NitPV
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                ' All detail rows of the document are deleted and then re-inserted from the
                ' current list, so the stored details match the list exactly, including removed
                ' rows.
                Sql.CommandText = "Delete from [cr_table16det3] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                If hab_Pos_m_fe = "S" Then
                    For i As Integer = 1 To rrLbx_5.Items.Count
                        c1 = "NOMIN" & rrLbx_5.Items.Item(i - 1).SubItems(1).Text
                        val4 = rrLbx_5.Items.Item(i - 1).SubItems(7).Text
                        c2 = rrLbx_5.Items.Item(i - 1).SubItems(3).Text

                        val1 = rrLbx_5.Items.Item(i - 1).SubItems(4).Text
                        val2 = rrLbx_5.Items.Item(i - 1).SubItems(5).Text
                        val3 = rrLbx_5.Items.Item(i - 1).SubItems(6).Text

                        fecha_ini_nom = rrLbx_5.Items.Item(i - 1).SubItems(8).Text
                        fecha_fin_nom = rrLbx_5.Items.Item(i - 1).SubItems(9).Text

                        c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                        c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString

                        Me.Text = ".......INSERTING DATA TABLA16DET......"

                        ' Column mapping per payroll row: VR_1 from column 7, PORCENT from column
                        ' 4, CANTIDAD from column 5, VR_UND from column 6, with CUENTA "NOMIN"
                        ' plus column 1 and OBSERV from column 3.
                        Sql.CommandText = "insert into [cr_table16det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1, OBSERV, CANTIDAD, VR_UND, PORCENT, FECHA_HORA_INI, FECHA_HORA_FIN) values(" & consec_id & ", '" & codempresa & "', @camp2, @cuenta, @vr1, @observ, @cantidad, @vrund, @porcent, @fini, @ffin)"
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                        Sql.Parameters.Add("@cuenta", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@observ", SqlDbType.VarChar).Value = c2
                        Sql.Parameters.AddWithValue("@vr1", val4)
                        Sql.Parameters.AddWithValue("@cantidad", val2)
                        Sql.Parameters.AddWithValue("@vrund", val3)
                        Sql.Parameters.AddWithValue("@porcent", val1)
                        Sql.Parameters.Add("@fini", SqlDbType.VarChar).Value = c3
                        Sql.Parameters.Add("@ffin", SqlDbType.VarChar).Value = c4
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                    Next
                Else
                    For i As Integer = 1 To rLbx_2.Items.Count
                        c1 = codempresa & rLbx_2.Items.Item(i - 1).SubItems(1).Text
                        val4 = rLbx_2.Items.Item(i - 1).SubItems(3).Text
                        c2 = rLbx_2.Items.Item(i - 1).SubItems(4).Text

                        Me.Text = ".......INSERTING DATA TABLA16DET......"

                        ' Plain rows store only account (codempresa plus column 1), value (column
                        ' 3) and note (column 4), matching the packed format used on insert.
                        Sql.CommandText = "insert into [cr_table16det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1,OBSERV) values(" & consec_id & ", '" & codempresa & "', @camp2, @cuenta, @vr1, @observ)"
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                        Sql.Parameters.Add("@cuenta", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@observ", SqlDbType.VarChar).Value = c2
                        Sql.Parameters.AddWithValue("@vr1", val4)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                    Next
                End If

                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()

                ' The edit confirmation quotes the number the user typed in TextBox52, not
                ' consec_id.
                mensajefin = aviso19 & TextBox52.Text
            End If
            ' Whichever branch ran, mensajefin is shown and the form is reset. On the No answer
            ' this whole block is skipped and the form keeps its data.
            Respuesta = MsgBox(mensajefin, MsgBoxStyle.OkOnly)
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' Closes the connection left open from the lookup when the user answered No.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub

' Parameters are cleared so that a failed command does not leave stale parameters on the shared
' Sql object for the next query.
ManejoError:
        Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub


End Class
