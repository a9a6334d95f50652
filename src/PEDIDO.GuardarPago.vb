' Saves a payment document from the form: a header row in cr_table19 plus one detail row in
' cr_table19det for each row of the rLbx_2 list. sav_Pago first validates the form and checks
' whether TextBox52 already names a document of the current company, then asks the user to
' confirm. For a new document it inserts the header and details and offers to print. For an
' existing one it updates the header and replaces the details inside a transaction. Text
' comparison mode makes the flag checks against "SI" and "S" case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub sav_Pago()
        On Error GoTo Err
        Dim j As Integer
        Dim tran As System.Data.SqlClient.SqlTransaction = Nothing

        ' verduplicado must run first because the duplicado flag it sets is tested a few lines
        ' below.
        verduplicado()

        ' The checks run in a fixed order and the first failure shows its message and leaves
        ' without touching the database.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CysaRio")
            Exit Sub
        End If

        If TB_4.Text = "" Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If

        ' The bank combo and the Lb_15 label are required only while visible. A blank Lb_15 moves
        ' focus to TB_14, the field it is filled from.
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        ' A True result from validacionSQL aborts the save and focuses the offending field. The
        ' same check is applied to the observation, the bank and the document number.
        If validacionSQL((Trim(TB_10.Text)), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL((CB_30.Text), av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If

        If validacionSQL((TextBox52.Text), av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        conexionppal()

        ' modific records whether TextBox52 matches an existing DOC_COMP for this company, and
        ' this choice drives the insert or update branch below.
        Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOC_COMP = @camp2" & " AND COMPANY = @emp"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (TextBox52.Text)
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CysaRio")
        Else
            modific = "NO"
        End If
        recSet.Close()
        ' The confirmation defaults to No. Its wording depends on rChB_1, and only a Yes answer
        ' leads to any database write.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor

            Me.Text = ".......RUN QUERY CONSEC......"

            ' The next number is the company's highest DOC_COMP plus one. IsNull makes a company
            ' with no documents start at 1, and a maximum of 41 gives 42.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = (recSet.Item(0)) + 1
            recSet.Close()

            If modific = "NO" Then

                Me.Text = ".......INSERTING DATA TABLA19......"

                ' consec is concatenated into the statement as the new DOC_COMP, and the trailing
                ' SELECT returns SCOPE_IDENTITY as a one-row result for the reader.
                Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, TIP_COMP, USUARIO, PLATAFORMA_VERSION)" _
                             & " values(" & consec & ", @emp, @camp1, '" _
                             & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3, @tip, @usr, @camp4); Select SCOPE_IDENTITY()"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (Trim(TB_10.Text))
                ' BANK stores the company code prefixed to the combo text. The update branch
                ' writes the same form.
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (codempresa & CB_30.Text)
                Sql.Parameters.Add("@tip", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = usuario
                ' Mid takes the last 8 characters of av_40, so av_40 must be at least 8 characters
                ' long, or Mid raises and the handler runs.
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = ("W_" & Mid(av_40, Len(av_40) - 7, 8))
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                ' The insert returns the DOCUMENT it generated, the id of the header just written.
                ' Every detail row below is keyed to it.
                consec_id = (recSet.Item(0))
                recSet.Close()

                ' j runs from 1 and indexes j-1. Sub-items 1 to 7 map in order to COMPRA, VR_1 to
                ' VR_5 and TIPO, and sub-item 0 is not saved.
                For j = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(j - 1).SubItems(1).Text
                    val1 = rLbx_2.Items.Item(j - 1).SubItems(2).Text
                    val2 = rLbx_2.Items.Item(j - 1).SubItems(3).Text
                    val3 = rLbx_2.Items.Item(j - 1).SubItems(4).Text
                    val4 = rLbx_2.Items.Item(j - 1).SubItems(5).Text
                    val5 = rLbx_2.Items.Item(j - 1).SubItems(6).Text
                    c3 = rLbx_2.Items.Item(j - 1).SubItems(7).Text

                    Me.Text = ".......INSERTING DATA TABLA19DET......"

                    Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO)" _
                                            & " values(" & consec_id & ", @emp, @c1, @v1, @v2, @v3, @v4, @v5, @c3)"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
                    ' The cell text is passed to a Float parameter and converted when the command
                    ' runs, so a non-numeric cell sends control to the error handler.
                    Sql.Parameters.Add("@v1", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@v2", SqlDbType.Float).Value = val2
                    Sql.Parameters.Add("@v3", SqlDbType.Float).Value = val3
                    Sql.Parameters.Add("@v4", SqlDbType.Float).Value = val4
                    Sql.Parameters.Add("@v5", SqlDbType.Float).Value = val5
                    Sql.Parameters.Add("@c3", SqlDbType.VarChar).Value = c3
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                ' The closing message reports the number assigned to the new document. Printing is
                ' offered before the connection closes.
                mensajefin = aviso20 & consec.ToString
                Mensaje = aviso27    '"¿ Desea imprimir el recibo ?"
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.Yes Then imp()

                datConnection.Close()

                consec = consec + 1

            ElseIf InStr(1, permisos, "11S", CompareMethod.Text) = 0 Then

                ' Without the "11S" permission marker, an existing document is left untouched and
                ' only a message is shown.
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then

                ' An existing document with modificando empty is reported with a message and not
                ' changed.
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE19......"

                ' The header update runs before the transaction starts. It matches on the document
                ' number typed in TextBox52 and records the modifying user and version.
                Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1" _
                             & ", FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3" _
                             & ", TIP_COMP = @tip" _
                             & ", [USER MODIFIC] = @usr, P_VERS_MODIF = @camp4 WHERE DOC_COMP = @camp2" _
                             & " AND COMPANY = @emp"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (Trim(TB_10.Text))
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (TextBox52.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (codempresa & CB_30.Text)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = ("W_" & Mid(av_40, Len(av_40) - 7, 8))
                Sql.Parameters.Add("@tip", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                ' Deleting and re-inserting the details share one transaction, so a failure
                ' between them leaves the old detail rows in place.
                tran = datConnection.BeginTransaction()
                Sql.Transaction = tran
                Sql.CommandText = "Delete from [cr_table19det] where DOCUMENT = @doc AND COMPANY = @emp"
                ' The delete and the re-inserts both use consec_id, so only the detail rows under
                ' that id are replaced.
                Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                For j = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items.Item(j - 1).SubItems(1).Text
                    val1 = rLbx_2.Items.Item(j - 1).SubItems(2).Text
                    val2 = rLbx_2.Items.Item(j - 1).SubItems(3).Text
                    val3 = rLbx_2.Items.Item(j - 1).SubItems(4).Text
                    val4 = rLbx_2.Items.Item(j - 1).SubItems(5).Text
                    val5 = rLbx_2.Items.Item(j - 1).SubItems(6).Text
                    c3 = rLbx_2.Items.Item(j - 1).SubItems(7).Text

                    Me.Text = ".......INSERTING DATA TABLA19DET......"

                    Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO)" _
                                          & " values(" & consec_id & ", @emp, @c1, @v1, @v2, @v3, @v4, @v5, @c3)"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@v1", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@v2", SqlDbType.Float).Value = val2
                    Sql.Parameters.Add("@v3", SqlDbType.Float).Value = val3
                    Sql.Parameters.Add("@v4", SqlDbType.Float).Value = val4
                    Sql.Parameters.Add("@v5", SqlDbType.Float).Value = val5
                    Sql.Parameters.Add("@c3", SqlDbType.VarChar).Value = c3
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                ' After the commit, the command is detached from the transaction so later
                ' statements on the shared command run without it.
                tran.Commit()
                Sql.Transaction = Nothing
                tran = Nothing

                datConnection.Close()

                mensajefin = aviso19 & TextBox52.Text

                Me.Text = titulo
            End If

            ' Every confirmed path ends here with its message, then limpiar clears the form.
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If
        ' Paths that did not close the connection themselves, including the message-only branches
        ' and a No answer, close it here.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Me.Cursor = Cursors.Default

        Me.Text = titulo

        Exit Sub
Err:
        ' Resets the command, cursor, title, reader and connection. Statements that already ran
        ' are not undone here, except the detail replacement, which is rolled back.
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default

        Me.Text = titulo

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        Sql.Transaction = Nothing
        If Not tran Is Nothing Then tran.Rollback()

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

End Class
