' Saves the purchase shown on the form as a type 'C' document in cr_table16. It validates the
' form, checks whether the number in TextBox52 already exists, and asks the user to confirm. A new
' document is inserted through spProcedimiento53. An existing one is updated through
' spProcedimiento123_TEMP, and its detail rows are then rewritten. The shared Sql command,
' datConnection and recSet are reused for every query, so parameters are cleared and the reader is
' closed after each call. A failure sets error_al_grabar, and this changes what the next save
' attempt does. With Option Compare Text, the "SI", "S" and "NO" string tests in this file ignore
' case.
Option Compare Text

Imports System.Data
Imports System.Data.SqlClient

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs three stages in order: field validation, which exits at the first failing check; a
    ''' lookup that picks insert or update; and, only after a Yes confirmation, the save itself and
    ''' the result dialogs.
    ''' </summary>
    Private Sub sav_Compra_Optimizado()
        ' Any runtime error jumps to fallo, which restores the UI, closes the reader and
        ' connection, and sets error_al_grabar.
        On Error GoTo fallo
        Dim cant As Integer
        Dim i As Integer
        ' Runs before any check, so the duplicado and item_duplicado values tested further down
        ' are read after this call.
        verduplicado()
        ' Each required-field check applies only while the control is visible, so hidden fields
        ' count as optional. The message is aviso9, the field's label text and aviso10.
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 + " " + rLb_31.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        ' CB_30 becomes required only when a visible CB_31 holds 0; the text is compared as a
        ' number here.
        If CB_31.Visible = True AndAlso CB_31.Text = 0 Then
            If CB_30.Text = "" And CB_30.Visible = True Then
                MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
                CB_30.Focus()
                Exit Sub
            End If
        End If
        ' A purchase with no line items is refused.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106 & item_duplicado, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 + " " + rLb_12.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_40.Text = "" And TB_40.Visible = True Then
            MsgBox(aviso9 + " " + rLb_40.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_40.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(aviso9 + " " + rLb_1.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_5.Text = "" And TB_5.Visible = True Then
            MsgBox(aviso9 + " " + rLb_5.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        End If
        ' Both valtotal and pagtotal must be non-zero before anything is written.
        If valtotal = 0 Then
            MsgBox(av_224, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If pagtotal = 0 Then
            MsgBox(av_224, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Each text that is later sent to the database goes through validacionSQL. A True result
        ' stops the save and moves focus to that field.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_40.Text, av_154) = True Then
            TB_40.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_5.Text, av_154) = True Then
            TB_5.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        ' A payment date earlier than the fixed cutoff is refused.
        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If
        ' malo_m marks a failed outcome with "S"; it decides which icon the final message uses.
        malo_m = ""
        conexionppal()
        ' Any row found for TextBox52's number for this company and type 'C' sets modific to "SI",
        ' which means update; no row sets "NO", which means insert.
        Sql.CommandText = "Select DOCUMENT from [cr_table16] Where DOC_COMP = @camp1 AND COMPANY = @emp and tipo = 'C'"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after each execute, so the next query on the shared command
        ' starts with only its own parameters.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        ' A hidden Lb_34 forces rte_iva to 0 for the procedure calls below.
        If Lb_34.Visible = False Then
            rte_iva = 0
        End If
        recSet.Close()

        ' Yes/No buttons with a question icon, and No as the default button, so pressing Enter
        ' declines. Estilo is used again for the final prompt.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2    ' Define estilo del mensaje.
        Mensaje = aviso14           ' Define el mensaje.
        Título = aviso13        ' Define el título    .

        Respuesta = MsgBox(Mensaje, Estilo, Título)     ' Muestra el mensaje.
        ' On No, nothing is saved; only the connection is closed below.
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' IsNull turns an empty table into 0. For example, a highest DOC_COMP of 57 gives
            ' consec 58, and no rows gives 1. When updating, consec keeps TextBox52's number
            ' instead.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table16] Where COMPANY = @emp and tipo = 'C'"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            If modific = "SI" Then
                consec = TextBox52.Text
            Else
                consec = recSet(0) + 1
            End If

            recSet.Close()
            calcpaque()
            ' Four outcomes: insert when modific is "NO"; a permission error without "33S" in
            ' permisos; a message only when modificando is empty; the update when modificando is
            ' "S".
            If modific = "NO" Then
                ' After a failed attempt, spProcedimiento183 is called instead of inserting. Its
                ' first column decides whether the form is cleared ("3"), and its second is the
                ' message shown. The flag is reset and the method always exits here.
                If error_al_grabar = "S" Then
                    Sql.CommandText = "exec [spProcedimiento183] @emp, @camp2, " & valtotal.ToString & "," & rLbx_2.Items.Count.ToString & ", 'C', @prov, '1'"

                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    Dim rta_funcion As String = recSet(0)
                    mensajefin = recSet(1)
                    recSet.Close()
                    datConnection.Close()
                    error_al_grabar = "N"
                    Me.Cursor = Cursors.Default
                    Me.Text = titulo
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If rta_funcion = "3" Then
                        limpiar()
                    End If
                    Exit Sub
                End If
                ' An empty TB_1 or TB_5 is read as 0.
                If TB_1.Text = "" Then
                    val3 = 0
                Else
                    val3 = CDbl(TB_1.Text)
                End If
                If TB_5.Text = "" Then
                    val1 = 0
                Else
                    val1 = CDbl(TB_5.Text)
                End If

                ' Builds CampFinal from list columns 1, 3 and 4 as
                ' "1~product¬qty¬price¬c2¬2~product¬…¬3~" followed by "¤¤" and the item count. For
                ' example, two items give "1~A¬2¬10¬0¬2~B¬1¬5¬0¬3~¤¤2".
                cant = rLbx_2.Items.Count
                i = 1
                While i <= cant
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                    ' Below 1000, TB_1 is not spread over items. Otherwise each item gets TB_1 ×
                    ' price / Lb_15; for example, 2000 × 50 / 200 gives 500.
                    If TB_1.Text < 1000 Then
                        c2 = 0
                    Else
                        c2 = CDbl(TB_1.Text) * val5 / CDbl(Lb_15.Text)
                    End If
                    If i = 1 Then
                        CampFinal = i.ToString + "~" + c1.ToString + "¬" + val4.ToString + "¬" + val5.ToString + "¬" + c2.ToString() + "¬" + (i + 1).ToString + "~"
                    Else
                        CampFinal = CampFinal + c1.ToString() + "¬" + val4.ToString + "¬" + val5.ToString + "¬" + c2.ToString() + "¬" + (i + 1).ToString + "~"
                    End If
                    i = i + 1
                End While
                CampFinal = CampFinal + "¤¤" + rLbx_2.Items.Count.ToString

                ' The numbers are written with the invariant culture, so they always use a dot as
                ' the decimal separator, and the date uses yyyy/MM/dd.
                Sql.CommandText = "exec [spProcedimiento53] @emp,@camp3, '0',@prov,@camp5,@camp6,@camp1," & Convert.ToString(valtotal, System.Globalization.CultureInfo.InvariantCulture) & ",@camp2, " & Convert.ToString(porc_iva, System.Globalization.CultureInfo.InvariantCulture) & ", @usu, @campfin," & Convert.ToString(rte_fte, System.Globalization.CultureInfo.InvariantCulture) & ", " & Convert.ToString(rte_iva, System.Globalization.CultureInfo.InvariantCulture) & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp17, @camp18"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_40.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                ' "W_" is followed by the last eight characters of av_40. For a 10-character
                ' av_40, Mid starts at position 3 and takes characters 3 to 10.
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@campfin", SqlDbType.VarChar).Value = CampFinal
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' consec_id is set to the highest DOCUMENT of this company and type that belongs
                ' to the current user, read right after the insert.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table16] Where COMPANY = @emp and tipo = 'C' and USUARIO = @usu"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()

                consec_id = recSet(0)
                recSet.Close()

                ' The confirmation shows consec, the number computed before the insert, not
                ' consec_id.
                mensajefin = aviso20 + consec.ToString

                ' Printing through imp happens only if the user answers Yes.
                Mensaje = aviso27           ' Define el mensaje.
                Estilo = vbYesNo Or vbQuestion Or vbDefaultButton2            ' Define estilo del mensaje.
                Título = "PRINT"        ' Define el título.
                Respuesta = MsgBox(Mensaje, Estilo, Título)     ' Muestra el mensaje.
                If Respuesta = vbYes Then
                    imp()
                End If

                datConnection.Close()

            ElseIf InStr(1, permisos, "33S") = 0 Then
                mensajefin = av_100
                malo_m = "S"
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then

                ' An empty TB_5 becomes "0" before the update.
                If TB_5.Text = "" Then
                    TB_5.Text = 0
                End If

                Me.Text = ".......UPDATING DATA TABLE16......"
                If TB_1.Text = "" Then
                    val3 = 0
                Else
                    val3 = CDbl(TB_1.Text)
                End If

                ' Here pagtotal, porc_iva, val3, rte_fte and rte_iva are written with plain
                ' ToString, which follows the current culture's number format.
                Sql.CommandText = "exec [spProcedimiento123_TEMP] @camp7, @emp, " & pagtotal.ToString & ", " & porc_iva.ToString & ", " & val3.ToString & ", @usu, @camp6, @camp1, @camp5, " & rte_fte.ToString & ", " & rte_iva.ToString & ", @prov, '" & Format(fecha_pago, "yyyy/MM/dd") & "', 'C', 'compra', @camp2, @camp17, @camp18"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_40.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@prov", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()

                ' "S" in the first column means the header update was accepted; any other value is
                ' appended to av_232 and reported as a failure.
                Dim rta As String = recSet(0).ToString
                recSet.Close()
                If rta = "S" Then
                    malo_m = ""
                    ' All detail rows of consec_id are deleted and then inserted again from the
                    ' list. consec_id is not assigned in this branch, so it holds whatever value
                    ' earlier code left in it.
                    Sql.CommandText = "Delete from [cr_table16det] where DOCUMENT = @doc AND COMPANY = @emp"
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    cant = rLbx_2.Items.Count
                    i = 1
                    While i <= cant
                        c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                        ' VALOR3 is val3 × price / Lb_15, rounded to two decimals without group
                        ' separators, and with no 1000 threshold. For example, 1000 × 30 / 120
                        ' gives 250.00.
                        val9 = FormatNumber(val3 * val5 / CDbl(Lb_15.Text), 2, , , TriState.False)
                        Me.Text = ".......INSERTING DATA TABLA16DET......"
                        Sql.CommandText = "insert into [cr_table16det] (DOCUMENT, COMPANY, PTO, CANT, PRECIO, VALOR3) values(@doc, @emp, @pto, " & val4.ToString & ", " & val5.ToString & ", " & val9.ToString & ")"
                        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = c1

                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()
                        i = i + 1
                    End While
                    ' Removes cr_table16det2 rows for this DOC_COMP whose product no longer
                    ' appears in the rewritten cr_table16det, so the two tables list the same
                    ' products.
                    Sql.CommandText = "DELETE C16 from CR_table16det2  C16 WHERE C16.PTO NOT IN " + vbNewLine +
                            "                        (SELECT B16.PTO FROM CR_table16det B16,CR_table16 A16 WHERE A16.DOCUMENT = B16.DOCUMENT AND " + vbNewLine +
                            "                        A16.COMPANY =  @emp AND A16.DOC_COMP = C16.DOC_COMP) AND C16.DOC_COMP = @camp1 AND C16.COMPANY =  @emp"

                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    datConnection.Close()
                    mensajefin = aviso19 + TextBox52.Text
                Else
                    malo_m = "S"
                    mensajefin = av_232 + rta
                End If
            End If

            ' A failed outcome shows only the error. A success shows the message and then asks
            ' whether to keep the document loaded.
            If malo_m = "S" Then
                MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else
                MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Mensaje = av_152           ' Define el mensaje.
                Título = av_153        ' Define el título.
                ' Estilo still holds the Yes/No, question icon and default-No setting from the
                ' confirmation prompt.
                Respuesta = MsgBox(mensajefin + "..." + Mensaje, Estilo, Título)     ' Muestra el mensaje.

                If Respuesta = vbYes Then ' El usuario escogió Yes.
                    ' On Yes, TextBox52 shows from_detalles when it is non-zero, and from_detalles
                    ' is then reset to 0; otherwise it shows consec. On No, limpiar clears the
                    ' form.
                    If from_detalles <> 0 Then
                        TextBox52.Text = from_detalles
                        from_detalles = 0
                    Else
                        TextBox52.Text = consec

                    End If
                Else ' El usuario escogió No.
                    limpiar()

                End If
            End If

            ' Restores the progress bar, cursor and caption once any branch finishes.
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' Covers the paths that leave the connection open, such as declining the confirmation or
        ' the message-only branches.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Exit Sub

' The error path undoes UI and connection state so the form stays usable.
fallo:

        Me.Cursor = Cursors.Default

        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        'Aqui mostramos el error cuando algo no funciona
        MsgBox("error" & " " & Err.Description)
        ' The next save attempt will call spProcedimiento183 instead of inserting again.
        error_al_grabar = "S"
    End Sub
End Class
