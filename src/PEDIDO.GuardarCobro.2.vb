' Saves a payment collection or a client advance from the order form into cr_table8 (one header
' row) and cr_table8det (detail rows). Both methods follow the same path: check the form, open the
' shared connection with conexionppal, look up TextBox52 as DOC_COMP to set modific, ask for
' confirmation, then insert a new header and its details, or update an existing header when
' modificando is "S". The methods share the form-level Sql command, the recSet reader,
' datConnection and the variables consec and consec_id. Every command's parameters are cleared and
' its reader closed before the next command runs on the same objects. Option Compare Text makes
' the string tests below case-insensitive, so "si" matches "SI".
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a collection whose detail lines come from the rows of rLbx_2, one cr_table8det row per
    ''' list row.
    ''' </summary>
    Private Sub sav_Cobro()
        ' Any runtime error, such as CDbl failing on non-numeric list text, jumps to ERRORES. The
        ' commands are not in a transaction, so rows already written remain.
        On Error GoTo ERRORES

        verduplicado()
        ' An empty list stops the save before any database work, because a collection needs at
        ' least one detail line.
        If rLbx_2.Items.Count < 1 Then MsgBox(av_105, MsgBoxStyle.Critical) : Exit Sub
        If duplicado = "SI" Then MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo") : Exit Sub
        If TB_4.Text = "" Then
            MsgBox(aviso9 + " " + rLb_4.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_4.Focus() : Exit Sub
        End If
        ' Lb_15 and CB_30 are required only while they are visible. A hidden empty control does
        ' not block the save.
        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 + " " + rLb_15.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus() : Exit Sub
        End If
        ' A True result from validacionSQL stops the save and moves focus to the offending field.
        ' Only the first failing field is reported.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus() : Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus() : Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus() : Exit Sub
        End If

        conexionppal()
        ' A row returned for TextBox52 as DOC_COMP means the document already exists, so the save
        ' becomes a modification (modific = "SI") instead of a new insert.
        Sql.CommandText = "Select DOCUMENT from [cr_table8] Where DOC_COMP = @camp2 AND COMPANY = '" + codempresa + "'"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        ' Sql is reused by every command below, so its parameters must be cleared or the next Add
        ' of "@camp2" would clash.
        Sql.Parameters.Clear()
        recSet.Close()

        ' Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        ' The confirmation text depends on rChB_1, the same checkbox that later decides whether
        ' mail is sent for each row.
        If rChB_1.Checked = True Then
            Mensaje = aviso14 + aviso35
        Else
            Mensaje = aviso14 + aviso36
        End If
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' The new number is the company's largest DOC_COMP plus one. For example, a maximum of
            ' 41 gives consec = 42, and no rows gives IsNull 0, so consec = 1.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table8] Where COMPANY = '" + codempresa + "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            ' Only a document not found in the earlier lookup is inserted. Existing ones fall
            ' through to the permission and modificando checks.
            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA8......"
                Sql.CommandText = "insert into [cr_table8] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, NIT_CLIENT, USUARIO, PLATAFORMA_VERSION) values(" + consec + ", '" + codempresa + "', @camp1, '" + Format(fecha_pago, "yyyy/MM/dd") + "', @camp3, @camp5, @camp6, @camp4)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                ' The platform version is "W_" followed by the last eight characters of av_40. If
                ' av_40 is shorter than eight characters, Mid gets a start below 1 and raises an
                ' error that goes to ERRORES.
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" + (Mid(av_40, Len(av_40) - 7, 8))
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                ' The detail rows are linked by DOCUMENT, read back as the company's largest
                ' DOCUMENT right after the header insert.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table8] Where COMPANY = '" + codempresa + "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()

                ' c runs from 1 to Count, so c - 1 indexes the items from 0 to Count - 1. Each
                ' item must have SubItems 1 through 6 holding numbers for VR_1 to VR_5.
                For c As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(c - 1).SubItems(1).Text
                    val1 = CDbl(rLbx_2.Items(c - 1).SubItems(2).Text)
                    val2 = CDbl(rLbx_2.Items(c - 1).SubItems(3).Text)
                    val3 = CDbl(rLbx_2.Items(c - 1).SubItems(4).Text)
                    val4 = CDbl(rLbx_2.Items(c - 1).SubItems(5).Text)
                    val5 = CDbl(rLbx_2.Items(c - 1).SubItems(6).Text)
                    ' VR_6 comes from column 7 only while TB_22 is shown. Otherwise it is stored
                    ' as 0.
                    If TB_22.Visible = True Then
                        val6 = CDbl(rLbx_2.Items(c - 1).SubItems(7).Text)
                    Else
                        val6 = 0
                    End If
                    ' TIP_CONS comes from column 8 only when the list has more than eight columns.
                    ' Otherwise it is an empty string.
                    If rLbx_2.Columns.Count > 8 Then
                        c2 = rLbx_2.Items(c - 1).SubItems(8).Text
                    Else
                        c2 = ""
                    End If

                    Me.Text = ".......INSERTING DATA TABLA8DET......"
                    ' The amounts are written with InvariantCulture so the SQL literal always uses
                    ' a dot. For example, 1234,5 parsed by CDbl under a comma-decimal culture is
                    ' written as 1234.5.
                    Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) values(" + consec_id + ", '" + codempresa + "', @camp7, " + val1.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val2.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val3.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val4.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val5.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val6.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", @camp8)"
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' Mail is sent inside the loop, so it goes out once per detail row when rChB_1
                    ' is checked and c3 is not "N".
                    If c3 <> "N" And rChB_1.Checked = True Then
                        Me.Text = ".......SENDING MAIL TO " + c3 + "......"
                        enviar_Mail()
                    End If

                Next

                ' The final message shows consec, the DOC_COMP just inserted, before it is
                ' incremented below.
                mensajefin = aviso20 + consec.ToString
                Mensaje = aviso27
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    imp()
                End If

                datConnection.Close()
                ' After a successful insert, consec is left one past the saved number.
                consec = consec + 1
            ElseIf InStr(1, permisos, "11S") = 0 Then
                mensajefin = av_100

            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335

            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE8......"
                ' The header is found by DOC_COMP and company. The update also stamps the
                ' modifying user, the server time and the platform version.
                Sql.CommandText = "Update [cr_table8] Set [OBSERV] = @camp1, FECHAPAGO = '" + Format(fecha_pago, "yyyy/MM/dd") + "', BANK = @camp3, NIT_CLIENT = @camp5, [USER MODIFIC] = @camp6, [NOW MODIFI] = GETDATE(), P_VERS_MODIF = @camp4 WHERE DOC_COMP = @camp2 AND COMPANY = '" + codempresa + "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" + (Mid(av_40, Len(av_40) - 7, 8))
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                ' The details are replaced rather than edited: all cr_table8det rows under the
                ' DOCUMENT held in consec_id are deleted, then rebuilt from the list.
                Sql.CommandText = "Delete from [cr_table8det] where DOCUMENT = '" + consec_id.ToString + "' AND COMPANY = '" + codempresa + "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                ' The list is rebuilt into detail rows with the same column rules as the insert
                ' path.
                For c As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(c - 1).SubItems(1).Text
                    val1 = CDbl(rLbx_2.Items(c - 1).SubItems(2).Text)
                    val2 = CDbl(rLbx_2.Items(c - 1).SubItems(3).Text)
                    val3 = CDbl(rLbx_2.Items(c - 1).SubItems(4).Text)
                    val4 = CDbl(rLbx_2.Items(c - 1).SubItems(5).Text)
                    val5 = CDbl(rLbx_2.Items(c - 1).SubItems(6).Text)
                    If TB_22.Visible = True Then
                        val6 = CDbl(rLbx_2.Items(c - 1).SubItems(7).Text)
                    Else
                        val6 = 0
                    End If
                    If rLbx_2.Columns.Count > 8 Then
                        c2 = rLbx_2.Items(c - 1).SubItems(8).Text
                    Else
                        c2 = ""
                    End If
                    Me.Text = ".......INSERTING DATA TABLA8DET......"
                    Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) values(" + consec_id + ", '" + codempresa + "', @camp7, " + val1.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val2.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val3.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val4.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val5.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val6.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", @camp8)"
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                datConnection.Close()

                ' The update message reports the DOC_COMP typed in TextBox52, because no new
                ' number is generated on this path.
                mensajefin = aviso19 + TextBox52.Text
                Me.Text = titulo
            End If

            ' mensajefin holds whichever outcome the branch chain set, and limpiar runs afterwards
            ' whether or not anything was written.
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        ' This is reached both after answering No and after a completed save, so the connection is
        ' closed only if conexionppal left it open.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub

' Cleanup mirrors the normal exit: clear the shared parameters, restore the cursor and title, and
' close the reader and connection so the next save starts fresh.
ERRORES:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub

    ''' <summary>
    ''' Saves a client advance: one header row plus a single detail row whose only amount is val1 in
    ''' VR_1.
    ''' </summary>
    Private Sub sav_Anticipo_Cl()
        On Error GoTo ERRORES

        ' The result of verduplicado is not tested here. Unlike sav_Cobro, this method does not
        ' require rows in rLbx_2.
        verduplicado()
        If TB_4.Text = "" Then
            MsgBox(aviso9 + " " + rLb_4.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_4.Focus() : Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus() : Exit Sub
        End If
        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 + " " + rLb_15.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' TB_14 is required for an advance and is also passed through validacionSQL below.
        If TB_14.Text = "" Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus() : Exit Sub
        End If

        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus() : Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus() : Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus() : Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus() : Exit Sub
        End If

        conexionppal()
        Sql.CommandText = "Select DOCUMENT from [cr_table8] Where DOC_COMP = @camp2 AND COMPANY = '" + codempresa + "'"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' The parameters are cleared right after execution, which is enough because the reader
        ' only needs them to run the query.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' The confirmation always uses aviso36, with no rChB_1 choice as in sav_Cobro.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14 + aviso36
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table8] Where COMPANY = '" + codempresa + "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            ' The same numbering rule applies: the largest DOC_COMP plus one, or 1 when the
            ' company has none.
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA8......"
                ' Unlike sav_Cobro, this insert sets no PLATAFORMA_VERSION.
                Sql.CommandText = "insert into [cr_table8] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, NIT_CLIENT, USUARIO) values(" + consec + ", '" + codempresa + "', @camp1, '" + Format(fecha_pago, "yyyy/MM/dd") + "', @camp3, @camp5, @camp6)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table8] Where COMPANY = '" + codempresa + "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()

                Me.Text = ".......INSERTING DATA TABLA8DET......"
                ' The one detail row has FACTURA and VR_2 to VR_6 set to 0, VR_1 set to val1
                ' written with a dot decimal, and TIP_CONS empty.
                Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) values(" + consec_id + ", '" + codempresa + "', " + 0.ToString + ", " + val1.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + 0.ToString + ", " + 0.ToString + ", " + 0.ToString + ", " + 0.ToString + ", " + 0.ToString + ",  '' )"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                mensajefin = aviso20 + consec.ToString
                Mensaje = aviso27
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    imp()
                End If

                datConnection.Close()
                ' As in sav_Cobro, consec ends one past the DOC_COMP just saved.
                consec = consec + 1
            ElseIf InStr(1, permisos, "11S") = 0 Then
                mensajefin = av_100

            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335

            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE8......"
                ' The header update matches sav_Cobro's except that P_VERS_MODIF is not touched.
                Sql.CommandText = "Update [cr_table8] Set [OBSERV] = @camp1, FECHAPAGO = '" + Format(fecha_pago, "yyyy/MM/dd") + "', BANK = @camp3, NIT_CLIENT = @camp5, [NOW MODIFI] = GETDATE(), [USER MODIFIC] = @camp6 WHERE DOC_COMP = @camp2 AND COMPANY = '" + codempresa + "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......UPDATING DATA TABLE8DET......"
                Sql.CommandText = "Update [cr_table8det] "
                ' The existing detail rows are updated in place: VR_1 is set to val1 for every
                ' cr_table8det row under the DOCUMENT in consec_id for this company.
                Sql.CommandText += " Set VR_1 = " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) + " WHERE DOCUMENT =  " + consec_id + " And COMPANY = '" + codempresa + "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                datConnection.Close()
                mensajefin = aviso19 + TextBox52.Text
                Me.Text = titulo
            End If

            ' The outcome message is shown and the form is cleared, as in sav_Cobro.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub

' Same cleanup as sav_Cobro: parameters, cursor, title, reader and connection are reset before the
' error text is shown.
ERRORES:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description, MsgBoxStyle.OkOnly)
    End Sub

End Class
