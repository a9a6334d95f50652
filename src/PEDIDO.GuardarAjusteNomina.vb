' Saves a payroll adjustment document from this form. It inserts a new document through a stored
' procedure, or, when the number in TextBox52 already exists, rewrites that document's header and
' detail rows in place. It first asks spProcedimiento186 for a blocking flag and two notices. It
' then runs a chain of field checks, and any failed check shows a message and leaves without
' writing anything. After the user confirms, it reads the consecutive number from cr_table17,
' writes the document, and hands off to electronic payroll, printing and form reset. Option
' Compare Text makes the string = and <> tests here case-insensitive, so "SI" and "si" match
' alike.
Option Compare Text

Partial Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shares form-level fields (consec, consec_id, modific, CampFinal, mensajefin and others) and
    ''' the reused Sql command, recSet reader and datConnection, so any runtime error jumps to vuela
    ''' to put them back into a usable state.
    ''' </summary>
    Private Sub sav_Ajuste_nom_elec_Optimizado()
        On Error GoTo vuela

        ' Runs before any checks; duplicado is tested further down, after the list checks.
        verduplicado()

        ' "N" means nothing to report; these change only when the electronic payroll procedure
        ' returns a row.
        Dim flag As String = "N"
        Dim msg As String = "N"
        Dim msg2 As String = "N"
        titulo = Me.Text

        ' A type chosen in CB_39 turns on electronic payroll for this save; with CB_39 empty the
        ' procedure is skipped and flag, msg and msg2 keep "N".
        If Me.CB_39.Text <> "" Then
            hab_Pos_m_fe = "S"
        Else
            hab_Pos_m_fe = "N"
        End If

        If hab_Pos_m_fe = "S" Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......Verificando Datos correctos para la Nómina electrónica......"
            conexionppal()
            ' The single returned row holds a blocking message in its first column and two notices
            ' in the next two; "N" in a column means none.
            Sql.CommandText = "EXEC [spProcedimiento186] @emp, @tcons, @prov"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@tcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Sql is a shared command, so its parameters are cleared after every execution and the
            ' next statement starts from an empty list.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                flag = recSet(0)
                msg = recSet(1)
                msg2 = recSet(2)
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' The notices are only shown and never stop the save; the blocking flag is acted on after
        ' the field checks.
        If msg <> "N" Then
            MessageBox.Show(msg)
        End If
        If msg2 <> "N" Then
            MessageBox.Show(msg2)
        End If

        ' Which list must have rows depends on CB_39: rLbx_2 when no type is chosen, rrLbx_5 when
        ' one is.
        If Me.rLbx_2.Items.Count < 1 And Me.CB_39.Text = "" Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If


        If Me.rrLbx_5.Items.Count < 1 And Me.CB_39.Text <> "" Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If

        If duplicado = "SI" Then
            MsgBox(av_106, vbCritical)
            Exit Sub
        End If

        ' Each required-field test applies only while the control is visible, so hidden fields may
        ' stay empty; the message joins aviso9, the caption of the matching rLb_ label and
        ' aviso10.
        If Me.Lb_12.Text = "" And Me.Lb_12.Visible = True Then
            MsgBox(aviso9 & " " & rLb_12.Text & " " & aviso10, vbCritical)
            Exit Sub
        End If


        If Me.CB_30.Text = "" And Me.CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, vbCritical)
            CB_30.Focus()
            Exit Sub
        End If

        If Me.CB_31.Text = "" And Me.CB_31.Visible = True Then
            MsgBox(aviso9 & " " & rLb_31.Text & " " & aviso10, vbCritical)
            CB_31.Focus()
            Exit Sub
        End If

        If Me.CB_51.Text = "" And Me.CB_51.Visible = True Then
            MsgBox(aviso9 & " " & rLb_51.Text & " " & aviso10, vbCritical)
            CB_51.Focus()
            Exit Sub
        End If

        If Me.TB_14.Text = "" And Me.TB_14.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, vbCritical)
            TB_14.Focus()
            Exit Sub
        End If

        If Me.TB_40.Text = "" And Me.TB_40.Visible = True Then
            MsgBox(aviso9 & " " & rLb_40.Text & " " & aviso10, vbCritical)
            TB_40.Focus()
            Exit Sub
        End If

        If Me.TB_1.Text = "" And Me.TB_1.Visible = True Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, vbCritical)
            TB_1.Focus()
            Exit Sub
        End If

        ' A True result from validacionSQL stops the save with focus on the control whose text
        ' failed.
        If validacionSQL(Trim(Me.TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_40.Text, av_154) = True Then
            TB_40.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_5.Text, av_154) = True Then
            TB_5.Focus()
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

        ' Payment dates before 2015-01-01 are refused.
        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, vbExclamation, "POS Mobile")
            Me.TB_40.Focus()
            Exit Sub
        End If

        ' The procedure's blocking flag is checked only after all local checks pass, so field
        ' errors are reported first.
        If flag <> "N" Then
            MsgBox(flag, vbCritical)
            Exit Sub
        Else
            conexionppal()

            ' Looks up whether TextBox52 already names a document of this company and type (TIP0
            ' 'E' when TIP_CONS equals the CB_39 text, otherwise 'G'). A hit switches to
            ' modification mode and takes ESTADO_CUNE, read as '1' when null.
            Sql.CommandText = "Select DOCUMENT, IsNull(ESTADO_CUNE, '1') from [cr_table17] Where DOC_COMP = @camp1 AND COMPANY = @emp AND TIP0 = CASE WHEN TIP_CONS = @tcons THEN 'E' ELSE 'G' END"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Me.TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@tcons", SqlDbType.VarChar).Value = CB_39.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' "4" survives only when no row is found, and then modific is "NO" and the state is
            ' never tested.
            Dim valor_estado As String = "4"

            If recSet.HasRows Then
                modific = "SI"
                recSet.Read()
                valor_estado = recSet(1)
                MsgBox(aviso15, vbExclamation, "POS Mobile")
            Else
                modific = "NO"
            End If
            recSet.Close()

            ' vbDefaultButton2 makes No the default answer, so pressing Enter does not save.
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Mensaje = aviso14
            Título = aviso13

            Respuesta = MsgBox(Mensaje, Estilo, Título)

            If Respuesta = vbYes Then
                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Me.Text = ".......RUN QUERY CONSEC......"
                ' IsNull turns the empty maximum into 0. A new document takes the maximum plus
                ' one: 57 gives 58, and an empty table gives 1. When modifying, consec keeps the
                ' maximum unchanged.
                Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] Where COMPANY = @emp AND TIP0 = CASE WHEN TIP_CONS = @tcons THEN 'E' ELSE 'G' END"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@tcons", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                If modific = "SI" Then
                    consec = recSet(0)
                Else
                    consec = recSet(0) + 1
                End If
                recSet.Close()

                Dim cont As Integer

                ' A new document is sent as one delimited string built from rrLbx_5, while an
                ' existing one is rewritten from rLbx_2 in the last branch below.
                If modific = "NO" Then
                    For cont = 1 To Me.rrLbx_5.Items.Count
                        ' Subitems used per row: 1 becomes the account with a "NOMIN" prefix, 7 is
                        ' val4, 3 is c2, 4 to 6 are val1 to val3, and 8 and 9 are the period start
                        ' and end. CDbl throws on non-numeric text, which lands in vuela.
                        c1 = "NOMIN" & Me.rrLbx_5.Items.Item(cont - 1).SubItems(1).Text
                        val4 = CDbl(Me.rrLbx_5.Items.Item(cont - 1).SubItems(7).Text)
                        c2 = Me.rrLbx_5.Items.Item(cont - 1).SubItems(3).Text
                        val1 = CDbl(Me.rrLbx_5.Items.Item(cont - 1).SubItems(4).Text)
                        val2 = CDbl(Me.rrLbx_5.Items.Item(cont - 1).SubItems(5).Text)
                        val3 = CDbl(Me.rrLbx_5.Items.Item(cont - 1).SubItems(6).Text)
                        fecha_ini_nom = Me.rrLbx_5.Items.Item(cont - 1).SubItems(8).Text
                        fecha_fin_nom = Me.rrLbx_5.Items.Item(cont - 1).SubItems(9).Text
                        c3 = Format(fecha_ini_nom, "yyyyMMdd HH:mm").ToString
                        c4 = Format(fecha_fin_nom, "yyyyMMdd HH:mm").ToString

                        ' Each row adds eight ¬-separated fields, then the next row number and ~;
                        ' only the first row also puts its own number in front. With two rows the
                        ' string reads "1~fields¬2~fields¬3~", and the line after the loop appends
                        ' "¤¤2".
                        If cont = 1 Then
                            ' Numbers are written with a decimal point whatever the machine's
                            ' regional settings, as the procedure casts them to FLOAT.
                            CampFinal = cont.ToString & "~" & c1.ToString & "¬" & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & c2.ToString & "¬" & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & val2.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (cont + 1).ToString & "~"
                        Else
                            CampFinal = CampFinal & c1.ToString & "¬" & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & c2.ToString & "¬" & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & val2.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & "¬" & c3.ToString & "¬" & c4.ToString & "¬" & (cont + 1).ToString & "~"
                        End If
                    Next
                    CampFinal = CampFinal & "¤¤" & Me.rrLbx_5.Items.Count.ToString

                    ' rte_fte, pagtotal, porc_iva and the payment date go into the command text
                    ' itself; the date is written as yyyy/MM/dd.
                    Sql.CommandText = "exec [spProcedimiento192] @emp,0, " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",@camp7,@camp5,@camp6,@camp1," & pagtotal.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",@camp2, " & porc_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @usr, @campfin,@camp15, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18, @camp19"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@campfin", SqlDbType.VarChar).Value = CampFinal
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(Me.TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = Me.TB_1.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Me.TB_5.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "0"
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Lb_12.Text
                    ' The adjustment type is the one-based position in CB_51, so the first entry
                    ' gives 1.
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = Me.CB_51.SelectedIndex + 1
                    ' The tag is "W_" plus the last eight characters of av_40; for a 10-character
                    ' av_40, Mid starts at position 3 and takes characters 3 to 10.
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = Me.CB_39.Text
                    Sql.Parameters.Add("@camp19", SqlDbType.VarChar).Value = "E"
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    Me.Text = ".......CONSULTING CONSEC......"
                    ' The new document's id is taken as the largest DOCUMENT for this company and
                    ' type, which assumes the row just inserted by the procedure is the highest.
                    Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table17] Where COMPANY = @emp AND TIP0 = CASE WHEN TIP_CONS = @tcons THEN 'E' ELSE 'G' END"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@tcons", SqlDbType.VarChar).Value = CB_39.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    consec_id = recSet(0)
                    recSet.Close()

                    mensajefin = aviso20 & consec.ToString

                    ' Electronic payroll runs after consec and consec_id are set, and only when
                    ' CB_39 had a value at the start.
                    If hab_Pos_m_fe = "S" Then
                        Call ajuste_nomina_elect()
                    End If

                    Me.Text = titulo

                    ' With pregunta_imp "P_I" the print dialog opens for document consec with type
                    ' "6"; otherwise the user is asked, with No as the default, whether to print
                    ' now.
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
                        If Respuesta = vbYes Then
                            imp()
                        End If
                    End If

                ElseIf InStr(1, permisos, "33S", CompareMethod.Text) = 0 Then
                    ' This and the following branches are reached only when modifying; without
                    ' "33S" in permisos, matched case-insensitively, the change is blocked.
                    mensajefin = av_100
                ElseIf valor_estado = "3" Or valor_estado = "4" Then
                    ' Documents whose ESTADO_CUNE is 3 or 4 cannot be modified.
                    mensajefin = av_398
                ElseIf modific = "SI" And modificando = "" Then
                    ' modificando must be "S" for the update to run; when it is empty only av_335
                    ' is shown.
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then
                    Me.Text = ".......UPDATING DATA TABLE17......"
                    ' consec_id is not assigned on this path, so it must already hold the DOCUMENT
                    ' of the record being modified. Only the listed header columns change.
                    Sql.CommandText = "Update [cr_table17] Set Vr_2 = " & rte_fte.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", PROVEEDOR = @prov, [OBSERV] = @camp1, IVA = " & porc_iva.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", TIPO_AJUSTE_NOMINA = @camp15, TOTAL_ND = " & pagtotal.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", FECHA_FRA = '" & Format(fecha_pago, "yyyy/MM/dd") & "', PAGO = @camp3, [USER MODIFIC] = @usr, P_VERS_MODIF = @camp17, [NOW MODIFI] = getdate() WHERE DOCUMENT = @docid AND COMPANY = @emp"
                    Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
                    Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(Me.TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Me.TB_1.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Me.TB_5.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = Me.CB_51.SelectedIndex + 1
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' Detail rows are replaced wholesale: the document's current rows are deleted
                    ' and each row of rLbx_2 is inserted again. An error part-way jumps to vuela,
                    ' and rows already deleted or inserted stay that way.
                    Sql.CommandText = "Delete from [cr_table17det3] where DOCUMENT = @docid AND COMPANY = @emp"
                    Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    For cont = 1 To Me.rLbx_2.Items.Count
                        ' Here the account comes from subitem 1, the amount from subitem 3 and the
                        ' note from subitem 4, a different layout from rrLbx_5.
                        c1 = "NOMIN" & Me.rLbx_2.Items.Item(cont - 1).SubItems(1).Text
                        val4 = CDbl(Me.rLbx_2.Items.Item(cont - 1).SubItems(3).Text)
                        c2 = Me.rLbx_2.Items.Item(cont - 1).SubItems(4).Text

                        Me.Text = ".......INSERTING DATA TABLA17DET......"

                        Sql.CommandText = "insert into [cr_table17det3] (DOCUMENT,COMPANY,FACTURA,CUENTA,VR_1,OBSERV) values(@docid, @emp, @camp2, @cuenta, " & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @obs)"
                        Sql.Parameters.Add("@docid", SqlDbType.VarChar).Value = consec_id
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = FraPV
                        Sql.Parameters.Add("@cuenta", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@obs", SqlDbType.VarChar).Value = c2
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next

                    Sql.Parameters.Clear()
                    recSet.Close()
                    datConnection.Close()

                    mensajefin = aviso19 & Me.TextBox52.Text
                End If
                ' Whichever branch ran, mensajefin is shown and the form is cleared; answering No
                ' to the save prompt skips all of this.
                Respuesta = MsgBox(mensajefin)

                limpiar()
                Me.ProgressBar1.Visible = False
                Me.Cursor = Cursors.Default
                Me.Text = titulo
            End If

            ' Closes the connection opened for the lookup when the user answered No or a branch
            ' left it open.
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
        End If

Exit Sub
vuela:
        ' Restores the saved title and cursor and clears parameters. It also closes the reader and
        ' connection so the shared objects work for the next save, then shows the error text.
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = System.Data.ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

End Class
