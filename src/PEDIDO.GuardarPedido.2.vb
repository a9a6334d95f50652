' Saves the order built in the form's rLbx_2 list to SQL Server, through one shared command (Sql),
' connection (datConnection) and reader (recSet). The method first runs the helper calls, then
' checks each input, and stops at the first one that fails. It then connects and decides from
' TextBox52 whether the order already exists. After the user confirms, a new order goes to a
' stored procedure as one delimited item string, while an existing one has its header updated and
' its detail rows rebuilt. Any runtime error goes to one handler that restores the cursor and
' title and closes what is open.
Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient 'Imports the SqlClient provider
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The local Date named d inside the new-order branch hides this field within that block.
    ''' </summary>
    Dim d As Integer

    ''' <summary>
    ''' The order of steps matters here: helpers run first, then validation, then the existence
    ''' check, then confirmation, and only then any write.
    ''' </summary>
    Private Sub sav_Ped_Optimizado()
        ' Any runtime error from here on, including a failed query, jumps to Error_Grabar and
        ' skips the rest of the save.
        On Error GoTo Error_Grabar
        ' The duplicado flag is tested below, so these calls must come before the checks that read
        ' it.
        Call calcpaque()
        Call verduplicado()
        titulo = Me.Text
        ' vercartera runs only when CB_31 holds a positive number, which is the same condition the
        ' credit-limit check below uses.
        If Val(CB_31.Text) > 0 Then
            Call vercartera()
        End If
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Under Option Compare Text these string tests ignore case, so "si" also blocks the save;
        ' the SIN_IVA block applies to one company code only.
        If duplicado = "SIN_IVA" And codempresa = "CR020" Then
            MsgBox("POR FAVOR REVISE LOS ITEMS SIN IVA", MsgBoxStyle.Critical, "POS Mobile")
            Exit Sub
        End If
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "POS Mobile")
            Exit Sub
        End If
        ' Each required-field check applies only while its control is visible; the first empty one
        ' shows its label in the message and, except for the label Lb_12, takes focus.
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
        If CB_32.Text = "" And CB_32.Visible = True Then
            MsgBox(aviso9 + " " + rLb_32.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_32.Focus()
            Exit Sub
        End If
        If TB_23.Text = "" And TB_23.Visible = True Then
            MsgBox(aviso9 + " " + rLb_23.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_23.Focus()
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
        If TB_6.Text = "" And TB_6.Visible = True Then
            MsgBox(aviso9 + " " + rLb_6.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_6.Focus()
            Exit Sub
        End If
        If TB_7.Text = "" And TB_7.Visible = True Then
            MsgBox(aviso9 + " " + rLb_7.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_7.Focus()
            Exit Sub
        End If
        ' The credit check is skipped when cupo_asig is 0. For example, with cupo_asig 1000,
        ' deuda_pend 800 and valtotal 300, the total of 1100 exceeds 1000 and the save is refused.
        If cupo_asig > 0 And (deuda_pend + valtotal) > cupo_asig And Val(CB_31.Text) > 0 Then
            MsgBox(av_85 + " " + av_86 + _
                            FormatNumber(deuda_pend, 0) + " " + av_87 + FormatNumber(cupo_asig, 0), 16)
            Exit Sub
        End If
        ' A True result from validacionSQL on any of these free-text fields stops the save and
        ' puts focus on the field.
        If (validacionSQL(Trim(TB_10.Text), av_154)) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If (validacionSQL(TB_23.Text, av_154)) = True Then
            TB_23.Focus()
            Exit Sub
        End If
        If (validacionSQL(CB_32.Text, av_154)) = True Then
            CB_32.Focus()
            Exit Sub
        End If
        If (validacionSQL(CB_31.Text, av_154)) = True Then
            CB_31.Focus()
            Exit Sub
        End If
        If (validacionSQL(CB_30.Text, av_154)) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        ' conexionppal must run before any command here uses datConnection.
        Call conexionppal()
        If TextBox52.Text <> "" Then
            ' If TextBox52 holds a DOC_COMP that already exists for this company, the save becomes
            ' a modification (modific = "SI"); a blank box or no match means a new order.
            Sql.CommandText = "Select DOCUMENT from [cr_table22] Where DOC_COMP = @camp1 AND COMPANY = @emp"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' One Sql object is reused for every command, so parameters are cleared after each
            ' execution; otherwise the next Add of the same name would collide.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Cursor = Cursors.Default
                Me.Text = titulo
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "POS Mobile")
            Else
                modific = "NO"
            End If
            recSet.Close()
        Else
            modific = "NO"
        End If

        Cursor = Cursors.Default
        Me.Text = titulo

        ' On No nothing is written and the connection is closed below.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' IsNull turns an empty table into 0, so consec ends as the highest DOC_COMP plus one,
            ' e.g. 57 gives 58 and no rows gives 1.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table22] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            If modific = "SI" Then
                consec = recSet(0)
            Else
                consec = recSet(0) + 1
            End If
            consec = recSet(0) + 1
            recSet.Close()
            If modific = "NO" Then
                ' Each list row is read into c1 and val1 to val7. Lists with more than 8 columns
                ' supply price, tax and date; narrower lists supply only total, quantity and
                ' SubItems(6), with zeros for the rest and a fixed date.
                Dim x As Integer = rLbx_2.Items.Count
                For i = 1 To x
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    If rLbx_2.Columns.Count > 8 Then
                        c1 = codempresa + rLbx_2.Items(i - 1).SubItems(1).Text
                        val1 = rLbx_2.Items(i - 1).SubItems(3).Text 'VLR.UNITARIO
                        val2 = rLbx_2.Items(i - 1).SubItems(5).Text 'IVA
                        val3 = rLbx_2.Items(i - 1).SubItems(7).Text 'VALOR.IVA
                        val4 = rLbx_2.Items(i - 1).SubItems(6).Text 'VLR.TOTAL
                        val5 = rLbx_2.Items(i - 1).SubItems(8).Text 'CANTIDAD
                        fecha_pago = rLbx_2.Items(i - 1).SubItems(4).Text 'FECHA.FIN
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(10).Text
                    Else
                        c1 = codempresa + rLbx_2.Items(i - 1).SubItems(1).Text
                        val1 = 0
                        val2 = 0
                        val3 = 0
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                        fecha_pago = "2016-01-01"
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(6).Text
                    End If
                    If i = 1 Then
                        ' Builds one string for the procedure. Each item lists item code,
                        ' quantity, unit value, tax, tax value, 0, total, CB_30, date, "_" and
                        ' val7, then the next index. With two rows it reads "1~A¬…¬2~B¬…¬3~", and
                        ' the first row alone supplies the leading "1~".
                        CampFinal = i.ToString + "~" + c1.ToString + "¬" + val5.ToString + "¬" + val1.ToString + "¬" + _
                                    val2.ToString + "¬" + val3.ToString + "¬" + val6.ToString + "¬" + val4.ToString + "¬" + _
                                    CB_30.Text + "¬" + Format(fecha_pago, "yyyy/MM/dd") + "¬_¬" + val7.ToString + "¬" + (i + 1).ToString + "~"
                    Else
                        CampFinal = CampFinal + c1.ToString + "¬" + val5.ToString + "¬" + val1.ToString + "¬" + _
                                    val2.ToString + "¬" + val3.ToString + "¬" + val6.ToString + "¬" + val4.ToString + "¬" + _
                                    CB_30.Text + "¬" + Format(fecha_pago, "yyyy/MM/dd") + "¬_¬" + val7.ToString + "¬" + (i + 1).ToString + "~"
                    End If
                Next
                ' Appends "¤¤" and the item count, e.g. "¤¤2", so the receiver can check the
                ' number of items.
                CampFinal = CampFinal + "¤¤" + rLbx_2.Items.Count.ToString
                Dim d As Date = Date.Now
                ' The procedure takes its arguments by position, so their order here must match
                ' its signature. pagtotal, today's date, val10_dcto and porc_iva are written into
                ' the text, and the rest are bound as parameters.
                Sql.CommandText = "exec [spProcedimiento67] @emp," + pagtotal.ToString + ",@camp1,'S',@usr,@camp3,'',@camp6,@camp5,@camp2,@camp4,@camp7, '" + Format(d, "yyyy-MM-dd") + "', " + val10_dcto.ToString + ", " + porc_iva.ToString + ",@camp17"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                ' Only the first two characters of usuario are sent, and the same two are used
                ' below to find the created document.
                Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_23.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_32.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_39.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = CampFinal
                ' Takes the last eight characters of av_40 with a "W_" prefix. If av_40 is shorter
                ' than eight characters, Mid raises and control goes to Error_Grabar.
                Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = "W_" + Mid(av_40, Len(av_40) - 7, 8)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' Reads the highest DOCUMENT for this company and user prefix into consec_id, a
                ' form-level value that later modification saves use as @doc.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table22] Where COMPANY = @emp AND VENDEDOR = @usr"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = Mid(usuario, 1, 2)
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                ' The message shows consec before it is incremented for the next order.
                mensajefin = aviso20 + consec.ToString
                datConnection.Close()
                consec = consec + 1
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' An empty or hidden TB_7 counts as 0.
                If TB_7.Text <> "" And TB_7.Visible = True Then
                    val3 = TB_7.Text
                Else
                    val3 = 0
                End If
                ' FormatNumber renders these values with two decimals before pagtotal and val2 are
                ' joined into the UPDATE text.
                val3 = FormatNumber(val3, 2)
                pagtotal = FormatNumber(pagtotal, 2)
                val2 = FormatNumber(val2, 2)
                Me.Text = ".......UPDATING DATA PEDIDOS......"
                ' Rewrites the header row identified by consec_id and company, and stamps the
                ' modification time from the server with getdate().
                Sql.CommandText = "Update [cr_table22] Set  " + _
                "TOTAL_PED = " + pagtotal.ToString + _
                ", VALT1 = " + porc_iva.ToString + _
                ", VALT2 = " + val2.ToString + _
                ", FORMA_PAGO = @camp3, " + _
                "CLIENTE = @camp5, " + _
                "[OBSERV] = @camp1, " + _
                "CAMPO1 = 'S', " + _
                "O_COMPRA = @camp2, " + _
                "ADRESS = @camp4, " + _
                "[NOW MODIFI] = getdate(), " + _
                "[USER MODIFIC] = @usr, " + _
                "DCTO = " + val10_dcto.ToString + " " + _
                "WHERE DOCUMENT = @doc AND COMPANY = @emp"
                Sql.Parameters.Add("@usr", SqlDbType.VarChar).Value = usuario
                ' consec_id is not set in this branch, so it must already hold the document being
                ' modified from earlier form state.
                Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TB_23.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_31.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_32.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' All detail rows are deleted before the current list is inserted again. This way
                ' items removed from the list disappear, and reinserting without the delete would
                ' duplicate the rows.
                Sql.CommandText = "Delete from [cr_table22det] " + _
                "where DOCUMENT = @doc AND COMPANY = @emp"
                Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id.ToString
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                'insert detalle pedidos
                Dim x As Integer = rLbx_2.Items.Count
                ' Reads the columns with the same layout rules as the new-order loop, but writes
                ' each item as its own INSERT.
                For i = 1 To x
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    If rLbx_2.Columns.Count > 8 Then
                        val1 = rLbx_2.Items(i - 1).SubItems(3).Text 'VLR.UNITARIO
                        val2 = rLbx_2.Items(i - 1).SubItems(5).Text 'IVA
                        val3 = rLbx_2.Items(i - 1).SubItems(7).Text 'VALOR.IVA
                        val4 = rLbx_2.Items(i - 1).SubItems(6).Text 'VLR.TOTAL
                        val5 = rLbx_2.Items(i - 1).SubItems(8).Text 'CANTIDAD
                        fecha_pago = rLbx_2.Items(i - 1).SubItems(4).Text 'FECHA.FIN
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(10).Text
                    Else
                        val1 = 0
                        val2 = 0
                        val3 = 0
                        val4 = rLbx_2.Items(i - 1).SubItems(3).Text
                        val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                        fecha_pago = "2016-01-01"
                        val6 = 0
                        val7 = rLbx_2.Items(i - 1).SubItems(6).Text
                    End If
                    Me.Text = ".......INSERTING DATA PEDIDO DET......"
                    ' Maps quantity to VALOR1, unit value to VALOR2, tax to VALOR3, 0 to VALOR4,
                    ' val6 to VALOR5 and total to VALOR6. PTO gets the company code plus the item
                    ' code, the same form that c1 takes in the new-order string.
                    Sql.CommandText = "insert into [cr_table22det] (DOCUMENT, COMPANY, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, IVA) values(@doc, @emp, @camp6, " + val5.ToString + ", " + val1.ToString + ", " + val2.ToString + ", " + val3.ToString + ", 0, " + val6.ToString + ", " + val4.ToString + ", @camp5,'', '" + Format(fecha_pago, "yyyy/MM/dd") + "', " + val7.ToString + ")"
                    Sql.Parameters.Add("@doc", SqlDbType.VarChar).Value = consec_id
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_30.Text
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = codempresa + c1
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                datConnection.Close()
                mensajefin = aviso19 + TextBox52.Text
            End If
            ' limpiar runs before the result message, so the form is already cleared when the user
            ' sees it.
            Call limpiar()
            MessageBox.Show(mensajefin, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ProgressBar1.Visible = False
            Cursor = Cursors.Default
            Me.Text = titulo
            TB_16.Focus()
        End If
        ' Reached after a declined confirmation or after either branch; the connection is closed
        ' here only if it is still open.
        If datConnection.State = ConnectionState.Open Then
Cierra:     datConnection.Close()
        End If
        Exit Sub
' Restores the cursor and title and clears leftover parameters, so the next save starts with an
' empty command. IsClosed = 0 is True while the reader is still open, and in that case the reader
' is closed before the connection.
Error_Grabar:
        Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = 0 Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " + Err.Description)
    End Sub

End Class
