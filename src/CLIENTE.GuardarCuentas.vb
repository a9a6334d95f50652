' Saves three kinds of records from the CLIENTE form to SQL Server: budget amounts per account and
' period in cr_table13, accounts in cr_table11 and banks in cr_table15. Each routine checks its
' inputs and then checks whether the key (company code plus the typed key) already exists, which
' sets modific. It asks for confirmation and then inserts or updates, reports the result, calls
' limpiar and closes the connection. All three share the form-level Sql command, recSet reader and
' datConnection, so each execution clears Sql.Parameters before the next one adds names such as
' @camp1 again. Option Compare Text makes string comparisons here, such as the SI/NO check,
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a budget value (numero1) for account Lb_21. With rChB_1 checked it saves one row for
    ''' each of twelve months of a year, otherwise one row for the period typed in TB_2.
    ''' </summary>
    Private Sub savPresup()
        On Error GoTo L0


        ' Lb_21 is part of every key built below, so an empty label stops the save before any
        ' database work.
        If Lb_21.Text = "" Then
            MsgBox(aviso9 & " " & rLb_21.Text & " " & aviso10, MsgBoxStyle.Critical)
            Me.TB_14.Focus()
            Exit Sub
        End If

        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            Me.TB_14.Focus()
            Exit Sub
        End If


        If TB_2.Text = "" Then
            MsgBox(aviso9 & " " & rLb_2.Text & " " & aviso10, MsgBoxStyle.Critical)
            Me.TB_2.Focus()
            Exit Sub
        End If

        ' An empty TB_4 or a zero numero1 is rejected. numero1, not TB_4's text, is the value
        ' written to VALOR1.
        If TB_4.Text = "" Or numero1 = 0 Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            Me.TB_4.Focus()
            Exit Sub
        End If

        conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table13 Where DOCUMENT = @camp1"
        ' The existence key concatenates company, account and the trimmed period, e.g. "C", "A"
        ' and " P " give "CAP". This is the same DOCUMENT the single-period insert and the update
        ' use.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text & Trim(TB_2.Text))
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()

        ' A found row switches the save to the update branch. The warning is shown before the
        ' confirmation prompt.
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation + vbOKOnly, "GARVIRO®")

        Else
            modific = "NO"
        End If
        recSet.Close()

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2    ' Define botones.
        Título = aviso13   ' Define título.
        ' In yearly mode aviso37 is appended to the confirmation text, replacing the plain aviso14
        ' set just above.
        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso37
        Else
            Mensaje = aviso14
        End If
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            ' New keys either fan out into twelve monthly rows or write one row, depending on
            ' rChB_1.
            If modific = "NO" Then
                If rChB_1.Checked = True Then
                    ' Clears the year's rows before writing twelve new ones, so saving a year
                    ' twice leaves no duplicates. The nine-character prefix equals the company
                    ' code plus four period characters only when the company code is five
                    ' characters long. The delete and the twelve inserts stand or fall together.
                    Sql.Transaction = datConnection.BeginTransaction()
                    Sql.CommandText = "delete from cr_table13  where CUENTA = @camp2 AND SUBSTRING(PERIODO,1,9) = @camp3"
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text)
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (codempresa & Mid(Trim(TB_2.Text), 1, 4))
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()
                    recSet.Close()
                    ' Do...Loop While tests at the end, so the body runs for meses 1 through 12.
                    ' With TB_2 "ABCDxx" the DOCUMENT values run from company&account&"ABCD_1" to
                    ' "ABCD_12".
                    Dim meses As Integer = 1
                    Do
                        Sql.CommandText = "insert into cr_table13 (DOCUMENT, CUENTA, PERIODO, COMPANY, VALOR1, OBSERV) values(@camp1, @camp2, @camp3, @camp4, @camp5, @camp6)"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text & Mid(Trim(TB_2.Text), 1, 4) & "_" & meses.ToString)
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text)
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (codempresa & Mid(Trim(TB_2.Text), 1, 4) & "_" & meses.ToString)
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = (codempresa)
                        ' Every month receives the same numero1 and the same TB_10 observation.
                        Sql.Parameters.Add("@camp5", SqlDbType.Float).Value = (numero1)
                        Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = (TB_10.Text)
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        Sql.Parameters.Clear()
                        recSet.Close()
                        meses = meses + 1
                    Loop While meses < 13
                    ' Commit is reached only if the delete and all twelve inserts ran without
                    ' error. Clearing Sql.Transaction keeps later commands on the shared Sql
                    ' object from referring to the finished transaction.
                    Sql.Transaction.Commit()
                    Sql.Transaction = Nothing
                Else
                    ' The single-period PERIODO is the company code plus the whole trimmed TB_2,
                    ' with no month suffix.
                    Sql.CommandText = "insert into cr_table13 (DOCUMENT, CUENTA, PERIODO, COMPANY, VALOR1, OBSERV) values(@camp1, @camp2, @camp3, @camp4, @camp5, @camp6)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text & Trim(TB_2.Text))
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text)
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (codempresa & Trim(TB_2.Text))
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = (codempresa)
                    Sql.Parameters.Add("@camp5", SqlDbType.Float).Value = (numero1)
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = (TB_10.Text)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()
                    recSet.Close()
                End If

                mensajefin = aviso20 & Lb_21.Text & Trim(TB_2.Text)
            ElseIf modific = "SI" Then
                ' rChB_1 is not consulted on this path, so an existing key changes only that one
                ' row's VALOR1 and OBSERV.
                Sql.CommandText = "Update cr_table13 Set  VALOR1 = @camp5, OBSERV = @camp6 WHERE DOCUMENT = @camp1"
                Sql.Parameters.Add("@camp5", SqlDbType.Float).Value = (numero1)
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = (TB_10.Text)
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & Lb_21.Text & Trim(TB_2.Text))
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & Lb_21.Text & Trim(TB_2.Text)
            End If

            MsgBox(mensajefin, vbInformation + vbOKOnly, "GARVIRO®")
            ' limpiar runs only after a confirmed save. Answering No leaves the form fields as
            ' typed.
            limpiar()
        End If
        datConnection.Close()


        Exit Sub
L0:
        ' Empties the shared parameter list so the next save starts without leftover parameters.
        ' Closing the connection rolls back any pending month writes.
        Sql.Parameters.Clear()
        Sql.Transaction = Nothing
        ' A failure between ExecuteReader and Close would leave the reader open, which would block
        ' the next command on the connection.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)

    End Sub
    ''' <summary>
    ''' Saves an account in cr_table11. validacionSQL returning True for any checked field stops the
    ''' save with focus on that field.
    ''' </summary>
    Private Sub savCuenta()
        On Error GoTo L0

        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical, "POS Mobile")
            Me.TB_14.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_14.Text, av_154) = True Then
            Me.TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.CB_30.Text, av_154) = True Then
            Me.CB_30.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.TB_10.Text, av_154) = True Then
            Me.TB_10.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_1.Text, av_154) = True Then
            Me.TB_1.Focus()
            Exit Sub
        End If


        conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table11 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & TB_1.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation + vbOKOnly, "CysaRio")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' ACTIVO becomes "0" only when CB_30 shows av_366. TIPO becomes "R" only when CB_42 shows
        ' av_386, and "D" otherwise.
        If CB_30.Text = av_366 Then
            Activador = "0"
        Else
            Activador = "1"
        End If

        If CB_42.Text = av_386 Then
            tipoemp = "R"
        Else
            tipoemp = "D"
        End If

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2    ' Define botones.
        Título = aviso13   ' Define título.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then

            ' Parameters are added once before the branch. The insert and the update each
            ' reference only the names they need, and both use @camp8 for the user and @camp9 for
            ' the version tag.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa)
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (Trim(Me.TB_14.Text))
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = (tipoemp)
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = (Me.TB_5.Text)
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = (Trim(Me.TB_10.Text))
            Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = (usuario)
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = (codempresa & Trim(Me.TB_1.Text))
            ' Takes the last eight characters of av_40. For a length of 10, Mid starts at position
            ' 3 and returns characters 3 to 10.
            Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            If modific = "NO" Then
                ' The new DOCUMENT is built on the server as the company code plus one more than
                ' that company's row count, so a company with 4 rows gets codempresa & "5", not
                ' TB_1. The same batch then runs spProcedimiento21 with code '5'.
                Sql.CommandText = "insert into cr_table11 (DOCUMENT, DESCR, TIPO, COMPANY, OBSERV, ACTIVO, CODIGO_NE, [NOW], [USER], PLATAFORMA_VERSION) values(@camp1 + CAST((Select IsNull(Count(DOCUMENT),0) + 1 from [cr_table11] Where COMPANY = @camp1) AS VARCHAR), @camp3, @camp5, '" & codempresa & "', @camp7, '" & Activador & "', @camp6, GETDATE(), @camp8, @camp9) exec [spProcedimiento21] '" & codempresa & "','5',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & Me.TB_1.Text

                ' Sinc_server001 receives the same '5' code as the stored procedure whenever Swb
                ' is not "001".
                If Swb <> "001" Then
                    Sinc_server001(codempresa, "", "5")
                End If

            ElseIf modific = "SI" Then

                ' The update is keyed on the trimmed TB_1 and stamps USER_MODIFY, P_VERS_MODIF and
                ' FECHA_MODIFIC. The batch again runs spProcedimiento21 with '5'.
                Sql.CommandText = "Update cr_table11 Set DESCR = @camp3, TIPO = @camp5, OBSERV = @camp7, ACTIVO = '" & Activador & "', CODIGO_NE = @camp6, USER_MODIFY = @camp8, P_VERS_MODIF = @camp9, FECHA_MODIFIC = GETDATE()  WHERE DOCUMENT = @camp15 exec [spProcedimiento21] '" & codempresa & "','5',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & Me.TB_1.Text

                If Swb <> "001" Then
                    Sinc_server001(codempresa, "", "5")
                End If
            End If

            MsgBox(mensajefin, vbInformation + vbOKOnly, "GARVIRO®")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
L0:
        ' No transaction is opened in this routine, so cleanup only resets parameters, the reader
        ' and the connection.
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
    ''' Saves a bank in cr_table15 under the key codempresa &amp; TB_1, with both the existence
    ''' check and the insert using TB_1 as typed.
    ''' </summary>
    Private Sub savBanco()
        On Error GoTo L0

        If TB_1.Text = "" Then
            MsgBox(aviso9 & " " & rLb_1.Text & " " & aviso10, MsgBoxStyle.Critical)
            Me.TB_1.Focus()
            Exit Sub
        End If

        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        ' The SI/NO rule applies only while CB_30 is visible. Under Option Compare Text "si" also
        ' passes.
        If CB_30.Text <> "SI" And CB_30.Text <> "NO" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        If validacionSQL(Me.TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.TB_10.Text, av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(Me.TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If


        conexionppal()
        Sql.CommandText = "Select DOCUMENT from cr_table15 Where DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = (codempresa & TB_1.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation + vbOKOnly, "GARVIRO®")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' Anything other than "NO", including empty text from a hidden CB_30, makes the bank
        ' active ("1").
        If CB_30.Text = "NO" Then
            Activador = "0"
        Else
            Activador = "1"
        End If

        Mensaje = aviso14
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2    ' Define botones.
        Título = aviso13   ' Define título.
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then
            ' Description and observation are stored as typed, without Trim, unlike the account
            ' save.
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = (Me.TB_14.Text)
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = (Me.TB_10.Text)
            Sql.Parameters.Add("@camp15", SqlDbType.VarChar).Value = (codempresa & TB_1.Text)

            If modific = "NO" Then
                ' The insert and spProcedimiento21 with code '4' run as one batch through
                ' ExecuteReader.
                Sql.CommandText = "insert into cr_table15 (DOCUMENT, DESCR, COMPANY, OBSERV, ACTIVO) values(@camp15, @camp3, '" & codempresa & "', @camp7, '" & Activador & "') exec [spProcedimiento21] '" & codempresa & "','4',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso20 & Me.TB_1.Text

                ' Synchronisation uses code "4", matching the stored procedure call for banks.
                If Swb <> "001" Then
                    Sinc_server001(codempresa, "", "4")
                End If
            ElseIf modific = "SI" Then
                ' The update rewrites only DESCR, OBSERV and ACTIVO, then runs the same '4'
                ' procedure.
                Sql.CommandText = "Update cr_table15 Set  DESCR = @camp3, OBSERV = @camp7, ACTIVO = '" & Activador & "' WHERE DOCUMENT = @camp15 exec [spProcedimiento21] '" & codempresa & "','4',''"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                mensajefin = aviso19 & Me.TB_1.Text

                If Swb <> "001" Then
                    Sinc_server001(codempresa, "", "4")
                End If
            End If

            MsgBox(mensajefin, MsgBoxStyle.Information + vbOKOnly, "GARVIRO®")
            limpiar()
        End If
        datConnection.Close()
        Exit Sub
L0:
        ' Resets the shared parameters, closes any open reader and closes the connection so the
        ' next save starts from a clean state.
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
