' Saves a payment document from the form: a header row in cr_table19 and one row per list line in
' cr_table19det. sav_Pago validates the inputs, checks whether the number in TextBox52 already
' exists, asks for confirmation, then either inserts a new header or, with the right permission
' and modificando set to "S", updates the header and replaces its detail rows. All queries share
' the form's Sql command, datConnection and recSet reader, so each step clears parameters and
' closes the reader before the next one. Option Compare Text makes string comparisons here
' case-insensitive, so "si" passes duplicado = "SI".
Option Compare Text

Imports textboxAutoExplicativoVB
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports DataTable = System.Data.DataTable
Imports generaxml_data

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form


    Private Sub sav_Pago()
        Try

            ' duplicado is read right after this call, so the call has to come first.
            verduplicado()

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

            ' CB_30 is required only while it is visible; a hidden, empty combo passes.
            If CB_30.Text = "" And CB_30.Visible = True Then
                MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
                CB_30.Focus()
                Exit Sub
            End If

            ' The message and the focus use the _14 controls, not Lb_15 itself.
            If Lb_15.Text = "" And Lb_15.Visible = True Then
                MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
                TB_14.Focus()
                Exit Sub
            End If

            ' A True result from validacionSQL rejects the field. Focus moves to that field and
            ' nothing is saved.
            If validacionSQL(Trim(TB_10.Text), av_154) = True Then
                TB_10.Focus()
                Exit Sub
            End If

            If validacionSQL(CB_30.Text, av_154) = True Then
                CB_30.Focus()
                Exit Sub
            End If

            If validacionSQL(TextBox52.Text, av_154) = True Then
                TextBox52.Focus()
                Exit Sub
            End If

            conexionppal()

            ' Finds whether a header with this DOC_COMP already exists for the company, which
            ' picks insert versus update further down.
            Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOC_COMP = @camp2 AND COMPANY = @emp"
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader

            ' The command object is reused for every query, so parameters must be cleared before
            ' the next Add of the same name.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                modific = "SI"
                MsgBox(aviso15, vbExclamation, "CysaRio")
            Else
                modific = "NO"
            End If
            recSet.Close()

            ' vbDefaultButton2 makes No the default answer, so pressing Enter does not save.
            Estilo = vbQuestion + vbYesNo + vbDefaultButton2
            If rChB_1.Checked = True Then
                Mensaje = aviso14 & aviso35
            Else
                Mensaje = aviso14 & aviso36
            End If

            Título = aviso13

            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = vbYes Then

                ' The caption is overwritten with progress text below and restored from titulo
                ' when the method ends.
                titulo = Me.Text

                Me.Cursor = Cursors.WaitCursor

                Text = ".......RUN QUERY CONSEC......"
                Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = @emp"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                ' IsNull(Max,0) gives 0 when the company has no headers, so the first document
                ' gets 1. A maximum of 57 gives 58.
                consec = recSet.Item(0) + 1
                recSet.Close()

                If modific = "NO" Then

                    Text = ".......INSERTING DATA TABLA19......"
                    ' OUTPUT INSERTED.DOCUMENT returns the generated key as a one-row result,
                    ' which is read next into consec_id.
                    Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, TIP_COMP, USUARIO, PLATAFORMA_VERSION) OUTPUT INSERTED.DOCUMENT values(@cons, @emp, @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3, @tip, @usu, @camp4)"
                    Sql.Parameters.Add("@cons", SqlDbType.VarChar).Value = consec
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                    Sql.Parameters.Add("@tip", SqlDbType.VarChar).Value = Lb_15.Text
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario & ""
                    ' Takes the last 8 characters of av_40. With length 20, Mid starts at 13 and
                    ' returns characters 13 to 20. av_40 needs at least 8 characters, or Mid
                    ' raises an error that the Catch reports.
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    consec_id = recSet.Item(0)
                    recSet.Close()

                    Text = ".......CONSULTING CONSEC......"
                    ' The header's DOCUMENT is the one returned by its own insert, and the
                    ' detail lines below are keyed to it.
                    Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table19] Where COMPANY = @emp AND DOCUMENT = @doc"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Read()
                    consec_id = recSet.Item(0)
                    recSet.Close()

                    ' Columns map as SubItems 1 to COMPRA, 2 to 6 to VR_1 to VR_5, and 7 to TIPO.
                    ' CDbl follows the current culture. Non-numeric text raises an error. Each
                    ' insert runs on its own, so rows written before the failing line remain.
                    For fila As Integer = 1 To rLbx_2.Items.Count

                        c1 = rLbx_2.Items(fila - 1).SubItems(1).Text
                        val1 = CDbl(rLbx_2.Items(fila - 1).SubItems(2).Text)
                        val2 = CDbl(rLbx_2.Items(fila - 1).SubItems(3).Text)
                        val3 = CDbl(rLbx_2.Items(fila - 1).SubItems(4).Text)
                        val4 = CDbl(rLbx_2.Items(fila - 1).SubItems(5).Text)
                        val5 = CDbl(rLbx_2.Items(fila - 1).SubItems(6).Text)
                        c3 = rLbx_2.Items(fila - 1).SubItems(7).Text

                        Text = ".......INSERTING DATA TABLA19DET......"
                        Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO) values(@doc, @emp, @c1, @v1, @v2, @v3, @v4, @v5, @c3)"
                        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                        Sql.Parameters.Add("@c1", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@v1", SqlDbType.Float).Value = val1
                        Sql.Parameters.Add("@v2", SqlDbType.Float).Value = val2
                        Sql.Parameters.Add("@v3", SqlDbType.Float).Value = val3
                        Sql.Parameters.Add("@v4", SqlDbType.Float).Value = val4
                        Sql.Parameters.Add("@v5", SqlDbType.Float).Value = val5
                        Sql.Parameters.Add("@c3", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        ' ExecuteReader runs the insert. The reader is closed at once because an
                        ' open reader blocks further commands on the connection.
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next

                    ' Reports consec, the new DOC_COMP, not the internal DOCUMENT key.
                    mensajefin = aviso20 & consec.ToString
                    Mensaje = aviso27
                    Estilo = vbQuestion + vbYesNo + vbDefaultButton2
                    Título = "PRINT"
                    Respuesta = MsgBox(Mensaje, Estilo, Título)

                    If Respuesta = vbYes Then
                        ' imp runs only on Yes, before the connection is closed.
                        imp()
                    End If

                    datConnection.Close()
                    ' Bumps consec past the number just used.
                    consec = consec + 1
                Else

                    ' Changing an existing document requires "11S" somewhere in permisos. InStr
                    ' returns 0 when it is absent, and nothing is written.
                    If InStr(1, permisos, "11S", CompareMethod.Text) = 0 Then
                        mensajefin = av_100

                    ElseIf modific = "SI" And modificando = "" Then
                        mensajefin = av_335

                    ElseIf modific = "SI" And modificando = "S" Then

                        Text = ".......UPDATING DATA TABLE19......"
                        ' Matches on DOC_COMP and company. It records the editing user in [USER
                        ' MODIFIC] and leaves USUARIO as first saved.
                        Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3, TIP_COMP = @tip, [USER MODIFIC] = @usu, P_VERS_MODIF = @camp4 WHERE DOC_COMP = @camp2 AND COMPANY = @emp"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                        Sql.Parameters.Add("@tip", SqlDbType.VarChar).Value = Lb_15.Text
                        Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario & ""
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        ' Detail lines are replaced wholesale: delete all, then reinsert the list.
                        ' consec_id is not assigned anywhere on this branch; the delete and
                        ' inserts use whatever value the form holds.
                        Sql.CommandText = "Delete from [cr_table19det] where DOCUMENT = @doc AND COMPANY = @emp"
                        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                        For fila As Integer = 1 To rLbx_2.Items.Count

                            c1 = rLbx_2.Items(fila - 1).SubItems(1).Text
                            val1 = CDbl(rLbx_2.Items(fila - 1).SubItems(2).Text)
                            val2 = CDbl(rLbx_2.Items(fila - 1).SubItems(3).Text)
                            val3 = CDbl(rLbx_2.Items(fila - 1).SubItems(4).Text)
                            val4 = CDbl(rLbx_2.Items(fila - 1).SubItems(5).Text)
                            val5 = CDbl(rLbx_2.Items(fila - 1).SubItems(6).Text)
                            c3 = rLbx_2.Items(fila - 1).SubItems(7).Text

                            Text = ".......INSERTING DATA TABLA19DET......"
                            Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5, TIPO) values(@doc, @emp, @c1, @v1, @v2, @v3, @v4, @v5, @c3)"
                            Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa & ""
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
                        datConnection.Close()
                        ' Reports the DOC_COMP typed in TextBox52.
                        mensajefin = aviso19 & TextBox52.Text
                        Text = titulo

                    End If
                End If

                ' Shown for every confirmed path, including the refused modification branches.
                System.Windows.Forms.MessageBox.Show(mensajefin, "CysaRio", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                ' limpiar follows every Yes answer, whether or not rows were written.
                limpiar()

            End If

            ' The No answer and the refusal branches reach here without closing the connection, so
            ' it is closed only if still open.
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        Catch ex As Exception

            ' Clearing parameters and closing the reader leaves the shared command and connection
            ' usable for the next save. Otherwise a leftover parameter or open reader would make
            ' later queries fail.
            Sql.Parameters.Clear()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            Sql.Parameters.Clear()
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then datConnection.Close()
            ' Err.Description carries the same text as ex.Message here.
            MsgBox("error " & Err.Description)
        End Try
    End Sub

End Class
