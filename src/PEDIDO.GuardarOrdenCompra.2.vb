' Saves the purchase order on this form as one header row in cr_table29 plus one cr_table29det row
' per line in rLbx_2. It first runs checks that can stop the save, then asks whether TextBox52
' already names a saved order. That answer decides between inserting a new order and, with
' permission, rewriting an existing one. All queries share the Sql command, the datConnection
' connection and the recSet reader, and parameters are cleared after each run so the next query
' starts empty. Any runtime error jumps to falla, which restores the cursor and caption and closes
' the reader and connection.
Option Compare Text
Imports System.Data.SqlClient

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run in a fixed order and the first failure shows its message and stops the save,
    ''' so nothing is written until every check passes.
    ''' </summary>
    Private Sub sav_O_Compra()
        On Error GoTo falla
        ' This call sets duplicado, which is read a few lines below, so it has to come first.
        Call verduplicado()
        If rLbx_2.Items.Count < 1 Then
            MsgBox(Module1.av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(Module1.av_106, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A required field counts as empty only while it is visible, so a hidden blank field
        ' passes. The message is aviso9, then the field's caption label, then aviso10.
        If Lb_12.Text = "" And Lb_12.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_12.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_30.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_31.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            CB_31.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_14.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If
        If TB_1.Text = "" And TB_1.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_1.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            TB_1.Focus()
            Exit Sub
        End If
        If TB_5.Text = "" And TB_5.Visible = True Then
            MsgBox(Module1.aviso9 & " " & rLb_5.Text & " " & Module1.aviso10, MsgBoxStyle.Critical)
            TB_5.Focus()
            Exit Sub
        End If

        ' When validacionSQL returns True the save stops. TB_10 is trimmed here and again when it
        ' is stored as OBSERV.
        If validacionSQL(Trim(TB_10.Text), Module1.av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_31.Text, Module1.av_154) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        Call Module1.conexionppal()
        ' Any row whose DOC_COMP matches TextBox52 for this company sets modific to "SI", which
        ' later sends the save down the update path instead of the insert path.
        Sql.CommandText = "Select DOCUMENT from [cr_table29] Where DOC_COMP = @camp1 AND COMPANY = @emp"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Clearing right after the run lets the next query add @emp and the @camp names to an
        ' empty collection.
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            modific = "SI"
            MsgBox(Module1.aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
        Else
            modific = "NO"
        End If
        recSet.Close()

        ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            titulo = Text
            Cursor = Cursors.WaitCursor
            Text = ".......RUN QUERY CONSEC......"
            ' The new order number is the company's highest DOC_COMP plus one. IsNull turns an
            ' empty table into 0, so the first order gets 1. If the highest is 41, consec becomes
            ' 42.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table29] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()

            consec = recSet.Item(0) + 1
            recSet.Close()

            If modific = "NO" Then
                ' A blank field gives 0. Text that CDbl cannot convert raises an error and goes to
                ' falla.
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

                Text = ".......INSERTING DATA TABLA29......"
                ' The insert does not supply DOCUMENT; its value is read back just below. VAL_3 is
                ' always 0 and FECHA_M is written as yyyy/MM/dd text.
                Sql.CommandText = "insert into [cr_table29] (DOC_COMP, COMPANY, PROVEEDOR, FORMA_PAGO, [OBSERV], VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M) values(" & consec & ", @emp, @camp3, @camp2, @camp1, " & porc_iva.ToString & ", " & rte_fte.ToString & ", 0" & ", " & pagtotal.ToString & ", '" & Format(fecha_pago, "yyyy/MM/dd") & "')"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Text = ".......CONSULTING CONSEC......"
                ' The highest DOCUMENT for the company is taken as the key of the header just
                ' inserted, and every detail row is linked to it through consec_id.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table29] Where COMPANY = @emp"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet.Item(0)
                recSet.Close()

                ' The loop runs from 1 to Count and reads item i - 1. Sub-items 1 to 4 become PTO,
                ' DESCR, CANT and PRECIO, and VALOR3 is always 0. The invariant culture writes
                ' decimals with a point whatever the regional settings are.
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                    Text = ".......INSERTING DATA TABLA29DET......"
                    Sql.CommandText = "insert into [cr_table29det] (DOCUMENT, COMPANY, PTO, DESCR, CANT, PRECIO, VALOR3) values(" & consec_id & ", @emp, @camp3, @camp4, " & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", 0" & ")"
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next

                ' The closing message shows the DOC_COMP number that was assigned, not the
                ' DOCUMENT key.
                mensajefin = Module1.aviso20 & consec.ToString

                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Mensaje = aviso27
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.Yes Then
                    imp()
                End If
                datConnection.Close()
                ' The next save computes its number again from the table, so this increment does
                ' not decide it.
                consec = consec + 1
            Else
                ' Editing an existing order needs "33S" somewhere in permisos. With it, the order
                ' is rewritten only when modificando is "S". When modificando is empty, the user
                ' gets av_335 and nothing is written.
                If InStr(1, permisos, "33S") = 0 Then
                    mensajefin = Module1.av_100
                Else
                    If modific = "SI" And modificando = "" Then
                        mensajefin = av_335
                    Else
                        If modific = "SI" And modificando = "S" Then
                            Text = ".......UPDATING DATA TABLE29......"
                            ' consec_id is not assigned on this path, so it must already hold the
                            ' DOCUMENT key of the order being edited.
                            Sql.CommandText = "Update [cr_table29] Set PROVEEDOR = @camp3, FORMA_PAGO = @camp2, [OBSERV] = @camp1, VAL_1 = " & porc_iva.ToString & ", VAL_2 = " & rte_fte.ToString & ", VAL_3 = 0, VAL_TOTAL = " & pagtotal.ToString & ", FECHA_M = '" & Format(fecha_pago, "yyyy/MM/dd") & "' WHERE DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = @emp"
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = CB_31.Text
                            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_12.Text
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()

                            ' Every existing detail line is deleted and the list is inserted
                            ' again, so lines removed from rLbx_2 disappear from the saved order.
                            Sql.CommandText = "Delete from [cr_table29det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = @emp"
                            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Close()

                            For i As Integer = 1 To rLbx_2.Items.Count
                                c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                                c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                                val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                                val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                                Text = ".......INSERTING DATA TABLA16DET......"
                                ' This is the same column mapping as the insert path, rebuilt from
                                ' the current list contents.
                                Sql.CommandText = "insert into [cr_table29det] (DOCUMENT, COMPANY, PTO, DESCR, CANT, PRECIO, VALOR3) values(" & consec_id & ", @emp, @camp3, @camp4, " & val4.ToString & ", " & val5.ToString & ", 0" & ")"
                                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c1
                                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c2
                                Sql.Connection = datConnection
                                recSet = Sql.ExecuteReader
                                Sql.Parameters.Clear()
                                recSet.Close()
                            Next
                            datConnection.Close()
                            mensajefin = Module1.aviso19 & TextBox52.Text
                        End If
                    End If
                End If
            End If
            ' The form is cleared both before and after the result message is shown.
            limpiar()
            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Text = titulo
        End If
        ' This closes the connection when the user answered No, which skips every write.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Exit Sub
' The handler restores the caption saved in titulo and releases the reader and connection before
' it shows Err.Description.
falla:
        Cursor = Cursors.Default
        Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        ' This turns off error trapping for the rest of the procedure.
        On Error GoTo 0
    End Sub

End Class
