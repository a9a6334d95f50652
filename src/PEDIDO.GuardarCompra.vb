' Saves the purchase held in this form, either as a new document or as an edit of an existing one.
' It checks required fields, detail lines and totals, then asks the user to confirm. A new
' purchase gets the next number and is sent to a stored procedure as one encoded detail string. An
' existing number in TextBox52 instead updates the header and rewrites its detail rows. Every
' query shares the form-level Sql command, recSet reader and datConnection, so each step sets its
' parameters, runs, clears them and closes the reader before the next. Any error goes to handler
' p, which sets error_al_grabar so the next new save runs a recovery procedure instead.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Security.Permissions

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub sav_Compra_Optimizado()
        ' Any runtime error jumps to p, for example CDbl on non-numeric text, a failed query or a
        ' bad conversion.
        On Error GoTo p

        ' Runs before every check; duplicado and item_duplicado are tested further down, after
        ' this call.
        verduplicado()

        ' Each required-field check applies only while its control is visible, so a hidden empty
        ' field never blocks the save.
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 + " " + rLb_31.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        ' CB_31.Text is compared as a number here. An empty value has already exited above, but
        ' any other non-numeric text goes to p. CB_30 is required only when CB_31 is visible and
        ' equals 0.
        If CB_31.Visible = True AndAlso CB_31.Text = 0 Then
            If CB_30.Text = "" And CB_30.Visible = True Then
                MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
                CB_30.Focus()
                Exit Sub
            End If
        End If
        'verificacion en caso de no tener referencias detalladas 
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106 + item_duplicado, MsgBoxStyle.Critical)
            Exit Sub
        End If

        '  agrego estas dos sentencias para diferenciar invima de serial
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
        ' Both valtotal and pagtotal must be nonzero, and both failures show the same message.
        If valtotal = 0 Then
            MsgBox(av_224, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If pagtotal = 0 Then
            MsgBox(av_224, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A True result from validacionSQL stops the save and moves focus to the rejected field;
        ' the same pattern repeats for each input sent to the database.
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

        ' A payment date earlier than the fixed cutoff is refused before any database work starts.
        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "POS Mobile")
            TB_40.Focus()
            Exit Sub
        End If
        ' malo_m marks a failed outcome; it is set to "S" below, and the final message then uses
        ' the error icon instead of the information icon.
        malo_m = ""

        ' Called before the first query that uses datConnection; every exit from here on closes
        ' that connection.
        conexionppal()
        ' Looks for an existing purchase ('C') with the number in TextBox52 for this company. Any
        ' matching row sets modific = "SI", which selects the edit path after confirmation.
        Sql.CommandText = "Select DOCUMENT from [cr_table16] Where DOC_COMP = @camp1 AND COMPANY = @emp and tipo = 'C'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "POS Mobile")
        Else
            modific = "NO"
        End If

        ' When Lb_34 is hidden, rte_iva is forced to 0, so both stored-procedure calls pass zero
        ' for it.
        If Lb_34.Visible = False Then rte_iva = 0
        recSet.Close()
        '  cierro control dentro de verificaciones en base de datos

        Estilo = vbQuestion + vbYesNo + vbDefaultButton2
        ' vbDefaultButton2 makes No the default answer, so pressing Enter does not save.
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Dim item As Integer

            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' A new purchase gets the highest DOC_COMP for the company plus one. For example, a
            ' max of 41 gives consec 42, and IsNull turns an empty table into 0, so the first
            ' number is 1. An edit keeps the number already in TextBox52.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table16] Where COMPANY = @emp and tipo = 'C'"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            recSet.Read()
            If modific = "SI" Then
                consec = TextBox52.Text
            Else
                consec = recSet.Item(0) + 1
            End If

            recSet.Close()
            ' Runs after the reader is closed and before either save path.
            calcpaque()
            If modific = "NO" Then
                ' error_al_grabar is set to "S" only by handler p. The next new save then calls
                ' spProcedimiento183 instead of saving. Its first column decides whether the form
                ' is cleared ("3"), and its second column is the message shown. The flag goes back
                ' to "N" either way, so the attempt after that saves normally.
                If error_al_grabar = "S" Then
                    Sql.CommandText = "exec [spProcedimiento183] @emp, @camp2, " + valtotal.ToString + "," + rLbx_2.Items.Count.ToString + ", 'C', @lb12, '1'"
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@lb12", SqlDbType.VarChar).Value = Lb_12.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()

                    recSet.Read()
                    Dim p_lote As String = recSet.Item(0)
                    mensajefin = recSet.Item(1)
                    recSet.Close()
                    datConnection.Close()
                    error_al_grabar = "N"
                    Cursor = Cursors.Default
                    Me.Text = titulo
                    MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    If p_lote = "3" Then
                        limpiar()
                    End If
                    Exit Sub
                End If
                ' CONTROL PARA ACEPTAR NULOS EN SQL
                If TB_1.Text = "" Then val3 = 0 Else val3 = CDbl(TB_1.Text)
                If TB_5.Text = "" Then val1 = 0 Else val1 = CDbl(TB_5.Text)
                ' Builds CampFinal from list columns 1, 3 and 4, which the edit path stores as
                ' PTO, CANT and PRECIO. Each item is its four values joined by "¬", followed by
                ' the next item's index and "~". The first item is prefixed with "1~".
                For item = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(item - 1).SubItems(1).Text
                    val4 = rLbx_2.Items(item - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(item - 1).SubItems(4).Text
                    ' c2 is zero when TB_1 is under 1000; otherwise it is TB_1 * price / Lb_15.
                    ' For example, 2000 * 50 / 400 = 250. TB_1 must be empty or numeric here, or
                    ' the error goes to handler p.
                    If TB_1.Text = "" OrElse CDbl(TB_1.Text) < 1000 Then c2 = 0 Else c2 = CDbl(TB_1.Text) * val5 / CDbl(Lb_15.Text)
                    If item = 1 Then

                        CampFinal = item.ToString + "~" + c1.ToString + "¬" + val4.ToString + "¬" + val5.ToString + "¬" + c2.ToString + "¬" + (item + 1).ToString + "~"

                    Else
                        CampFinal = CampFinal + c1.ToString + "¬" + val4.ToString + "¬" + val5.ToString + "¬" + c2.ToString + "¬" + (item + 1).ToString + "~"
                    End If

                Next
                ' The trailer "¤¤" followed by the item count closes the encoded string.
                CampFinal = CampFinal + "¤¤" + (rLbx_2.Items.Count).ToString
                ' Header values and CampFinal go to spProcedimiento53 in one call. The payment
                ' date is passed as yyyy/MM/dd text.
                Sql.CommandText = "exec [spProcedimiento53] @emp,@camp3, '0',@lb12,@camp5,@camp6,@camp1," + valtotal.ToString + ",@camp2, " + porc_iva.ToString + ", @usu, @campfinal," + rte_fte.ToString + ", " + rte_iva.ToString + ", '" + Format(fecha_pago, "yyyy/MM/dd") + "', @camp17, @camp18"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_40.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TB_1.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = TB_5.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                ' @camp18 is "W_" plus the last 8 characters of av_40. If av_40 is shorter than 8
                ' characters, Mid gets a start below 1 and fails, which sends control to p.
                Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@lb12", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@campfinal", SqlDbType.VarChar).Value = CampFinal

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                ' After the insert, this reads the highest DOCUMENT saved by this user for the
                ' company into consec_id. The edit path uses that same value as the DOCUMENT key
                ' of the detail rows.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table16] Where COMPANY = @emp and tipo = 'C' and USUARIO = @usu"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet.Item(0)
                recSet.Close()
                ' The success message shows consec, the DOC_COMP number, not consec_id.
                mensajefin = aviso20 + consec.ToString
                Mensaje = aviso27
                Estilo = vbQuestion + vbYesNo + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                ' imp runs while the connection is still open; the connection is closed only after
                ' it returns.
                If Respuesta = vbYes Then imp()
                datConnection.Close()

            Else
                ' Editing needs "33S" somewhere in permisos, matched without regard to case.
                ' Without it, the edit is refused as an error. With modificando empty, av_335 is
                ' shown with malo_m unset, so it appears as information.
                If InStr(1, permisos, "33S", CompareMethod.Text) = 0 Then
                    mensajefin = av_100
                    malo_m = "S"
                ElseIf modific = "SI" And modificando = "" Then
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then

                    ' An empty TB_5 is written back as "0" before the update.
                    If TB_5.Text = "" Then TB_5.Text = 0
                    Me.Text = ".......UPDATING DATA TABLE16......"

                    If TB_1.Text = "" Then val3 = 0 Else val3 = CDbl(TB_1.Text)
                    ' spProcedimiento123_TEMP updates the header. Its first result column must be
                    ' "S" for the detail rows to be rewritten; any other value is appended to
                    ' av_232 and shown as an error.
                    Sql.CommandText = "exec [spProcedimiento123_TEMP] @camp7, @emp, " + pagtotal.ToString + ", " + porc_iva.ToString + ", " + val3.ToString + ", @usu, @camp6, @camp1, @camp5, " + rte_fte.ToString + ", " + rte_iva.ToString + ", @lb12, '" + Format(fecha_pago, "yyyy/MM/dd") + "', 'C', 'compra', @camp2, @camp17, @camp18"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_40.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp18", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@lb12", SqlDbType.VarChar).Value = Lb_12.Text

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()
                    recSet.Read()
                    Dim bien123 As String
                    bien123 = recSet.Item(0).ToString
                    recSet.Close()

                    If bien123 = "S" Then
                        malo_m = ""
                        ' ACTUALIZAR  LA NUEVA INFO EN LA TABLA CR_TABLE16 DETALLE
                        Sql.CommandText = "Delete from [cr_table16det] where DOCUMENT = @doc AND COMPANY = @emp"
                        Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        Sql.Parameters.Clear()
                        recSet.Close()

                        For item = 1 To rLbx_2.Items.Count
                            c1 = rLbx_2.Items(item - 1).SubItems(1).Text
                            val4 = rLbx_2.Items(item - 1).SubItems(3).Text
                            val5 = rLbx_2.Items(item - 1).SubItems(4).Text
                            ' VALOR3 is val3 * price / Lb_15 rounded to 2 decimals, for example
                            ' 2000 * 50 / 400 = 250.00. Unlike the new-save path, there is no
                            ' under-1000 threshold here.
                            val9 = FormatNumber(val3 * val5 / CDbl(Lb_15.Text), 2)
                            Me.Text = ".......INSERTING DATA TABLA16DET......"

                            Sql.CommandText = "insert into [cr_table16det] (DOCUMENT, COMPANY, PTO, CANT, PRECIO, VALOR3) values(@doc, @emp, @pto, " + val4.ToString + ", " + val5.ToString + ", " + val9.ToString + ")"
                            Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Parameters.Add("@pto", SqlDbType.VarChar).Value = c1
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader()
                            Sql.Parameters.Clear()
                            recSet.Close()
                        Next
                        ' ELIMINA LOS ITEMS NO EXISTENTES
                        Sql.CommandText = "DELETE C16 from CR_table16det2  C16 WHERE C16.PTO NOT IN " +
                      "(SELECT B16.PTO FROM CR_table16det B16,CR_table16 A16 WHERE A16.DOCUMENT = B16.DOCUMENT AND " +
                      "A16.COMPANY =  @emp AND A16.DOC_COMP = C16.DOC_COMP) AND C16.DOC_COMP = @camp1 AND C16.COMPANY =  @emp"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader()
                        Sql.Parameters.Clear()
                        recSet.Close()
                        datConnection.Close()

                        mensajefin = aviso19 + TextBox52.Text

                    Else
                        malo_m = "S"
                        mensajefin = av_232 + bien123
                    End If
                End If
            End If

            ' Estilo still holds Yes/No with No as the default. Yes keeps a document number in
            ' TextBox52: from_detalles when it is nonzero (and it is then reset to 0), otherwise
            ' consec. No clears the form.
            If malo_m = "S" Then
                MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Mensaje = av_152
                Título = av_153

                Respuesta = MsgBox(mensajefin + "..." + Mensaje, Estilo, Título)

                If Respuesta = vbYes Then
                    If from_detalles <> 0 Then
                        TextBox52.Text = from_detalles
                        from_detalles = 0
                    Else
                        TextBox52.Text = consec
                    End If

                Else
                    limpiar()
                End If
            End If
            ' Runs for every confirmed save, successful or not, restoring the title saved in
            ' titulo.
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' Reached on normal completion and when the user declines at the confirmation. Either way,
        ' the connection opened at conexionppal does not stay open.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Exit Sub
p:
        Cursor = Cursors.Default
        Me.Text = titulo

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
        error_al_grabar = "S"

    End Sub
End Class
