' Handles deletion and field-exit checks for a form whose behaviour depends on the shared mode
' string nameform. anular picks a table or a check key for the current mode and asks for
' confirmation. It then deletes either directly or after a stored procedure reports whether
' removal is allowed, may call Sinc_server001 with a code for that mode, and resets the form
' through limpiar. The Leave handlers check that a box holds a number or date, reformat it, and
' copy the value into shared fields such as numero1, numero2 and fecha_vigencia, which later
' handlers read. Option Compare Text makes every string comparison here case-insensitive,
' including the mode checks and the "N" test.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the record shown for the current mode. Every exit taken before a confirmation dialog
    ''' leaves the database untouched. A runtime error at any step jumps to Lbl_Err, which clears
    ''' the shared command's parameters and closes the shared reader and connection.
    ''' </summary>
    Private Sub anular()
        On Error GoTo Lbl_Err
        Dim campo1 As String = ""
        Dim campo2 As String = ""
        ' In PRESUP mode the check stops only when both the number and the prefix label are empty;
        ' either one alone is enough to continue.
        If TB_2.Text = "" And Lb_21.Text = "" And nameform = "PRESUP" Then
            MsgBox(aviso17, MsgBoxStyle.Critical, " CalvaTo")
            Exit Sub
        End If
        ' This check runs in every mode, not just PRESUP. A True result from validacionSQL on the
        ' trimmed number stops the delete and returns focus to TB_2.
        If validacionSQL(Trim(TB_2.Text), av_154) = True Then
            TB_2.Focus()
            Exit Sub
        End If
        If nameform = "CONSECUTIVO" Then
            ' Only the consecutive type currently loaded into tipoConse may be deleted, and one
            ' flagged as defecto is refused before any dialog appears.
            If tipoConse <> TB_5.Text Then
                MsgBox(av_177, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            If defecto = True Then
                MsgBox(av_178, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            Mensaje = av_81
            ' "No" is the default, so a stray Enter does not delete.
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Título = av_175
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = MsgBoxResult.Yes Then
                tabla = "[cr_table30]"
                conexionppal()
                ' The delete is scoped by both TIP_CONS and COMPANY, so the same type under
                ' another company is not affected.
                Sql.CommandText = "Delete from " & tabla & " WHERE [TIP_CONS] = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Sql is a shared command object, so its parameters are cleared right after
                ' execution; otherwise they would pile up on the next query that reuses it.
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                MsgBox(TB_5.Text & ": " & av_174, MsgBoxStyle.Information, "CalvaTo")
                rLbx_2.Items.Clear()
                bandera = False
                ' Synchronisation is skipped when Swb is "001"; code "6" is the code used for this
                ' mode.
                If Swb <> "001" Then
                    Sinc_server001(codempresa, usuario, "6")
                End If
                combnovedad()
                limpiar()
            End If
            Exit Sub
        End If

        ' PRESUP sets a table for a direct delete. The other modes build a check key: a two-letter
        ' type in campo1 and a company-prefixed code in campo2. For codempresa "01" and TB_1
        ' "500", USUARIOS gives "01_500", while NOVEDAD and CUENTA give "01500". Any other mode
        ' leaves campo1 empty, and confirming then does nothing.
        If nameform = "PRESUP" Then
            tabla = "[cr_table13]"
        ElseIf nameform = "USUARIOS" Then
            tabla = "[cr_table2]"
            campo1 = "Cl"
            campo2 = codempresa & "_" & TB_1.Text
        ElseIf nameform = "NOVEDAD" Then
            tabla = "[cr_table5]"
            campo1 = "Pr"
            campo2 = codempresa & TB_1.Text
        ElseIf nameform = "CUENTA" Then
            campo1 = "Cu"
            campo2 = codempresa & TB_1.Text
        End If
        Mensaje = aviso34
        ' The same style as above, with "No" as the default button.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'botones y estilo del MsgBox
        Título = aviso23
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then    ' Si fue que Sí.
            If nameform = "PRESUP" Then
                conexionppal()
                Sql.CommandText = "Delete from " & tabla & " WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
                ' The DOCUMENT key is the company code, then the prefix label, then the trimmed
                ' number. For example, "01", "FV" and "123" give "01FV123".
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                MsgBox(aviso33 & " " & Lb_21.Text & Trim(TB_2.Text), MsgBoxStyle.Information, "CalvaTo")
                Call limpiar()
            ElseIf nameform = "USUARIOS" Or nameform = "NOVEDAD" Or nameform = "CUENTA" Then
                conexionppal()
                ' This branch issues no DELETE of its own. It reads the first column of the
                ' procedure's first row, where "N" blocks the action. If no row comes back, the
                ' success message is still shown, but no sync call is made.
                Sql.CommandText = "EXEC [spProcedimiento11] @camp1, @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = campo1
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = campo2
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    ' Because of Option Compare Text, a lower-case "n" also counts as a refusal.
                    If recSet(0) = "N" Then
                        MsgBox("NO SE PUEDE ELIMINAR")
                        TB_14.Focus()
                        recSet.Close()
                        datConnection.Close()
                        Exit Sub
                    Else
                        If Swb <> "001" Then
                            ' The sync code follows campo1: Cu sends 5, Cl sends 2 and Pr sends 3.
                            ' This is reached only when a row came back and its value was not "N".
                            If campo1 = "Cu" Then
                                Sinc_server001(codempresa, usuario, "5")
                            ElseIf campo1 = "Ba" Then
                                Sinc_server001(codempresa, usuario, "4")
                            ElseIf campo1 = "Cl" Then
                                Sinc_server001(codempresa, usuario, "2")
                            ElseIf campo1 = "Pr" Then
                                Sinc_server001(codempresa, usuario, "3")
                            End If
                        End If
                    End If
                End If
                recSet.Close()
                datConnection.Close()
                MsgBox(aviso33 & " " & Lb_21.Text & Trim(TB_2.Text), MsgBoxStyle.Information, "CalvaTo")
                Call limpiar()
            End If
        End If
        Exit Sub
' The cleanup checks whether the reader and connection are still open before closing them, so it
' works whichever step raised the error.
Lbl_Err:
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
    ''' In CONSECUTIVO mode a non-numeric entry is cleared and focus is pulled back to the box. An
    ''' empty box is accepted.
    ''' </summary>
    Private Sub TB_1_Leave(sender As Object, e As EventArgs) Handles TB_1.Leave
        If nameform = "CONSECUTIVO" AndAlso TB_1.Text <> "" Then
            If IsNumeric(TB_1.Text) = False Then
                MessageBox.Show(av_111)
                TB_1.Text = ""
                TB_1.Focus()
            End If
        End If
    End Sub

    Private Sub TB_2_Leave(sender As Object, e As EventArgs) Handles TB_2.Leave
        If nameform = "CONSECUTIVO" AndAlso TB_2.Text <> "" Then
            If IsNumeric(Trim(TB_2.Text)) = False Then
                MessageBox.Show(av_111)
                TB_2.Text = ""
                TB_2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In CONSECUTIVO mode this only checks that the entry is a number. In PROVEEDOR mode, leaving
    ''' the box adds or edits an expense row in rLbx_2.
    ''' </summary>
    Private Sub TB_6_Leave(sender As Object, e As EventArgs) Handles TB_6.Leave
        If nameform = "CONSECUTIVO" AndAlso TB_6.Text <> "" Then
            If IsNumeric(TB_6.Text) = False Then
                MessageBox.Show(av_111)
                TB_6.Text = ""
                TB_6.Focus()
            End If
        ElseIf nameform = "PROVEEDOR" AndAlso TB_6.Text <> "" Then
            ' numero1 holds the entered value, and numero2 is the base set by TB_9_Leave. A zero
            ' base stops here and leaves the formatted text in TB_6 with no row changed.
            If IsNumeric(TB_6.Text) = True Then
                numero1 = TB_6.Text
                TB_6.Text = FormatNumber(numero1, 2)
                If numero2 = 0 Then
                    MessageBox.Show(av_385, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' A row is written only when an expense account is pending in code_cuenta_gasto
                ' and the value is nonzero. An empty indexlistv means add; otherwise the selected
                ' row is edited.
                If code_cuenta_gasto <> "" And numero1 <> 0 Then
                    If indexlistv = "" Then
                        ' The columns are: row number, account, type, TB_37 text, observation,
                        ' entered value, a fixed 1.00, and the computed amount. calcpaque reads
                        ' the last of these at index 7.
                        Dim x_2 As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                        x_2.SubItems.Add(code_cuenta_gasto)
                        x_2.SubItems.Add(tipo_gasto)
                        x_2.SubItems.Add(TB_37.Text)
                        x_2.SubItems.Add(observ_gasto)
                        x_2.SubItems.Add(FormatNumber(numero1, 2))
                        x_2.SubItems.Add(FormatNumber(1, 2))
                        ' For type "R" the amount is a negative percentage of the base. For other
                        ' types, a value over 100 is taken as a flat amount, and anything else is
                        ' a percentage. With a base of 1000 and 10 entered, "R" gives -100 and
                        ' other types give 100; entering 250 with a non-R type gives 250.
                        If tipo_gasto = "R" Then
                            numero3 = numero2 * (numero1 / 100) * -1
                        Else
                            If numero1 > 100 Then
                                numero3 = numero1
                            Else
                                numero3 = numero2 * (numero1 / 100)
                            End If
                        End If
                        x_2.SubItems.Add(FormatNumber(numero3, 2))
                        rLbx_2.Items.Add(x_2)
                        rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                        ' Clearing the pending account after a write means that leaving the box
                        ' again without choosing a new account adds nothing.
                        code_cuenta_gasto = ""
                        tipo_gasto = ""
                        observ_gasto = ""
                        TB_37.Text = ""
                        TB_6.Text = ""
                    Else
                        ' In edit mode with no selection, no row changes, but indexlistv is still
                        ' reset and the total is recomputed.
                        If rLbx_2.SelectedItems.Count > 0 Then
                            rLbx_2.SelectedItems(0).SubItems(1).Text = code_cuenta_gasto
                            rLbx_2.SelectedItems(0).SubItems(2).Text = tipo_gasto
                            rLbx_2.SelectedItems(0).SubItems(3).Text = TB_37.Text
                            rLbx_2.SelectedItems(0).SubItems(4).Text = observ_gasto
                            rLbx_2.SelectedItems(0).SubItems(5).Text = FormatNumber(numero1, 2)
                            If tipo_gasto = "R" Then
                                numero3 = numero2 * (numero1 / 100) * -1
                            Else
                                If numero1 > 100 Then
                                    numero3 = numero1
                                Else
                                    numero3 = numero2 * (numero1 / 100)
                                End If
                            End If
                            rLbx_2.SelectedItems(0).SubItems(7).Text = FormatNumber(numero3, 2)
                            code_cuenta_gasto = ""
                            tipo_gasto = ""
                            observ_gasto = ""
                            TB_37.Text = ""
                            TB_6.Text = ""
                        End If
                    End If
                    indexlistv = ""
                    calcpaque()
                    TB_37.Focus()
                End If
            Else
                MessageBox.Show(av_103)
                TB_6.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sums the amount column of every rExpense row into valtotal and shows it in Lb_52. Each
    ''' cell's text is converted implicitly, so rows of "-100.00" and "250.00" give 150.00. A cell
    ''' that cannot convert jumps to the error handler.
    ''' </summary>
    Private Sub calcpaque()
        On Error GoTo Lbl_Err
        valtotal = 0
        If nameform = "PROVEEDOR" Then
            ' The loop counts from 1 and indexes with i - 1, so an empty list gives a total of
            ' 0.00.
            For i As Integer = 1 To rLbx_2.Items.Count
                valtotal += rLbx_2.Items(i - 1).SubItems(7).Text
            Next
            Lb_52.Text = FormatNumber(valtotal, 2)
        End If
        Exit Sub
Lbl_Err:
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' This runs in every mode and writes numero1, the same field TB_6_Leave uses, so whichever box
    ''' was left last sets the value.
    ''' </summary>
    Private Sub TB_4_Leave(sender As Object, e As EventArgs) Handles TB_4.Leave
        If TB_4.Text <> "" Then
            If IsNumeric(TB_4.Text) = True Then
                numero1 = TB_4.Text
                TB_4.Text = FormatNumber(numero1, 2)
            Else
                MessageBox.Show(av_103)
                TB_4.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' In CONSECUTIVO mode the rate goes into porc_iva and is shown with two decimals. Bad input is
    ''' cleared and focus returns to the box.
    ''' </summary>
    Private Sub TB_7_Leave(sender As Object, e As EventArgs) Handles TB_7.Leave
        If nameform = "CONSECUTIVO" AndAlso TB_7.Text <> "" Then
            If IsNumeric(TB_7.Text) = True Then
                porc_iva = TB_7.Text
                TB_7.Text = FormatNumber(porc_iva, 2)
            Else
                MessageBox.Show(av_111)
                TB_7.Text = ""
                TB_7.Focus()
            End If
        End If
    End Sub

    Private Sub TB_8_Leave(sender As Object, e As EventArgs) Handles TB_8.Leave
        If nameform = "CONSECUTIVO" AndAlso TB_8.Text <> "" Then
            If IsDate(TB_8.Text) = True Then
                ' The date is rewritten as yyyy-MM-dd and then parsed again into fecha_vigencia,
                ' the same field TB_36_Leave sets.
                TB_8.Text = Format(CDate(TB_8.Text), "yyyy-MM-dd")
                fecha_vigencia = CDate(TB_8.Text)
                ' Focus goes to TB_5 when the list has more than eight columns, and to the list
                ' otherwise.
                If rLbx_2.Columns.Count > 8 Then
                    TB_5.Focus()
                Else
                    rLbx_2.Focus()
                End If
            Else
                MessageBox.Show(aviso6)
                TB_8.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Skipped in CONSECUTIVO mode. numero2 is the base that TB_6_Leave multiplies by, so it must
    ''' be entered before an expense value.
    ''' </summary>
    Private Sub TB_9_Leave(sender As Object, e As EventArgs) Handles TB_9.Leave
        If TB_9.Text <> "" And nameform <> "CONSECUTIVO" Then
            If IsNumeric(TB_9.Text) = True Then
                numero2 = TB_9.Text
                TB_9.Text = FormatNumber(numero2, 2)
            Else
                MessageBox.Show(av_103)
                TB_9.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only in NOVEDAD mode; the value is kept in numero4_IVA.
    ''' </summary>
    Private Sub TB_25_Leave(sender As Object, e As EventArgs) Handles TB_25.Leave
        If TB_25.Text <> "" And nameform = "NOVEDAD" Then
            If IsNumeric(TB_25.Text) = True Then
                numero4_IVA = TB_25.Text
                TB_25.Text = FormatNumber(numero4_IVA, 2)
            Else
                MessageBox.Show(av_103)
                TB_25.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_50_Leave(sender As Object, e As EventArgs) Handles TB_50.Leave
        If TB_50.Text <> "" Then
            If IsNumeric(TB_50.Text) = True Then
                numero4 = TB_50.Text
                TB_50.Text = FormatNumber(numero4, 2)
            Else
                MessageBox.Show(av_103)
                TB_50.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_51_Leave(sender As Object, e As EventArgs) Handles TB_51.Leave
        If TB_51.Text <> "" Then
            If IsNumeric(TB_51.Text) = True Then
                numero5 = TB_51.Text
                TB_51.Text = FormatNumber(numero5, 2)
            Else
                MessageBox.Show(av_103)
                TB_51.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' This and the next two handlers run only in USUARIOS mode, each filling its own field:
    ''' rte_fte_c, rte_iva_c and rte_ica_c.
    ''' </summary>
    Private Sub TB_43_Leave(sender As Object, e As EventArgs) Handles TB_43.Leave
        If TB_43.Text <> "" And nameform = "USUARIOS" Then
            If IsNumeric(TB_43.Text) = True Then
                rte_fte_c = TB_43.Text
                TB_43.Text = FormatNumber(rte_fte_c, 2)
            Else
                MessageBox.Show(av_103)
                TB_43.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_44_Leave(sender As Object, e As EventArgs) Handles TB_44.Leave
        If TB_44.Text <> "" And nameform = "USUARIOS" Then
            If IsNumeric(TB_44.Text) = True Then
                rte_iva_c = TB_44.Text
                TB_44.Text = FormatNumber(rte_iva_c, 2)
            Else
                MessageBox.Show(av_103)
                TB_44.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_45_Leave(sender As Object, e As EventArgs) Handles TB_45.Leave
        If TB_45.Text <> "" And nameform = "USUARIOS" Then
            If IsNumeric(TB_45.Text) = True Then
                rte_ica_c = TB_45.Text
                TB_45.Text = FormatNumber(rte_ica_c, 2)
            Else
                MessageBox.Show(av_103)
                TB_45.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' TB_35 also writes date_birthday, so the date from whichever box was left last is the one
    ''' kept.
    ''' </summary>
    Private Sub TB_12_Leave(sender As Object, e As EventArgs) Handles TB_12.Leave
        If TB_12.Text <> "" Then
            If IsDate(TB_12.Text) = True Then
                date_birthday = TB_12.Text
                TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
            Else
                MessageBox.Show(aviso6)
                TB_12.Text = ""
            End If
        End If
    End Sub

    Private Sub TB_35_Leave(sender As Object, e As EventArgs) Handles TB_35.Leave
        If TB_35.Text <> "" And nameform = "PROVEEDOR" Then
            If IsDate(TB_35.Text) = True Then
                date_birthday = TB_35.Text
                TB_35.Text = Format(date_birthday, "yyyy-MM-dd")
            Else
                MessageBox.Show(aviso6)
                TB_35.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only in PROVEEDOR mode. This overwrites the fecha_vigencia set by TB_8_Leave.
    ''' </summary>
    Private Sub TB_36_Leave(sender As Object, e As EventArgs) Handles TB_36.Leave
        If TB_36.Text <> "" And nameform = "PROVEEDOR" Then
            If IsDate(TB_36.Text) = True Then
                fecha_vigencia = TB_36.Text
                TB_36.Text = Format(fecha_vigencia, "yyyy-MM-dd")
            Else
                MessageBox.Show(aviso6)
                TB_36.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other numeric handlers, bad input here also resets numero3 to 0. TB_6_Leave
    ''' overwrites numero3 with its computed amount.
    ''' </summary>
    Private Sub TB_15_Leave(sender As Object, e As EventArgs) Handles TB_15.Leave
        If TB_15.Text <> "" Then
            If IsNumeric(TB_15.Text) = True Then
                numero3 = TB_15.Text
                TB_15.Text = FormatNumber(numero3, 2)
            Else
                MessageBox.Show(av_103)
                TB_15.Text = ""
                numero3 = 0
            End If
        End If
    End Sub

    Private Sub TB_18_Leave(sender As Object, e As EventArgs) Handles TB_18.Leave
        If TB_18.Text <> "" Then
            If IsNumeric(TB_18.Text) = True Then
                dcto_ccial = TB_18.Text
                TB_18.Text = FormatNumber(dcto_ccial, 2)
            Else
                MessageBox.Show(av_103)
                TB_18.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The stored days_payment is written back without two-decimal formatting, unlike the other
    ''' numeric boxes.
    ''' </summary>
    Private Sub TB_19_Leave(sender As Object, e As EventArgs) Handles TB_19.Leave
        If TB_19.Text <> "" Then
            If IsNumeric(TB_19.Text) = True Then
                days_payment = TB_19.Text
                TB_19.Text = days_payment
            Else
                MessageBox.Show(av_103)
                TB_19.Text = ""
            End If
        End If
    End Sub

End Class
