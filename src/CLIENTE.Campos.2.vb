' Holds the form's delete routine and the Leave handlers that check and reformat its text boxes,
' with behaviour chosen by the shared nameform mode string. anular picks a table or a
' stored-procedure code from nameform and asks for confirmation. It then runs a parameterized
' command through the shared Sql object and the datConnection opened by conexionppal, may call
' Sinc_server001, and ends with limpiar. The Leave handlers parse input into shared fields such as
' numero1, numero2 and fecha_vigencia and rewrite the box with two decimals or as yyyy-MM-dd; in
' PROVEEDOR mode TB_6 also adds or edits a row of rLbx_2, and calcpaque totals that list into
' Lb_52. Option Compare Text makes every string comparison here case-insensitive, including the
' nameform checks.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    Private Sub anular() 'anula las facturas y presupuestos

        ' Any runtime error jumps to falla, which clears the shared parameters and closes whatever
        ' is still open before showing the error text.
        On Error GoTo falla
        Dim rest As String = ""
        Dim code As String = ""

        ' Stops only when both TB_2 and Lb_21 are empty, because together they form the document
        ' key; either one filled is enough to go on.
        If TB_2.Text = "" And Lb_21.Text = "" And nameform = "PRESUP" Then
            MsgBox(aviso17, vbCritical, " CalvaTo")
            Exit Sub
        End If
        ' A True result from validacionSQL on the trimmed TB_2 ends the routine before any
        ' confirmation or query, in every mode.
        If validacionSQL(Trim(TB_2.Text), av_154) = True Then
            TB_2.Focus()
            Exit Sub
        End If
        ' In CONSECUTIVO mode a delete needs TB_5 to equal tipoConse and defecto to be False;
        ' otherwise a message is shown and nothing is deleted.
        If nameform = "CONSECUTIVO" Then
            If tipoConse <> TB_5.Text Then
                MsgBox(av_177, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            If defecto = True Then
                MsgBox(av_178, MsgBoxStyle.Information, "CalvaTo")
                Exit Sub
            End If
            Mensaje = av_81
            ' No is the default, so a stray Enter does not delete.
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Título = av_175
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then
                tabla = "[cr_table30]"
                conexionppal()
                ' The table name is a fixed literal joined into the text, while the type and
                ' company values travel as parameters; the delete runs through ExecuteReader, so
                ' the reader must be closed before the connection.
                Sql.CommandText = "Delete from " & tabla & " WHERE [TIP_CONS] = @camp1 AND COMPANY = @camp2"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Sql is shared by every query on the form, so its parameters are cleared right
                ' after execution; leaving them would carry @camp1 and @camp2 into the next
                ' command built on it.
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
                Mensaje = TB_5.Text & ": " & av_174
                Estilo = vbInformation
                Título = "CalvaTo"
                MsgBox(Mensaje, Estilo, Título)
                rLbx_2.Items.Clear()
                bandera = False
                ' The sync call runs only when Swb is not "001", and for this branch it passes
                ' "6".
                If Swb <> "001" Then Call Sinc_server001(codempresa, usuario, "6")
                Call combnovedad()
                limpiar()
            End If
        Else
            ' PRESUP deletes straight from a table, while USUARIOS, NOVEDAD and CUENTA only set a
            ' code and key for the stored procedure. With codempresa "01" and TB_1 "123", USUARIOS
            ' gives rest "01_123" and NOVEDAD or CUENTA give "01123". Any other mode still asks
            ' for confirmation but then does nothing.
            If nameform = "PRESUP" Then
                tabla = "[cr_table13]"
            ElseIf nameform = "USUARIOS" Then
                tabla = "[cr_table2]"
                code = "Cl"
                rest = codempresa & "_" & TB_1.Text
            ElseIf nameform = "NOVEDAD" Then
                tabla = "[cr_table5]"
                code = "Pr"
                rest = codempresa & TB_1.Text
            ElseIf nameform = "CUENTA" Then
                code = "Cu"
                rest = codempresa & TB_1.Text
            End If
            Mensaje = aviso34
            Estilo = vbYesNo + vbQuestion + vbDefaultButton2
            Título = aviso23
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then

                If nameform = "PRESUP" Then
                    conexionppal()
                    Sql.CommandText = "Delete from " & tabla & " WHERE DOCUMENT = @camp1 AND COMPANY = @camp2"
                    ' The DOCUMENT key is company, prefix label and trimmed number joined
                    ' together, e.g. "01" & "FA" & "77" gives "01FA77".
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    datConnection.Close()
                    Mensaje = aviso33 & " " & Lb_21.Text & Trim(TB_2.Text)
                    Estilo = vbInformation
                    Título = "CalvaTo"
                    MsgBox(Mensaje, Estilo, Título)
                    limpiar()
                Else
                    ' Only these three modes reach the procedure; each one set code and rest
                    ' above.
                    If nameform = "USUARIOS" Or nameform = "NOVEDAD" Or nameform = "CUENTA" Then
                        conexionppal()
                        Sql.CommandText = "EXEC [spProcedimiento11] @camp1, @camp2"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = code
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = rest
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        ' The first column of the first returned row decides the outcome: "N"
                        ' refuses the delete, shows a message, closes reader and connection, and
                        ' leaves before limpiar. With no rows there is no sync call, but the
                        ' success message below is still shown.
                        If recSet.HasRows Then
                            recSet.Read()
                            If recSet(0) = "N" Then
                                MsgBox("NO SE PUEDE ELIMINAR")
                                TB_14.Focus()
                                recSet.Close()
                                datConnection.Close()
                                Exit Sub
                            End If
                            ' Each code is mapped to its own sync argument: Cu to "5", Cl to "2"
                            ' and Pr to "3", and only when Swb is not "001".
                            If Swb <> "001" Then
                                If code = "Cu" Then
                                    Call Sinc_server001(codempresa, usuario, "5")
                                ElseIf code = "Ba" Then
                                    Call Sinc_server001(codempresa, usuario, "4")
                                ElseIf code = "Cl" Then
                                    Call Sinc_server001(codempresa, usuario, "2")
                                ElseIf code = "Pr" Then
                                    Call Sinc_server001(codempresa, usuario, "3")
                                End If
                            End If
                        End If
                        recSet.Close()
                        datConnection.Close()
                        ' The success text reuses Lb_21 and TB_2, the same text the PRESUP branch
                        ' shows.
                        Mensaje = aviso33 & " " & Lb_21.Text & Trim(TB_2.Text)
                        Estilo = vbInformation
                        Título = "CalvaTo"
                        MsgBox(Mensaje, Estilo, Título)
                        limpiar()
                    End If
                End If
            End If
        End If
        Exit Sub
' Cleanup checks state before closing, since the error may have happened before the reader or the
' connection was opened.
falla:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' CONSECUTIVO only: non-numeric input is cleared and focus is sent back, so the user cannot
    ''' leave with a bad value.
    ''' </summary>
    Private Sub TB_1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_1.Leave
        If nameform = "CONSECUTIVO" And TB_1.Text <> "" Then
            If IsNumeric(TB_1.Text) = False Then
                MessageBox.Show(av_111)
                TB_1.Text = ""
                TB_1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as TB_1, but the text is trimmed before the numeric test.
    ''' </summary>
    Private Sub TB_2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_2.Leave
        If nameform = "CONSECUTIVO" And TB_2.Text <> "" Then
            If IsNumeric(Trim(TB_2.Text)) = False Then
                MessageBox.Show(av_111)
                TB_2.Text = ""
                TB_2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' CONSECUTIVO only checks that the value is numeric. PROVEEDOR treats TB_6 as the amount or
    ''' percentage of an expense line and may add or edit a row in rLbx_2.
    ''' </summary>
    Private Sub TB_6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_6.Leave
        If nameform = "CONSECUTIVO" Then
            If TB_6.Text <> "" Then
                If IsNumeric(TB_6.Text) = False Then
                    MessageBox.Show(av_111)
                    TB_6.Text = ""
                    TB_6.Focus()
                    Exit Sub
                End If
            End If
        ElseIf nameform = "PROVEEDOR" Then
            If TB_6.Text = "" Then
                Exit Sub
            Else
                If IsNumeric(TB_6.Text) Then
                    ' numero1 is shared with TB_4_Leave, so leaving TB_4 overwrites the value used
                    ' here. numero2 is the base amount that TB_9_Leave sets.
                    numero1 = TB_6.Text
                    TB_6.Text = FormatNumber(numero1, 2)
                    ' With no base amount the routine stops after formatting TB_6, and no row is
                    ' added.
                    If numero2 = 0 Then
                        MessageBox.Show(av_385, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(av_103)
                    TB_6.Text = ""
                    Exit Sub
                End If
            End If
            ' A row is written only when an account code has been chosen and the amount is
            ' nonzero. An empty indexlistv means append a new row; otherwise the selected row is
            ' edited.
            If code_cuenta_gasto <> "" And numero1 <> 0 Then
                If indexlistv = "" Then
                    With rLbx_2
                        ' Columns: 0 sequence (count+1), 1 account code, 2 type, 3 TB_37 text, 4
                        ' observation, 5 entered value, 6 a fixed 1.00, 7 computed value.
                        ' calcpaque sums column 7.
                        Dim item As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                        item.SubItems.Add(code_cuenta_gasto)
                        item.SubItems.Add(tipo_gasto)
                        item.SubItems.Add(TB_37.Text)
                        item.SubItems.Add(observ_gasto)
                        item.SubItems.Add(FormatNumber(numero1, 2))
                        item.SubItems.Add(FormatNumber(1, 2))
                        ' Type "R" gives a negative percentage of the base. Other types read
                        ' values above 100 as a plain amount and values up to 100 as a percentage.
                        ' With base 1000 and 19: R gives -190.00, others 190.00; with 250 and a
                        ' type other than R, the result is 250.00.
                        If tipo_gasto = "R" Then
                            numero3 = numero2 * (numero1 / 100) * -1
                        Else
                            If numero1 > 100 Then
                                numero3 = numero1
                            Else
                                numero3 = numero2 * (numero1 / 100)
                            End If
                        End If
                        item.SubItems.Add(FormatNumber(numero3, 2))
                        rLbx_2.Items.Add(item)
                        rLbx_2.Items(rLbx_2.Items.Count() - 1).EnsureVisible()
                    End With
                    ' The picked account, type and observation are reset so the next line starts
                    ' empty.
                    code_cuenta_gasto = ""
                    tipo_gasto = ""
                    observ_gasto = ""
                    TB_37.Text = ""
                    TB_6.Text = ""

                Else
                    ' Edits columns 1 to 5 and 7 of the first selected row and leaves the sequence
                    ' and the 1.00 column as they are. With no selection nothing changes, but
                    ' indexlistv is still reset and the total recalculated.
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
                ' Clearing indexlistv returns the list to append mode for the next entry.
                indexlistv = ""
                calcpaque()
                TB_37.Focus()
            End If

        End If


    End Sub
    ''' <summary>
    ''' Recomputes the PROVEEDOR total from column 7 of every row in rLbx_2 and writes it to Lb_52.
    ''' </summary>
    Private Sub calcpaque()
        On Error GoTo fallo

        ' valtotal is reset before the mode check, so it is left at 0 in any other mode.
        valtotal = 0
        If nameform <> "PROVEEDOR" Then Exit Sub
        Dim valitems As Integer = rLbx_2.Items.Count

        For i As Integer = 1 To valitems
            ' Each cell's formatted text is converted back to a number implicitly, e.g. rows
            ' "190.00" and "-50.00" give 140.00.
            valtotal += rLbx_2.Items(i - 1).SubItems(7).Text

        Next

        Lb_52.Text = FormatNumber(valtotal, 2)


        Exit Sub
fallo:

        ' On failure only the shared reader is closed if open; Lb_52 keeps its previous text.
        If recSet.IsClosed = False Then recSet.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Runs in every mode and writes numero1, the same field TB_6 uses as its amount.
    ''' </summary>
    Private Sub TB_4_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_4.Leave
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
    'Variable Formulario Consecutivos
    Private Sub TB_7_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_7.Leave
        If nameform = "CONSECUTIVO" And TB_7.Text <> "" Then
            If IsNumeric(TB_7.Text) = True Then
                ' porc_iva keeps the parsed value; the box shows it with two decimals.
                porc_iva = TB_7.Text
                TB_7.Text = FormatNumber(porc_iva, 2)
            Else
                MessageBox.Show(av_111)
                TB_7.Text = ""
                TB_7.Focus()

            End If
        End If
    End Sub

    Private Sub TB_8_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_8.Leave
        If nameform = "CONSECUTIVO" And TB_8.Text <> "" Then
            If IsDate(TB_8.Text) = True Then
                ' CDate parses under the current culture and the box is rewritten as yyyy-MM-dd.
                ' fecha_vigencia is shared with TB_36_Leave.
                TB_8.Text = Format(CDate(TB_8.Text), "yyyy-MM-dd")
                fecha_vigencia = TB_8.Text
                ' Focus goes to TB_5 when the list has more than 8 columns and to the list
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

    Private Sub TB_9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_9.Leave
        ' Skipped in CONSECUTIVO. numero2 is the base amount for the percentage lines computed in
        ' TB_6_Leave.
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
    Private Sub TB_25_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_25.Leave
        ' NOVEDAD only; the parsed value goes to numero4_IVA.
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
    Private Sub TB_50_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_50.Leave
        ' Runs in every mode and stores the value in numero4.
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

    Private Sub TB_51_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_51.Leave
        ' Runs in every mode and stores the value in numero5.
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

    Private Sub TB_43_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_43.Leave
        ' USUARIOS only; the parsed value is stored in rte_fte_c.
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
    Private Sub TB_44_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_44.Leave
        ' USUARIOS only; the parsed value is stored in rte_iva_c.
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
    Private Sub TB_45_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_45.Leave
        ' USUARIOS only; the parsed value is stored in rte_ica_c.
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

    Private Sub TB_12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_12.Leave
        If TB_12.Text <> "" Then
            If IsDate(TB_12.Text) = True Then
                ' date_birthday is also written by TB_35_Leave, so whichever box was left last
                ' wins.
                date_birthday = TB_12.Text
                TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
            Else
                MessageBox.Show(aviso6)
                TB_12.Text = ""
            End If
        End If
    End Sub
    Private Sub TB_35_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_35.Leave
        ' PROVEEDOR only; it shares date_birthday with TB_12.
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
    Private Sub TB_36_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_36.Leave
        ' PROVEEDOR only; it shares fecha_vigencia with TB_8.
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
    ''' Unlike the other numeric handlers, invalid input here also resets numero3 to 0. TB_6_Leave
    ''' overwrites numero3 with its computed line value.
    ''' </summary>
    Private Sub TB_15_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_15.Leave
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
    Private Sub TB_18_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_18.Leave
        If TB_18.Text <> "" Then
            If IsNumeric(TB_18.Text) = True Then
                ' dcto_ccial keeps the parsed value; on invalid input it keeps its previous value
                ' and only the box is cleared.
                dcto_ccial = TB_18.Text

                TB_18.Text = FormatNumber(dcto_ccial, 2)
            Else
                MessageBox.Show(av_103)
                TB_18.Text = ""
            End If
        End If
    End Sub


End Class
