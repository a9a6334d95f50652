' Saves three kinds of records typed into the form: budget amounts per account and period in
' cr_table13, accounts in cr_table11 and banks in cr_table15. Each save method checks its fields,
' opens the shared connection through conexionppal, looks up the table by DOCUMENT to set modific
' to SI or NO, asks for confirmation, then runs an insert or an update before calling limpiar and
' closing the connection. All three reuse the form-level Sql command, recSet reader and
' datConnection, so each execution is followed by clearing Sql.Parameters and closing the reader
' before the next statement is built. Option Compare Text makes the string tests here, such as
' CB_30.Text against "SI" and "NO", case-insensitive.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a budget value for the account in Lb_21 and the period typed in TB_2, either as one
    ''' row or, when rChB_1 is checked for a new record, as twelve monthly rows with the same
    ''' amount.
    ''' </summary>
    Private Sub savPresup()
        On Error GoTo mal
        If Lb_21.Text = "" Then
            MsgBox(aviso9 & " " & rLb_21.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_2.Text = "" Then
            MsgBox(aviso9 & " " & rLb_2.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_2.Focus()
            Exit Sub
        End If
        ' The amount is taken from numero1, not from TB_4's text, so a field that holds text but
        ' yields zero is rejected the same way as an empty one.
        If TB_4.Text = "" Or numero1 = 0 Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If
        Call conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table13 Where DOCUMENT = @camp1"
        ' The key joins company, account and trimmed period with no separator, e.g. codempresa
        ' "01", Lb_21 "ABC" and TB_2 " AB12_7 " give "01ABCAB12_7".
        Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution because the same command object builds the
        ' next statement, which adds its own @camp1.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            ' modific decides later whether the confirmed save updates the existing row or inserts
            ' new ones.
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If
        recSet.Close()
        Mensaje = aviso14
        ' The prompt defaults to No, and only an explicit Yes writes anything.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        If rChB_1.Checked Then
            ' With monthly spreading chosen, aviso37 is appended so the confirmation also covers
            ' that mode.
            Mensaje = aviso14 & aviso37
        Else
            Mensaje = aviso14
        End If
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then

            If modific = "NO" Then
                If rChB_1.Checked Then
                    ' The delete and the twelve inserts run in one transaction, so an error in any
                    ' of them jumps to mal before Commit and none of the month rows remain.
                    Sql.Transaction = datConnection.BeginTransaction()
                    ' Old month rows for this account are removed first, matched on the start of
                    ' PERIODO, so repeating the spread does not leave duplicates.
                    Sql.CommandText = "delete from cr_table13  where CUENTA = @camp2 AND SUBSTRING(PERIODO,1,9) = @camp4"
                    Sql.Parameters.Add("@camp2", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text
                    Sql.Parameters.Add("@camp4", System.Data.SqlDbType.VarChar).Value = codempresa & Mid(Trim(TB_2.Text), 1, 4)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    ' Each pass builds keys from the first four characters of TB_2 plus the month
                    ' number, e.g. TB_2 "AB12_7" gives PERIODO values "01AB12_1" to "01AB12_12"
                    ' for codempresa "01"; every row gets the same VALOR1 from numero1.
                    For nroper As Integer = 1 To 12 Step 1
                        Sql.CommandText = "insert into cr_table13 (DOCUMENT, CUENTA, PERIODO, COMPANY, VALOR1, OBSERV) values(@camp1, @camp2, @camp4, @camp5, @camp6, @camp7)"
                        Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Mid(Trim(TB_2.Text), 1, 4) & "_" & nroper.ToString
                        Sql.Parameters.Add("@camp2", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text
                        Sql.Parameters.Add("@camp4", System.Data.SqlDbType.VarChar).Value = codempresa & Mid(Trim(TB_2.Text), 1, 4) & "_" & nroper.ToString
                        Sql.Parameters.Add("@camp5", System.Data.SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp6", System.Data.SqlDbType.Float).Value = numero1
                        Sql.Parameters.Add("@camp7", System.Data.SqlDbType.VarChar).Value = TB_10.Text
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                    Next
                    Sql.Transaction.Commit()
                    ' The committed transaction is detached so later commands on the shared Sql
                    ' object do not still point at it.
                    Sql.Transaction = Nothing
                Else
                    ' Without spreading, exactly one row is written, keyed by the full trimmed
                    ' period.
                    Sql.CommandText = "insert into cr_table13 (DOCUMENT, CUENTA, PERIODO, COMPANY, VALOR1, OBSERV) values(@camp1, @camp2, @camp4, @camp5, @camp6, @camp7)"
                    Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
                    Sql.Parameters.Add("@camp2", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text
                    Sql.Parameters.Add("@camp4", System.Data.SqlDbType.VarChar).Value = codempresa & Trim(TB_2.Text)
                    Sql.Parameters.Add("@camp5", System.Data.SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp6", System.Data.SqlDbType.Float).Value = numero1
                    Sql.Parameters.Add("@camp7", System.Data.SqlDbType.VarChar).Value = TB_10.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                End If
                mensajefin = aviso20 & Lb_21.Text & Trim(TB_2.Text)
            ElseIf modific = "SI" Then
                ' An existing record only has its amount and note replaced; the monthly spread is
                ' not applied in this branch even when rChB_1 is checked.
                Sql.CommandText = "Update cr_table13 Set  VALOR1 = @camp6, OBSERV = @camp7 WHERE DOCUMENT = @camp1"
                Sql.Parameters.Add("@camp6", System.Data.SqlDbType.Float).Value = numero1
                Sql.Parameters.Add("@camp7", System.Data.SqlDbType.VarChar).Value = TB_10.Text
                Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & Lb_21.Text & Trim(TB_2.Text)
            End If
            ' The result message and limpiar happen only after a confirmed save; choosing No skips
            ' straight to closing the connection.
            MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
mal:
        ' Clearing here leaves the shared command empty for the next save. The reader and
        ' connection are closed only if still open.
        ' Closing the connection rolls back any pending month writes.
        Sql.Parameters.Clear()
        Sql.Transaction = Nothing
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves an account row in cr_table11, then runs spProcedimiento21 and, outside Swb "001",
    ''' Sinc_server001, both with code "5".
    ''' </summary>
    Private Sub savCuenta()
        On Error GoTo mal
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical, "POS Mobile")
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        Call conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table11 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & TB_1.Text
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
        ' Activador is "0" only when CB_30 matches av_366 and "1" for any other text; tipoemp is
        ' "R" only for av_386, otherwise "D".
        If CB_30.Text = av_366 Then Activador = "0" Else Activador = "1"
        If CB_42.Text = av_386 Then tipoemp = "R" Else tipoemp = "D"
        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' The parameters are added once for both branches; each statement uses only the ones
            ' it names.
            Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp3", System.Data.SqlDbType.VarChar).Value = Trim(TB_14.Text)
            Sql.Parameters.Add("@camp4", System.Data.SqlDbType.VarChar).Value = Activador
            Sql.Parameters.Add("@camp5", System.Data.SqlDbType.VarChar).Value = tipoemp
            Sql.Parameters.Add("@camp6", System.Data.SqlDbType.VarChar).Value = TB_5.Text
            Sql.Parameters.Add("@camp7", System.Data.SqlDbType.VarChar).Value = Trim(TB_10.Text)
            Sql.Parameters.Add("@camp8", System.Data.SqlDbType.VarChar).Value = usuario
            Sql.Parameters.Add("@camp15", System.Data.SqlDbType.VarChar).Value = codempresa & Trim(TB_1.Text)
            ' Mid takes the last eight characters of av_40, e.g. a 12-character value yields
            ' characters 5 to 12; a value shorter than eight makes the start below 1, which raises
            ' an error and goes to mal.
            Sql.Parameters.Add("@camp9", System.Data.SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            If modific = "NO" Then
                ' The new DOCUMENT is the company code followed by its row count plus one, e.g.
                ' company "07" with 3 rows gets "074", so TB_1 is not part of an inserted key; the
                ' procedure runs in the same batch right after the insert.
                Sql.CommandText = "insert into cr_table11 (DOCUMENT, DESCR, TIPO, COMPANY, OBSERV, ACTIVO, CODIGO_NE, [NOW], [USER], PLATAFORMA_VERSION) values(@camp1 + CAST((Select IsNull(Count(DOCUMENT),0) + 1 from [cr_table11] Where COMPANY = @camp1) AS VARCHAR), @camp3, @camp5, @camp1, @camp7, @camp4, @camp6, GETDATE(), @camp8, @camp9) exec [spProcedimiento21] @camp1,'5',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & TB_1.Text
                ' Sinc_server001 gets the same "5" code given to the procedure, and only when Swb
                ' differs from "001".
                If Swb <> "001" Then Call Sinc_server001(codempresa, "", "5")
            ElseIf modific = "SI" Then
                ' Besides the edited fields, the update stamps the modifying user, the av_40-based
                ' version text and the server time.
                Sql.CommandText = "Update cr_table11 Set DESCR = @camp3, TIPO = @camp5, OBSERV = @camp7, ACTIVO = @camp4, CODIGO_NE = @camp6, USER_MODIFY = @camp8, P_VERS_MODIF = @camp9, FECHA_MODIFIC = GETDATE()  WHERE DOCUMENT = @camp15 exec [spProcedimiento21] @camp1,'5',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & TB_1.Text
                If Swb <> "001" Then Call Sinc_server001(codempresa, "", "5")
            End If
            MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
mal:
        ' No transaction is opened in this method, so the handler only resets parameters, reader
        ' and connection.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves a bank row in cr_table15, then runs spProcedimiento21 and, outside Swb "001",
    ''' Sinc_server001, both with code "4".
    ''' </summary>
    Private Sub savBanco()
        On Error GoTo mal
        If TB_1.Text = "" Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        ElseIf TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        ElseIf CB_30.Text <> "SI" And CB_30.Text <> "NO" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        Call conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table15 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "GARVIRO®")
        Else
            modific = "NO"
        End If
        recSet.Close()
        ' Only the text "NO" makes the bank inactive, so a hidden or blank CB_30 stores "1".
        If CB_30.Text = "NO" Then Activador = "0" Else Activador = "1"
        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Sql.Parameters.Add("@camp1", System.Data.SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp3", System.Data.SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp4", System.Data.SqlDbType.VarChar).Value = Activador
            Sql.Parameters.Add("@camp7", System.Data.SqlDbType.VarChar).Value = TB_10.Text
            Sql.Parameters.Add("@camp15", System.Data.SqlDbType.VarChar).Value = codempresa & TB_1.Text
            If modific = "NO" Then
                ' Here the inserted DOCUMENT is company plus TB_1, the same key used in the
                ' lookup, so a repeated save of this code finds it and updates it.
                Sql.CommandText = "insert into cr_table15 (DOCUMENT, DESCR, COMPANY, OBSERV, ACTIVO) values(@camp15, @camp3, @camp1, @camp7, @camp4) exec [spProcedimiento21] @camp1,'4',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & TB_1.Text
                ' The sync call uses code "4", matching the procedure call in the same statement.
                If Swb <> "001" Then Call Sinc_server001(codempresa, "", "4")
            ElseIf modific = "SI" Then
                Sql.CommandText = "Update cr_table15 Set  DESCR = @camp3, OBSERV = @camp7, ACTIVO = @camp4 WHERE DOCUMENT = @camp15 exec [spProcedimiento21] @camp1,'4',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & TB_1.Text
                If Swb <> "001" Then Call Sinc_server001(codempresa, "", "4")
            End If
            MsgBox(mensajefin, MsgBoxStyle.Information, "GARVIRO®")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
mal:
        ' On any error the shared command, reader and connection are reset so the next save starts
        ' from a closed connection and an empty parameter list.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
