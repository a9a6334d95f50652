' Checks the numbering-series fields on the form, then looks in cr_table30 for a row with the same
' series code for the current company (and the same resolution when TB_9 is numeric). After the
' user confirms, it inserts the row or updates the existing one, and the same batch runs
' spProcedimiento21. When CB_30 is "S", it first clears SEL on every company row so that this
' series becomes the only selected one. All queries share the Sql command, the recSet reader and
' datConnection, and parameters are cleared after each execute. Because of Option Compare Text,
' the tests of CB_30 against "S" and "N" ignore case.
Option Compare Text
Option Strict Off
Imports System.Data.SqlClient
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

#Region "consecutivo"
    ''' <summary>
    ''' Runs to the end in one pass: validation, existence check, confirmation, write, sync, form
    ''' refresh, then it closes the connection and the form. Each failed check returns early, before
    ''' any database work.
    ''' </summary>
    Private Sub savConsecutivo()
        Try
            ' The checks run in a fixed order and stop at the first failure. The message joins
            ' aviso9, the field's label and aviso10, and focus moves to that field, so the user
            ' fixes one field at a time.
            If TB_5.Text = "" Then
                MsgBox(aviso9 & " " & rLb_5.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_5.Focus()
                Exit Sub
            End If
            If IsNumeric(TB_1.Text) = False Then
                MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_1.Focus()
                Exit Sub
            End If
            ' TB_2 is trimmed here and again when stored as @camp3, so the value checked is the
            ' value saved.
            If IsNumeric(Trim(TB_2.Text)) = False Then
                MsgBox(aviso9 & " " & rLb_2.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_2.Focus()
                Exit Sub
            End If
            ' Only a non-empty value is required here. The branches below act only on "S" or "N".
            If CB_30.Text = "" Then
                MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
                CB_30.Focus()
                Exit Sub
            End If
            If IsNumeric(TB_7.Text) = False Then
                MsgBox(aviso9 & " " & rLb_7.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_7.Focus()
                Exit Sub
            End If
            If IsNumeric(TB_6.Text) = False Then
                MsgBox(aviso9 & " " & rLb_6.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_6.Focus()
                Exit Sub
            End If
            If TB_8.Text = "" Then
                MsgBox(aviso9 & " " & rLb_8.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_8.Focus()
                Exit Sub
            End If
            If TB_9.Text = "" Then
                MsgBox(aviso9 & " " & rLb_9.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_9.Focus()
                Exit Sub
            End If
            If TB_24.Text = "" Then
                MsgBox(aviso9 & " " & rLb_24.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_24.Focus()
                Exit Sub
            End If
            ' A True result from validacionSQL stops the save and focuses the field. TB_10, TB_11
            ' and TB_20 are screened here even though they may be empty. TB_23 and CB_31 are
            ' stored without this check.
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
            ' Called before the first query. Every command below runs on datConnection, which is
            ' closed at the end of the method or in the Catch block.
            conexionppal()
            Dim cond As String
            ' cond is built once and reused as the WHERE clause of both later UPDATEs, so the rows
            ' found here are the rows updated. Example: TB_5 "FV" with TB_9 "18760" matches only
            ' the FV row with that resolution; TB_9 "ABC" matches any FV row for the company.
            If IsNumeric(TB_9.Text) Then
                cond = " COMPANY = @emp AND [TIP_CONS] = @camp1 AND RESOLUCION = @res"
                Sql.CommandText = "Select [TIP_CONS] from cr_table30 Where [TIP_CONS] = @camp1 AND RESOLUCION = @res AND COMPANY = @emp"
            Else
                cond = " COMPANY = @emp AND [TIP_CONS] = @camp1"
                Sql.CommandText = "Select [TIP_CONS] from cr_table30 Where [TIP_CONS] = @camp1 AND COMPANY = @emp"
            End If
            ' @res is added even when the chosen query does not use it. SqlClient accepts declared
            ' parameters that the text never references.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@res", SqlDbType.VarChar).Value = TB_9.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Clearing right after execution lets the next command add its own @emp and others
            ' without duplicate-name errors.
            Sql.Parameters.Clear()
            ' modific records the result of the existence check for the branches below. An
            ' existing row only triggers the aviso15 warning; the save goes on as an update.
            If recSet.HasRows = True Then
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
            Else
                modific = "NO"
            End If
            ' The reader must be closed before the next command runs on the same connection, which
            ' allows one open reader at a time.
            recSet.Close()
            Mensaje = aviso14
            ' vbDefaultButton2 makes No the default, so pressing Enter cancels the save.
            Estilo = vbQuestion + vbYesNo + vbDefaultButton2
            Título = aviso13
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            ' Answering No writes nothing, but execution still reaches the connection close and
            ' Me.Close below.
            If Respuesta = vbYes Then
                If modific = "NO" Then
                    ' "S" asks a second question, av_171. Declining it skips every write in this
                    ' branch, yet the message, list clear and refresh after the branches still run
                    ' with whatever mensajefin already holds.
                    If CB_30.Text = "S" Then
                        If MsgBox(av_171, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ' Resetting SEL on all company rows before the insert below, which
                            ' stores SEL as '1', leaves exactly one selected series for the
                            ' company. This statement returns no rows, and the reader only carries
                            ' the execution.
                            Sql.CommandText = "UPDATE [dbo].[cr_table30] SET SEL = '0' WHERE COMPANY = @emp"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                            ' The INSERT and the stored procedure call go in one batch, so both
                            ' run on one round trip. There is no @camp7 because SEL is written as
                            ' the literal '1'.
                            Sql.CommandText = "INSERT INTO [dbo].[cr_table30] ([TIP_CONS],[COMPANY],[DESDE#],[HASTA#],[RESOLUCION],[#COPIAS],[IVA],[SEL],[VIGENCIA],[TEXTO1],[TEXTO2],[TEXTO3],[TITULO],[NEIFRA],[CONTABILIDAD]) "
                            Sql.CommandText = Sql.CommandText + "VALUES (@camp1,@emp,@camp2,@camp3,@camp4,@camp5,@camp6,'1', @camp8, @camp9, @camp10, @camp11, @camp12, @camp13, @camp14) exec [spProcedimiento21] @emp,'6',''"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_1.Text
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Trim(TB_2.Text)
                            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Trim(TB_9.Text)
                            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = TB_6.Text
                            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = TB_7.Text
                            ' The date is sent as text in year-month-day form with a four-digit
                            ' year. That layout does not depend on the regional settings of the
                            ' client or the server.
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
                            ' The sync runs after the local write has completed, and only when Swb
                            ' is not "001".
                            If Swb <> "001" Then
                                Call Sinc_server001(codempresa, "", "6")
                            End If
                        End If
                    ElseIf CB_30.Text = "N" Then
                        ' The "N" insert writes SEL as '0' without touching other rows and without
                        ' the second confirmation, so any existing selected series stays selected.
                        Sql.CommandText = "INSERT INTO [dbo].[cr_table30] ([TIP_CONS],[COMPANY],[DESDE#],[HASTA#],[RESOLUCION],[#COPIAS],[IVA],[SEL],[VIGENCIA],[TEXTO1],[TEXTO2],[TEXTO3],[TITULO],[NEIFRA],[CONTABILIDAD]) "
                        Sql.CommandText = Sql.CommandText + "VALUES (@camp1,@emp,@camp2,@camp3,@camp4,@camp5,@camp6,'0', @camp8, @camp9, @camp10, @camp11, @camp12, @camp13, @camp14) exec [spProcedimiento21] @emp,'6',''"
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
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
                            Call Sinc_server001(codempresa, "", "6")
                        End If
                    End If
                ElseIf modific = "SI" Then
                    If CB_30.Text = "S" Then
                        If MsgBox(av_171, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ' Every company row is cleared here first because the update below
                            ' sets SEL to '1' on the current series; this keeps no other series
                            ' as a default.
                            Sql.CommandText = "UPDATE [dbo].[cr_table30] SET SEL = '0' WHERE COMPANY = @emp "
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            ' The WHERE clause of this reset uses only @emp. @camp1 is added but
                            ' not referenced, and the Clear below discards it.
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()
                            ' The WHERE clause comes from cond, so @camp1 and, for numeric
                            ' resolutions, @res must be present. RESOLUCION is set from the
                            ' trimmed @camp4, while the match uses the untrimmed TB_9 value in
                            ' @res.
                            Sql.CommandText = "Update cr_table30 Set DESDE# = @camp2, HASTA# = @camp3, RESOLUCION = @camp4, #COPIAS = @camp5, IVA = @camp6, SEL = '1', " & _
                                              "VIGENCIA = @camp8," & _
                                              "[TEXTO1] = @camp9, [TEXTO2] = @camp10," & _
                                              "[TEXTO3] = @camp11,[TITULO] = @camp12, [NEIFRA] = @camp13, [CONTABILIDAD] = @camp14 " & _
                                              " WHERE " & cond & " exec [spProcedimiento21] @emp,'6',''"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@res", SqlDbType.VarChar).Value = TB_9.Text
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
                                Call Sinc_server001(codempresa, "", "6")
                            End If
                        End If
                    ElseIf CB_30.Text = "N" Then
                        ' When defecto is True, av_173 is shown as a warning only and the update
                        ' still runs. SEL is not in this SET list, so the row keeps its current
                        ' selection flag.
                        If defecto = True Then
                            MsgBox(av_173, MsgBoxStyle.Exclamation)
                        End If
                        Sql.CommandText = "Update cr_table30 Set DESDE# = @camp2, HASTA# = @camp3, RESOLUCION = @camp4, #COPIAS = @camp5, IVA = @camp6, " & _
                                              "VIGENCIA = @camp8, [TEXTO1] = @camp9,[TEXTO2] = @camp10, [TEXTO3] = @camp11, [TITULO] = @camp12, [NEIFRA] = @camp13," & _
                                              "[CONTABILIDAD] = @camp14 WHERE " & cond & " exec [spProcedimiento21] @emp,'6',''"
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@res", SqlDbType.VarChar).Value = TB_9.Text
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
                            Call Sinc_server001(codempresa, "", "6")
                        End If
                    End If
                End If
                ' After any confirmed save, the result is shown, rLbx_2 is emptied, bandera is
                ' set, combnovedad reloads data and limpiar resets the inputs, all before the form
                ' closes.
                MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
                rLbx_2.Items.Clear()
                bandera = True
                Call combnovedad()
                limpiar()

            End If

            ' This runs whether the user answered Yes or No, so every normal exit from this point
            ' closes the connection and the form.
            datConnection.Close()
            Me.Close()
        Catch ex As Exception
            ' The Catch block resets the shared command, reader and connection so a later call
            ' does not find stale parameters or an open reader. The form stays open after an
            ' error.
            Sql.Parameters.Clear()
            If Not recSet.IsClosed Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            ' Err.Description holds the message of the exception just caught.
            MsgBox("error " & Err.Description)
        End Try
    End Sub

#End Region
End Class
