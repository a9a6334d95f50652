' Loads a party's account entries into the rLbx_1 list view and checks whether that party has an
' advance still waiting to be applied. call_cartera either runs a stored procedure that lists open
' balances (when t_cxp is "A") or builds a report query from cr_parametrorep configuration rows
' and then, if an unapplied advance is found, lets the user assign an invoice number to it.
' call_ant_pen and call_ant_pen_pv run the same configuration-driven query for other report names,
' only set pend_ant, and do not prompt. All three share the form-level Sql command, datConnection
' and recSet, and open the connection through conexionppal. They clear Sql.Parameters after each
' execute so the next command can add "@camp1" again. Option Compare Text makes the string
' comparisons here case-insensitive.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills rLbx_1 for the party whose key is in Lb_15.Text. With t_cxp "A" it shows
    ''' stored-procedure balances and a total in Lb_19; otherwise it builds the configured report
    ''' and may update the pending advance.
    ''' </summary>
    Private Sub call_cartera()
        Try
            If t_cxp = "A" Then
                conexionppal()
                ' The company code is placed directly into the call text, while Lb_15.Text goes in
                ' as the @camp1 parameter.
                Sql.CommandText = "exec spConsultaCarteraXCliente " & codempresa & ", @camp1"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' The reader has already consumed the parameters, so clearing them here keeps a
                ' later reuse of Sql from adding a second "@camp1".
                Sql.Parameters.Clear()
                rLbx_1.Items.Clear()
                ' Resets the total first so an empty result still shows a formatted zero.
                Lb_19.Text = FormatNumber(0)
                If recSet.HasRows Then
                    Dim totsaldo As Double
                    While recSet.Read = True
                        ' Balance is column 2 minus columns 3 and 4, and rows whose balance lies
                        ' between -1 and 1 are treated as settled. For example, 100 - 60 - 39.5 =
                        ' 0.5 is skipped, but 100 - 60 - 30 = 10 is listed.
                        If recSet(2) - recSet(3) - recSet(4) < -1 Or recSet(2) - recSet(3) - recSet(4) > 1 Then
                            ' Row number comes from the current item count, so numbering runs 1,
                            ' 2, 3 over listed rows only.
                            Dim Lts1 As New ListViewItem(CStr(rLbx_1.Items.Count + 1))
                            Lts1.SubItems.Add(recSet(0))
                            Lts1.SubItems.Add(recSet(5))
                            Lts1.SubItems.Add(FormatNumber(recSet(2)))
                            ' Columns 3 and 4 are shown as one combined applied amount, followed
                            ' by the remaining balance and then column 1.
                            Lts1.SubItems.Add(FormatNumber(recSet(3) + recSet(4)))
                            Lts1.SubItems.Add(FormatNumber(recSet(2) - recSet(3) - recSet(4)))
                            Lts1.SubItems.Add(recSet(1))
                            rLbx_1.Items.Add(Lts1)
                            ' Only listed balances are summed; the Double starts at 0, so skipped
                            ' near-zero rows never affect Lb_19.
                            totsaldo = totsaldo + recSet(2) - recSet(3) - recSet(4)
                        End If
                    End While
                    Lb_19.Text = FormatNumber(totsaldo)
                End If
                recSet.Close()
                datConnection.Close()

            Else
                rLbx_1.Items.Clear()
                rLbx_2.Items.Clear()
                ' Saves the caption so it can be restored after the query and in the Catch block.
                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Me.Text = ".......RUN QUERY......"
                conexionppal()
                ' The configuration report name is the company code followed by "rLbx_1COBRO". The
                ' rows come back in ORDER_REPORT order, so that order becomes the column order of
                ' the list.
                Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, " &
                             "A2.FIELD_REPORT, A2.FORMAT_REPORT " &
                             "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " &
                             "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' " &
                             "AND A1.NAME = '" & codempresa & "rLbx_1COBRO' " &
                             "AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                If recSet.HasRows Then
                    ' The first row supplies the tables, criteria, ORDER BY text and the first
                    ' field. Each later row contributes only its field, so fields "X", "Y", "Z"
                    ' give campos "X, Y, Z".
                    recSet.Read()
                    orderbyfin = recSet(2)
                    campos = recSet(3)
                    Dim consulta2 As String
                    If TB_10.Text <> "" Then
                        consulta2 = Trim(TB_10.Text)
                        If consulta2 <> "BB" Then
                        End If
                    End If
                    ' The appended " AND A2.APTO = @camp1" needs the stored criteria to already
                    ' contain a WHERE clause that can take an extra AND.
                    consultaini = " " & recSet(0) & " " & recSet(1) & " AND A2.APTO =  @camp1"
                    While recSet.Read
                        campos = campos & ", " & recSet(3)
                    End While
                End If
                recSet.Close()
                ' campos, consultaini and orderbyfin are form-level. When no configuration rows
                ' exist, they keep whatever an earlier call left.
                consulta = "Select " & campos & consultaini & orderbyfin

                Sql.CommandText = consulta
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    Dim nfields As Integer
                    Dim cont As Integer = 0
                    While recSet.Read = True
                        Dim Lts1 As New ListViewItem(CStr(cont + 1))
                        nfields = 0
                        While nfields <> recSet.FieldCount
                            ' Only numeric values from column index 2 onward are formatted as
                            ' numbers; the first two columns stay raw even when numeric.
                            If IsNumeric(recSet(nfields)) And nfields > 1 Then
                                Lts1.SubItems.Add(FormatNumber(recSet(nfields)))
                            Else
                                Lts1.SubItems.Add(recSet(nfields))
                            End If
                            nfields = nfields + 1
                        End While
                        rLbx_1.Items.Add(Lts1)
                        cont = cont + 1
                    End While
                End If
                recSet.Close()
                Dim ndoc_ant As Integer
                Dim ncomp_ant As Integer
                Dim val_pend As Double
                ndoc_ant = 0
                ncomp_ant = 0
                val_pend = 0
                ' Looks for advance detail lines with FACTURA 0 for this client in documents not
                ' marked 'S' as annulled. Only the first returned row is read.
                Sql.CommandText = "Select B8.DOCUMENT, A8.DOC_COMP, B8.VR_1 From cr_table8 A8, cr_table8det B8 " &
                                  "Where  A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = '" & codempresa & "' AND A8.NIT_CLIENT = @camp1 " &
                                  "AND B8.FACTURA = 0 AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S')"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ' pend_ant records whether an unapplied advance exists, for use outside this
                    ' method.
                    pend_ant = "S"
                    ndoc_ant = recSet(0)
                    ncomp_ant = recSet(1)
                    val_pend = recSet(2)
                Else
                    pend_ant = "N"
                End If
                recSet.Close()

                ' The connection is closed before any message box, so it is not held open while
                ' the user answers.
                datConnection.Close()
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                If pend_ant = "S" Then
                    Mensaje = av_144 & " " & FormatNumber(val_pend).ToString & " N° " & ncomp_ant.ToString
                    ' Yes/No question with the second button, No, as the default.
                    Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                    Título = av_145
                    Respuesta = MsgBox(Mensaje, CInt(Estilo), Título)

                    If Respuesta = vbYes Then
                        mynum = InputBox(av_146, "CalvaTo", "")
                        ' InputBox returns an empty string when the user cancels or enters
                        ' nothing; both cases only show av_150.
                        If mynum = "" Then
                            MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                        Else
                            ' Because of Option Compare Text, "falso" or "FALSO" also lands here.
                            If mynum = "Falso" Then
                                MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                            Else
                                conexionppal()
                                ' Sets FACTURA on every detail line of that document, not only the
                                ' row read above. The value goes in as the entered text, and the
                                ' reader used to run the update is closed straight away.
                                Sql.CommandText = "Update cr_table8det SET FACTURA = @factura Where  DOCUMENT = " & ndoc_ant.ToString
                                Sql.Parameters.AddWithValue("@factura", mynum)
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()
                                datConnection.Close()
                            End If
                        End If
                    Else

                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception may come between adding and clearing a parameter, so parameters are
            ' cleared here. The reader, connection, cursor and caption are also restored before
            ' the error is shown.
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            MsgBox("error " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the remaining advance only when pagtotal exceeds val_tot_anticipo. For example,
    ''' 500 - 200 puts 300 in TB_49 and then runs calcpaque. Otherwise TB_49 and saldo_anticipo are
    ''' left unchanged.
    ''' </summary>
    Private Sub CB_50_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_50.SelectedIndexChanged

        If pagtotal - val_tot_anticipo > 0 Then
            saldo_anticipo = pagtotal - val_tot_anticipo
            TB_49.Text = FormatNumber(saldo_anticipo)
            calcpaque()
        End If

    End Sub

    ''' <summary>
    ''' Same configured-report flow as the non-"A" branch of call_cartera, but for the report named
    ''' company code plus "rLbx_1CRUCE_CL". It only sets pend_ant and never prompts or updates.
    ''' </summary>
    Private Sub call_ant_pen()
        Try
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY......"
            conexionppal()
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, " &
                             "A2.FIELD_REPORT, A2.FORMAT_REPORT " &
                             "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " &
                             "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' " &
                             "AND A1.NAME = '" & codempresa & "rLbx_1CRUCE_CL' " &
                             "AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet(2)
                campos = recSet(3)
                Dim consulta2 As String
                If TB_10.Text <> "" Then
                    consulta2 = Trim(TB_10.Text)
                    If consulta2 <> "BB" Then
                    End If
                End If
                consultaini = " " & recSet(0) & " " & recSet(1) & " AND A2.APTO =  @camp1"
                While recSet.Read
                    campos = campos & ", " & recSet(3)
                End While
            End If
            recSet.Close()
            consulta = "Select " & campos & consultaini & orderbyfin

            Sql.CommandText = consulta
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Dim nfields As Integer
                Dim cont As Integer = 0
                While recSet.Read = True
                    ' Rows whose column 3 equals zero are left out. cont counts only added rows,
                    ' so the numbering stays continuous.
                    If recSet(3) <> 0 Then
                        Dim Lts1 As New ListViewItem(CStr(cont + 1))
                        nfields = 0
                        While nfields <> recSet.FieldCount
                            ' Column index 5 is always added as-is, even when it is numeric.
                            If nfields = 5 Then
                                Lts1.SubItems.Add(recSet(nfields))
                            Else
                                If IsNumeric(recSet(nfields)) And nfields > 1 Then
                                    Lts1.SubItems.Add(FormatNumber(recSet(nfields)))
                                Else
                                    Lts1.SubItems.Add(recSet(nfields))
                                End If
                            End If
                            nfields = nfields + 1
                        End While
                        rLbx_1.Items.Add(Lts1)
                        cont = cont + 1
                    End If
                End While
            End If
            recSet.Close()
            Dim ndoc_ant As Integer
            Dim ncomp_ant As Integer
            Dim val_pend As Double
            ' ndoc_ant, ncomp_ant and val_pend stay local and unused after this, so pend_ant is
            ' the only result that outlives the method.
            Sql.CommandText = "Select B8.DOCUMENT, A8.DOC_COMP, B8.VR_1 From cr_table8 A8, cr_table8det B8 " &
                              "Where  A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = '" & codempresa & "' AND A8.NIT_CLIENT = @camp1 " &
                              "AND B8.FACTURA = 0 AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S')"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                pend_ant = "S"
                ndoc_ant = recSet(0)
                ncomp_ant = recSet(1)
                val_pend = recSet(2)
            Else
                pend_ant = "N"
            End If
            recSet.Close()

            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo

        Catch ex As Exception
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            MsgBox("error " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Supplier-side variant that uses the report company code plus "rLbx_1CRUCE_PV" and filters on
    ''' part of A12.DOCUMENT instead of A2.APTO.
    ''' </summary>
    Private Sub call_ant_pen_pv()
        Try
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY......"
            conexionppal()
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, " &
                             "A2.FIELD_REPORT, A2.FORMAT_REPORT " &
                             "from [cr_parametrorep] A1, [cr_parametrorepdet] A2 " &
                             "WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' " &
                             "AND A1.NAME = '" & codempresa & "rLbx_1CRUCE_PV' " &
                             "AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"

            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet(2)
                campos = recSet(3)
                Dim consulta2 As String
                If TB_10.Text <> "" Then
                    consulta2 = Trim(TB_10.Text)
                    If consulta2 <> "BB" Then
                    End If
                End If
                ' SQL SUBSTRING is 1-based, so this compares 25 characters starting at the sixth.
                ' A document "ABCDE12345" matches "12345".
                consultaini = " " & recSet(0) & " " & recSet(1) & " AND SubString(A12.DOCUMENT,6,25) =  @camp1"
                While recSet.Read
                    campos = campos & ", " & recSet(3)
                End While
                recSet.Close()
            End If
            recSet.Close()
            consulta = "Select " & campos & consultaini & orderbyfin

            Sql.CommandText = consulta
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Dim nfields As Integer
                Dim cont As Integer = 0
                While recSet.Read = True
                    ' As in call_ant_pen, zero values in column 3 are skipped, and column 5 is
                    ' added unformatted below.
                    If recSet(3) <> 0 Then
                        Dim Lts1 As New ListViewItem(CStr(cont + 1))
                        nfields = 0
                        While nfields <> recSet.FieldCount
                            If nfields = 5 Then
                                Lts1.SubItems.Add(recSet(nfields))
                            Else
                                If IsNumeric(recSet(nfields)) And nfields > 1 Then
                                    Lts1.SubItems.Add(FormatNumber(recSet(nfields)))
                                Else
                                    Lts1.SubItems.Add(recSet(nfields))
                                End If
                            End If
                            nfields = nfields + 1
                        End While
                        rLbx_1.Items.Add(Lts1)
                        cont = cont + 1
                    End If
                End While
            End If
            recSet.Close()
            ' Looks up the first detail line with COMPRA 0 in non-annulled cr_table19 documents
            ' whose TIP_COMP equals Lb_15.Text.
            Sql.CommandText = "Select B19.DOCUMENT, A19.DOC_COMP, B19.VR_1 From cr_table19 A19, cr_table19det B19 " &
                              "Where  A19.DOCUMENT = B19.DOCUMENT AND A19.COMPANY = '" & codempresa & "' AND A19.TIP_COMP = @camp1 " &
                              "AND B19.COMPRA = 0 AND (A19.ANNUL IS NULL OR A19.ANNUL <> 'S')"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                pend_ant = "S"
                ' These values are declared inside the If block and are discarded; only pend_ant
                ' carries the outcome.
                Dim ndoc_ant As Integer = recSet(0)
                Dim ncomp_ant As Integer = recSet(1)
                Dim val_pend As Double = recSet(2)
            Else
                pend_ant = "N"
            End If
            recSet.Close()

            ' Restores the connection, cursor and caption on the normal path, matching the Catch
            ' block.
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo

        Catch ex As Exception
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            MsgBox("error " & Err.Description)
        End Try
    End Sub

End Class
