' Saves the purchase document being edited on this PEDIDO form to cr_table29 (header) and
' cr_table29det (lines). It first checks the form, then looks up whether the number in TextBox52
' is already stored for the company, and asks the user to confirm. A new document gets a header
' insert plus one detail insert per row of rLbx_2. An existing one is rewritten only when permisos
' holds "33S" and modificando is "S"; then the header is updated and its lines replaced inside one
' transaction. The shared Sql command, recSet reader and datConnection are reused for every query,
' so parameters are cleared and the reader closed after each one.
Option Compare Text
Imports System
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

#Disable Warning BC42353
    Private Sub sav_O_Compra()
        Dim transDet As SqlTransaction = Nothing
        ' Any runtime error from here on, including one raised in a called routine that has no
        ' handler of its own, jumps to the cleanup block at the end.
        On Error GoTo findeverifycontrolnumero

        verduplicado()

        ' A document with no lines in rLbx_2 is refused before any other check.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' With Option Compare Text in force, this comparison ignores case, so "si" would also
        ' block the save.
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' Each required field is checked only while it is visible, so a hidden field may stay
        ' empty.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(aviso9 + " " + rLb_12.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(aviso9 + " " + rLb_31.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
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

        ' When validacionSQL returns True, the save stops and focus goes back to the field that
        ' was checked.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then TB_10.Focus() : Exit Sub
        If validacionSQL(CB_31.Text, av_154) = True Then CB_31.Focus() : Exit Sub

        conexionppal()

        ' The mode is chosen by whether any header with DOC_COMP equal to TextBox52 exists for the
        ' company: a match sets modific to "SI" (rewrite), no match sets "NO" (new insert).
        Sql.CommandText = "Select DOCUMENT from [cr_table29] Where DOC_COMP = @camp1 AND COMPANY = @emp"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' With vbDefaultButton2, No is the default button, so pressing Enter does not save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Botones SI y No.
        Mensaje = aviso14
        Título = aviso13
        respuesta = MsgBox(Mensaje, Estilo, Título) 'Guardar los cambios en el archivo?
        If respuesta = vbYes Then '         { usuario present un SI
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' The next document number is one above the company's current maximum. For example, a
            ' maximum of 41 gives consec = 42, and a company with no rows yields IsNull(...,0) =
            ' 0, so consec = 1.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table29] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet.Item(0) + 1
            recSet.Close()

            If modific = "NO" Then
                ' An empty TB_1 or TB_5 is stored as 0 in val3 or val1 instead of being converted
                ' from text.
                If TB_1.Text = "" Then
                    val3 = 0
                Else
                    val3 = TB_1.Text
                End If
                If TB_5.Text = "" Then
                    val1 = 0
                Else
                    val1 = TB_5.Text
                End If

                Me.Text = ".......INSERTING DATA TABLA29......"

                Sql.CommandText = "insert into [cr_table29] (DOC_COMP, COMPANY, PROVEEDOR, FORMA_PAGO, [OBSERV], VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M) values(" + consec + ", @emp, @camp3, @camp2, @camp1, " + porc_iva.ToString + ", " + rte_fte.ToString + ", 0, " + pagtotal.ToString + ", '" + Format(fecha_pago, "yyyy/MM/dd") + "')"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"

                ' The detail rows that follow reference the largest DOCUMENT value for the
                ' company, read after the header insert.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table29] Where COMPANY = @emp"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet.Item(0)
                recSet.Close()

                Dim cuenta74 As Integer
                cuenta74 = rLbx_2.Items.Count
                ' The loop counts from 1 while the items are zero-based, hence the d - 1 index.
                ' With three rows, items 0, 1 and 2 are read. Sub-items 1 to 4 supply PTO, DESCR,
                ' CANT and PRECIO.
                For d = 1 To cuenta74

                    c1 = rLbx_2.Items(d - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(d - 1).SubItems(2).Text
                    val4 = rLbx_2.Items(d - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(d - 1).SubItems(4).Text

                    Me.Text = ".......INSERTING DATA TABLA29DET......"

                    ' The quantity and price are turned to text with InvariantCulture, so the
                    ' numeric literals in the SQL do not depend on the machine's culture settings.
                    Sql.CommandText = "insert into [cr_table29det] (DOCUMENT, COMPANY, PTO, DESCR, CANT, PRECIO, VALOR3) values(" + consec_id + ", @emp, @camp3, @camp4, " + val4.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val5.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", 0)"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                mensajefin = aviso20 + consec.ToString
                Mensaje = aviso27

                Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Botones SI y No.
                Título = "PRINT"
                respuesta = MsgBox(Mensaje, Estilo, Título) 'Confirmar impresión.
                ' Printing through imp() is offered before the connection is closed.
                If respuesta = vbYes Then '         { usuario present un SI
                    imp()
                End If

                datConnection.Close()

                ' Moves consec past the number just saved.
                consec = consec + 1

            Else

                ' InStr returns 0 when "33S" is absent from permisos, so a user without that code
                ' gets av_100 and nothing is written.
                If InStr(1, permisos, "33S", vbTextCompare) = 0 Then
                    mensajefin = av_100
                ElseIf modific = "SI" And modificando = "" Then
                    mensajefin = av_335
                ElseIf modific = "SI" And modificando = "S" Then
                    Me.Text = ".......UPDATING DATA TABLE29......"
                    ' The header update, the delete of the old lines and the re-insert of the
                    ' lines all run on transDet, so the error handler can roll them back together.
                    transDet = datConnection.BeginTransaction()
                    Sql.Transaction = transDet

                    ' The header is matched by consec_id and company, not by the number typed in
                    ' TextBox52.
                    Sql.CommandText = "Update [cr_table29] Set PROVEEDOR = @camp3, FORMA_PAGO = @camp2, [OBSERV] = @camp1, VAL_1 = " + porc_iva.ToString + ", VAL_2 = " + rte_fte.ToString + ", VAL_3 = 0, VAL_TOTAL = " + pagtotal.ToString + ", FECHA_M = '" + Format(fecha_pago, "yyyy/MM/dd") + "' WHERE DOCUMENT = '" + consec_id.ToString + "' AND COMPANY = @emp"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' Every existing line of the document is deleted and the list is inserted
                    ' again, so the stored lines end up matching rLbx_2 row for row.
                    Sql.CommandText = "Delete from [cr_table29det] where DOCUMENT = '" + consec_id.ToString + "' AND COMPANY = @emp"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    Dim cuenta841 As Integer
                    cuenta841 = rLbx_2.Items.Count
                    For d1 = 1 To cuenta841

                        c1 = rLbx_2.Items(d1 - 1).SubItems(1).Text
                        c2 = rLbx_2.Items(d1 - 1).SubItems(2).Text
                        val4 = rLbx_2.Items(d1 - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(d1 - 1).SubItems(4).Text

                        Me.Text = ".......INSERTING DATA TABLA16DET......"

                        Sql.CommandText = "insert into [cr_table29det] (DOCUMENT, COMPANY, PTO, DESCR, CANT, PRECIO, VALOR3) values(" + consec_id + ", @emp, @camp3, @camp4, " + val4.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + val5.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", 0)"
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c2

                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next

                    ' After the commit, transDet and Sql.Transaction are cleared so that later
                    ' commands on the shared Sql object do not run under a finished transaction.
                    transDet.Commit()
                    transDet = Nothing
                    Sql.Transaction = Nothing
                    datConnection.Close()

                    mensajefin = aviso19 + TextBox52.Text
                End If
            End If
            ' The form is cleared both before and after the final message, and the wait cursor and
            ' the saved title are then restored.
            limpiar()
            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        ' Closes the connection on the paths that did not close it themselves, such as when the
        ' user answers No or lacks permission.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Exit Sub
' The cleanup restores the cursor and title, clears leftover parameters, closes an open reader,
' rolls back a transaction that is still attached to a connection, closes the connection and then
' shows the error text.
findeverifycontrolnumero:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        ' A transaction that has already been committed or rolled back no longer has a Connection,
        ' so this test skips Rollback in that case.
        If Not transDet Is Nothing AndAlso Not transDet.Connection Is Nothing Then transDet.Rollback()
        transDet = Nothing : Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
#Enable Warning BC42353
End Class
