' Saves one cr_table30 row for the current company (codempresa), keyed by TIP_CONS and, when TB_9
' is numeric, also by RESOLUCION. The form's fields are checked first, and a lookup then decides
' between insert and update. The user confirms, and CB_30 ("S" or "N") decides whether the row
' takes the SEL flag. Every write shares the Sql command, recSet and datConnection, appends an
' exec of spProcedimiento21 to the same batch, and calls Sinc_server001 unless Swb is "001".
' Option Compare Text makes every string comparison case-insensitive, so a lowercase "s" in CB_30
' counts as "S".
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs top to bottom with early Exit Sub on each failed check. Once the checks pass, the form
    ''' is closed at the end whether or not anything was saved.
    ''' </summary>
    Private Sub savConsecutivo()

        ' Any runtime error jumps to errores, which clears the parameters and closes the reader
        ' and connection before showing the error text.
        On Error GoTo errores

        ' Each failed check builds its message from aviso9, the caption of that field's rLb_ label
        ' and aviso10, then puts focus on the field so the user can correct it.
        If TB_5.Text = "" Then
            MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_5.Focus()
            Exit Sub
        End If

        ' TB_1 (DESDE#) and TB_2 (HASTA#) must be numeric. Only TB_2 is trimmed here, and it is
        ' trimmed again when saved.
        If IsNumeric(TB_1.Text) = False Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_1.Focus()
            Exit Sub
        End If

        If IsNumeric(Trim(TB_2.Text)) = False Then
            MsgBox(aviso9 & " " & rLb_2.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_2.Focus()
            Exit Sub
        End If

        ' CB_30 must have a value. Later only "S" or "N" lead to a write; any other text passes
        ' this check but saves nothing.
        If CB_30.Text = "" Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            CB_30.Focus()
            Exit Sub

        End If

        If IsNumeric(TB_7.Text) = False Then
            MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_7.Focus()
            Exit Sub
        End If

        If IsNumeric(TB_6.Text) = False Then
            MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_6.Focus()
            Exit Sub
        End If

        ' TB_8, TB_9 and TB_24 must be non-empty. TB_10, TB_11 and TB_20 may be blank but still go
        ' through validacionSQL below.
        If TB_8.Text = "" Then
            MsgBox(aviso9 & " " & rLb_8.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_8.Focus()
            Exit Sub
        End If
        If TB_9.Text = "" Then
            MsgBox(aviso9 & " " & rLb_9.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_9.Focus()
            Exit Sub
        End If
        If TB_24.Text = "" Then
            MsgBox(aviso9 & " " & rLb_24.Text & " " & aviso10, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            TB_24.Focus()
            Exit Sub
        End If


        ' When validacionSQL returns True for a field, with av_154 passed along, the save stops
        ' and focus moves to that field.
        If validacionSQL(TB_8.Text, av_154) = True Then
            TB_8.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_9.Text, av_154) = True Then
            TB_9.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_11.Text, av_154) = True Then
            TB_11.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_20.Text, av_154) = True Then
            TB_20.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_24.Text, av_154) = True Then
            TB_24.Focus()
            Exit Sub
        End If

        conexionppal()

        Dim Condicion_sql As String
        ' A numeric TB_9 narrows the match to that RESOLUCION. For example, TB_5 "FV" with TB_9
        ' "18760" matches only the FV row with resolution 18760, while TB_9 "N/A" matches every FV
        ' row of the company. Condicion_sql is reused as the WHERE of both updates below, so the
        ' same rule decides which rows they change.
        If IsNumeric(TB_9.Text) Then
            Condicion_sql = " COMPANY = '" & codempresa & "' AND [TIP_CONS] = @camp1 AND RESOLUCION = @camp15"
            Sql.CommandText = ("Select [TIP_CONS] from cr_table30 Where [TIP_CONS] = @camp1 AND RESOLUCION = @camp15 AND COMPANY = '" & codempresa & "'")
        Else
            Condicion_sql = " COMPANY = '" & codempresa & "' AND [TIP_CONS] = @camp1"
            Sql.CommandText = ("Select [TIP_CONS] from cr_table30 Where [TIP_CONS] = @camp1 AND COMPANY = '" & codempresa & "'")
        End If

        ' @camp15 is added in both cases, so one parameter set serves either query text.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
        Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = TB_9.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        ' Parameters are cleared after each execution because the same Sql command is reused and
        ' re-adding @camp1 would otherwise duplicate it.
        Sql.Parameters.Clear()

        ' Finding any matching row switches the save to update mode and warns with aviso15. No row
        ' means an insert.
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "GARVIRO®")
        Else
            modific = "NO"
        End If

        recSet.Close()

        Mensaje = aviso14
        ' vbDefaultButton2 makes No the default, so pressing Enter declines the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, CType(Estilo, MsgBoxStyle), Título)

        If Respuesta = vbYes Then

            ' mensajefin stays empty unless a write happens, and the refresh block below keys on
            ' it.
            mensajefin = ""

            If modific = "NO" Then

                ' "S" asks to make this row the selected one (SEL = '1'). If the user answers No
                ' to av_171, nothing is written but the form still closes.
                If CB_30.Text = "S" Then

                    If MsgBox(av_171, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Clears SEL on every row of the company first, so after the insert the
                        ' new row is the only one with SEL = '1'.
                        Sql.CommandText = "UPDATE [dbo].[cr_table30] SET SEL = '0' WHERE COMPANY = '" & codempresa & "'"
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        recSet.Close()

                        ' The insert and the spProcedimiento21 call run as one batch through
                        ' ExecuteReader. The reader is closed at once because no result rows are
                        ' used.
                        Sql.CommandText = "INSERT INTO [dbo].[cr_table30] ([TIP_CONS],[COMPANY],[DESDE#],[HASTA#],[RESOLUCION],[#COPIAS],[IVA],[SEL],[VIGENCIA],[TEXTO1],[TEXTO2],[TEXTO3],[TITULO],[NEIFRA],[CONTABILIDAD]) 
                                    VALUES (@camp1,'" & codempresa & "',@camp2,@camp3,@camp4,@camp5,@camp6,'1', @camp8, @camp9, @camp10, @camp11, @camp12, @camp13, @camp14) exec [spProcedimiento21] '" & codempresa & "','6',''"

                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_9.Text)
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = TB_6.Text
                        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_7.Text
                        ' fecha_vigencia is sent as a year-month-day string in a VarChar
                        ' parameter, not as a date type.
                        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_vigencia, "yyyy-MM-dd")
                        Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_10.Text
                        Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_11.Text
                        Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_20.Text
                        Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_24.Text
                        Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_23.Text
                        Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_31.Text

                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        mensajefin = TB_5.Text & ": " & av_172
                        ' Sinc_server001 is called after every successful write, except when Swb
                        ' is "001".
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, "", "6")
                        End If
                    End If

                ElseIf CB_30.Text = "N" Then

                    ' With "N" the new row is inserted with SEL = '0' without a further prompt,
                    ' and the SEL of other rows is left as it is.
                    Sql.CommandText = "INSERT INTO [dbo].[cr_table30] ([TIP_CONS],[COMPANY],[DESDE#],[HASTA#],[RESOLUCION],[#COPIAS],[IVA],[SEL],[VIGENCIA],[TEXTO1],[TEXTO2],[TEXTO3],[TITULO],[NEIFRA],[CONTABILIDAD]) 
                                    VALUES (@camp1,'" & codempresa & "',@camp2,@camp3,@camp4,@camp5,@camp6,'0', @camp8, @camp9, @camp10, @camp11, @camp12, @camp13, @camp14) exec [spProcedimiento21] '" & codempresa & "','6',''"

                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_9.Text)
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = TB_6.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_7.Text
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_vigencia, "yyyy-MM-dd")
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_10.Text
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_11.Text
                    Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_20.Text
                    Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_24.Text
                    Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_23.Text
                    Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_31.Text

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    mensajefin = TB_5.Text & ": " & av_172
                    If Swb <> "001" Then
                        Sinc_server001(codempresa, "", "6")
                    End If
                End If

            ElseIf modific = "SI" Then

                If CB_30.Text = "S" Then

                    If MsgBox(av_171, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                        ' Every range of the company loses the default flag. The update below then
                        ' sets SEL to '1' on the range being edited.
                        Sql.CommandText = "UPDATE [dbo].[cr_table30] SET SEL = '0' WHERE COMPANY = '" & codempresa & "'"
                        ' @camp1 is not referenced by this UPDATE and is cleared right after.
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        ' Updates the rows matched by Condicion_sql and sets SEL = '1' on them.
                        ' RESOLUCION is written from the trimmed TB_9, while the WHERE matches the
                        ' untrimmed @camp15.
                        Sql.CommandText = "Update cr_table30 Set DESDE# = @camp2, HASTA# = @camp3, RESOLUCION = @camp4, #COPIAS = @camp5, IVA = @camp6, SEL = '1', VIGENCIA = @camp8,[TEXTO1] = @camp9, [TEXTO2] = @camp10,[TEXTO3] = @camp11,[TITULO] = @camp12, [NEIFRA] = @camp13, [CONTABILIDAD] = @camp14  WHERE " & Condicion_sql & " exec [spProcedimiento21] '" & codempresa & "','6',''"
                        ' @camp1 and @camp15 feed Condicion_sql's WHERE. The rest are the new
                        ' column values, in the same mapping as the insert.
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                        Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = TB_9.Text
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_9.Text)
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = TB_6.Text
                        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_7.Text
                        Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_vigencia, "yyyy-MM-dd")
                        Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_10.Text
                        Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_11.Text
                        Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_20.Text
                        Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_24.Text
                        Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_23.Text
                        Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_31.Text

                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        mensajefin = TB_5.Text & ": " & av_172
                        If Swb <> "001" Then
                            Sinc_server001(codempresa, "", "6")
                        End If
                    End If

                ElseIf CB_30.Text = "N" Then
                    ' av_173 only tells that the range stays the default; the update below runs.
                    If defecto = True Then
                        MsgBox(av_173, MsgBoxStyle.Exclamation)
                    End If
                    ' This update has no SEL assignment, so each matched row keeps its current
                    ' flag even though "N" was chosen.
                    Sql.CommandText = "Update cr_table30 Set DESDE# = @camp2, HASTA# = @camp3, RESOLUCION = @camp4, #COPIAS = @camp5, IVA = @camp6, VIGENCIA = @camp8, [TEXTO1] = @camp9,[TEXTO2] = @camp10, [TEXTO3] = @camp11, [TITULO] = @camp12, [NEIFRA] = @camp13,[CONTABILIDAD] = @camp14 WHERE " & Condicion_sql & " exec [spProcedimiento21] '" & codempresa & "','6',''"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                    Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = TB_9.Text
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_9.Text)
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = TB_6.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_7.Text
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_vigencia, "yyyy-MM-dd")
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TB_10.Text
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = TB_11.Text
                    Sql.Parameters.Add("@camp11", SqlDbType.VarChar).Value = TB_20.Text
                    Sql.Parameters.Add("@camp12", SqlDbType.VarChar).Value = TB_24.Text
                    Sql.Parameters.Add("@camp13", SqlDbType.VarChar).Value = TB_23.Text
                    Sql.Parameters.Add("@camp14", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    mensajefin = TB_5.Text & ": " & av_172
                    If Swb <> "001" Then
                        Sinc_server001(codempresa, "", "6")
                    End If
                End If
            End If

            ' This runs only after a confirmed choice that wrote a row. Clearing the list,
            ' resetting the fields and setting bandera happen only on that path.
            If mensajefin <> "" Then
            ' Only a confirmed write reaches here. The list is emptied, bandera is set, and
            ' combnovedad and limpiar run to refresh and reset the form.
            MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
            rLbx_2.Items.Clear()
            bandera = True

            combnovedad()
            limpiar()
            End If

        End If

        ' The connection is closed and the form dismissed on both the Yes and the No answer to the
        ' confirmation.
        datConnection.Close()
        Me.Close()

        Exit Sub

' Errors raised anywhere after On Error land here. The form stays open so the user can retry.
errores:
        Sql.Parameters.Clear()
        ' The reader is closed only if it is still open, and the connection only if its state is
        ' Open.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub


End Class
