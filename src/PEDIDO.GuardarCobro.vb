' Saves a payment document, or an advance, from this form into cr_table8 (header) and cr_table8det
' (detail rows). Each routine validates the inputs, checks whether the number in TextBox52 already
' exists for the company, and asks for confirmation. On Yes it either inserts a new header with
' the next DOC_COMP and its details, or updates the existing header and its details. Both share
' the form-level command Sql, reader recSet and connection datConnection, so every statement
' clears Sql.Parameters and closes recSet before the next one. Option Compare Text makes string
' tests such as modific = "SI" case-insensitive.
Option Compare Text
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.SqlServer
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs its checks in order, and each failed check shows a message and returns before any
    ''' database work. After confirmation it writes one header and one detail row per item in
    ''' rLbx_2.
    ''' </summary>
    Private Sub sav_Cobro()
        ' Any runtime error jumps to the ERR block at the end. That includes a CDbl on a cell that
        ' is not numeric, or a failed SQL statement.
        On Error GoTo ERR

        ' duplicado is tested a few lines below, so this call must stay ahead of that test.
        verduplicado()

        ' With no rows in the list there is nothing to write, so the method stops before a
        ' connection is opened.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        'validacion NRO FACTURA doble
        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical, "CalvaTo")
            Exit Sub
        End If

        If TB_4.Text = "" Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If


        'VALIDACION VENTA VISIBLE MOD 54
        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 & " " & rLb_15.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' These two checks apply only while the control is visible, so a hidden, empty field does
        ' not block the save.
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        ' Only the first field that validacionSQL flags gets focus and stops the save; the fields
        ' after it are not checked in that call.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        ' datConnection is used by every statement below, so the connection call must come before
        ' the first ExecuteReader.
        conexionppal()


        ' A row found for this DOC_COMP and company makes modific "SI", which later sends control
        ' to the permission and update branches instead of the insert. For example, if TextBox52
        ' holds 120 and the company already has DOC_COMP 120, modific becomes "SI".
        Sql.CommandText = "Select DOCUMENT from [cr_table8] Where DOC_COMP = @camp2 AND COMPANY = @camp5"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        ' The shared command adds @camp5 again in almost every statement, so the parameters are
        ' cleared each time. The reader must also be closed before the next ExecuteReader on
        ' datConnection.
        Sql.Parameters.Clear()
        recSet.Close()

        ' Pressing Enter chooses No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 '256 + 32 + 4 'los colores de los botones + icono pregunta + botones si y no
        ' The same checkbox also decides, inside the insert loop, whether mail is sent.
        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If

        Título = aviso13

        'Mostrar Mensaje : 
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        ' Only Yes writes anything; any other answer falls through to closing the connection and
        ' resetting the cursor and caption.
        If Respuesta = MsgBoxResult.Yes Then
            titulo = Me.Text
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            Me.Text = ".......RUN QUERY CONSEC......"
            'aca declaramos la consulta para el consecutivo
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table8] Where COMPANY = @camp5"
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()

            ' The new number is the company's highest DOC_COMP plus one, and IsNull gives 0 for a
            ' company with no rows. With a highest value of 57 the new header gets 58; with none
            ' it gets 1.
            consec = recSet(0) + 1
            recSet.Close()
            Sql.Parameters.Clear()

            ' A new document is inserted without any permission check; an existing one must pass
            ' the permission test and then the modificando flag.
            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA8......"
                ' consec and the payment date, formatted yyyy/MM/dd, go into the SQL text itself;
                ' the other values are parameters. BANK stores the company code joined to the
                ' CB_30 text, so company "01" with "BCO" gives "01BCO".
                Sql.CommandText = "insert into [cr_table8] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, NIT_CLIENT, USUARIO, PLATAFORMA_VERSION) " &
                                        "values(" & consec & ", @camp5, @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3, @camp6, @camp7, @camp4)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                ' Takes "W_" plus the last eight characters of av_40, because Mid starts at Len -
                ' 7. For a 12-character av_40 that is characters 5 to 12. If av_40 has fewer than
                ' eight characters, the start is 0 or less, Mid raises an error, and control goes
                ' to ERR.
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......CONSULTING CONSEC......"
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table8] Where COMPANY = @camp5 AND DOC_COMP = @consec AND USUARIO = @camp7"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@consec", SqlDbType.Int).Value = CInt(consec)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' An aggregate without GROUP BY always returns one row, so Read is not checked
                ' before recSet(0).
                recSet.Read()
                ' The highest DOCUMENT for the company, number and user after the insert is taken as
                ' the key of the header just written. Every detail row below links to it.
                consec_id = recSet(0)
                recSet.Close()
                Sql.Parameters.Clear()

                ' Column layout of each item: SubItems(1) is the invoice, and 2 to 6 are VR_1 to
                ' VR_5. SubItem 7 is VR_6, and 8 is TIP_CONS. CDbl parses with the current
                ' culture, while the SQL text uses InvariantCulture, so a value shown as 1234,5 in
                ' a comma culture is written as 1234.5.
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text 'doc
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(2).Text)
                    val2 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    val3 = CDbl(rLbx_2.Items(i - 1).SubItems(4).Text)
                    val4 = CDbl(rLbx_2.Items(i - 1).SubItems(5).Text)
                    val5 = CDbl(rLbx_2.Items(i - 1).SubItems(6).Text)
                    ' VR_6 depends on whether TB_22 is visible, not on the column count; when
                    ' TB_22 is hidden, VR_6 is stored as 0.
                    If TB_22.Visible = True Then
                        val6 = CDbl(rLbx_2.Items(i - 1).SubItems(7).Text)
                    Else
                        val6 = 0
                    End If
                    ' SubItems(8) is read only when the list has at least nine columns; otherwise
                    ' TIP_CONS is stored as an empty string.
                    If rLbx_2.Columns.Count > 8 Then
                        c2 = rLbx_2.Items(i - 1).SubItems(8).Text
                    Else
                        c2 = ""
                    End If

                    Me.Text = ".......INSERTING DATA TABLA8DET......"
                    ' Every detail row carries consec_id, the DOCUMENT key read back after the
                    ' header insert.
                    Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) " &
                                        "values(" & consec_id & ", @camp5, @camp8, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val2.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val6.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp9)"
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = c2

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    recSet.Close()
                    Sql.Parameters.Clear()

                    ' This runs once per row, so with three rows and the checkbox on, enviar_Mail
                    ' is called three times. Under Option Compare Text, "n" counts as "N" here.
                    If c3 <> "N" And rChB_1.Checked = True Then
                        Me.Text = ".......SENDING MAIL TO " & c3 & "......"
                        enviar_Mail()
                    End If
                Next

                ' The message is built before consec is incremented, so it shows the number just
                ' saved.
                mensajefin = aviso20 & consec.ToString()

                'Inicializar Valores
                Mensaje = aviso27
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)

                If Respuesta = MsgBoxResult.Yes Then
                    ' Printing happens while datConnection is still open, before the close below.
                    imp()
                End If

                datConnection.Close()
                ' Each save recomputes consec from Max(DOC_COMP) before using it, so this
                ' increment does not decide the next number.
                consec = consec + 1

            ElseIf InStr(1, permisos, "11S", 1) = 0 Then
                ' Reached only for an existing document. InStr with compare mode 1 is a text
                ' comparison, so a permisos string lacking "11S" in any letter case refuses the
                ' change.
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                ' The document exists but modification is not active, so nothing is written and
                ' only the av_335 message is shown.
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE8......"
                ' The header is matched by the TextBox52 number and company, and the modifying
                ' user and server time GETDATE() are recorded instead of the creator.
                Sql.CommandText = "Update [cr_table8] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3, NIT_CLIENT = @camp6, [USER MODIFIC] = @camp7, [NOW MODIFI] = GETDATE(), P_VERS_MODIF = @camp4 WHERE DOC_COMP = @camp2 AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()
                recSet.Close()

                ' The details are deleted by consec_id as it stands when this branch runs, then
                ' rebuilt from the list, so the list replaces them completely.
                Sql.CommandText = "Delete from [cr_table8det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
                Sql.Parameters.Clear()

                ' Same column layout as the insert loop; this loop sends no mail.
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text 'doc
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(2).Text)
                    val2 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    val3 = CDbl(rLbx_2.Items(i - 1).SubItems(4).Text)
                    val4 = CDbl(rLbx_2.Items(i - 1).SubItems(5).Text)
                    val5 = CDbl(rLbx_2.Items(i - 1).SubItems(6).Text)
                    If TB_22.Visible = True Then
                        val6 = CDbl(rLbx_2.Items(i - 1).SubItems(7).Text)
                    Else
                        val6 = 0
                    End If
                    If rLbx_2.Columns.Count > 8 Then
                        c2 = rLbx_2.Items(i - 1).SubItems(8).Text
                    Else
                        c2 = ""
                    End If

                    Me.Text = ".......INSERTING DATA TABLA8DET......"
                    Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) " &
                                        "values(" & consec_id & ", @camp5, @camp8, " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val2.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val4.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & val6.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp9)"
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = c2

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    recSet.Close()
                    Sql.Parameters.Clear()

                Next


                datConnection.Close()

                ' For an update, the message shows the edited document number from TextBox52, not
                ' consec.
                mensajefin = aviso19 & TextBox52.Text
                Me.Text = titulo
            End If

            ' Every outcome of the Yes branch ends here, including the two refusals, and then
            ' limpiar runs.
            MessageBox.Show(mensajefin, "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        ' Covers the No answer and the refusal branches, which do not close the connection
        ' themselves.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        Exit Sub
ERR:
        ' Parameters are cleared first so that a half-built statement does not leave stale values
        ' on the shared command.
        Sql.Parameters.Clear()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        ' The reader is closed before the connection is checked, the same order as in the normal
        ' path.
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        ' The error is shown and the method returns normally, so the caller cannot tell that the
        ' save failed.
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves an advance as a header with a single detail row whose only amount is val1 in VR_1.
    ''' Unlike sav_Cobro it needs no list rows and requires TB_14. It writes no version field, and
    ''' on update it changes only VR_1 of the details. val1 is not assigned here, so whatever value
    ''' it holds when the method is called is what gets saved.
    ''' </summary>
    Private Sub sav_Anticipo_Cl()
        On Error GoTo ERR

        ' duplicado is not tested anywhere in this method after this call.
        verduplicado()


        If TB_4.Text = "" Then
            MsgBox(aviso9 & " " & rLb_4.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If

        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        'VALIDACION VENTA VISIBLE MOD 54    
        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 & " " & rLb_15.Text & " " & aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' TB_14 is required here, and it is also checked by validacionSQL below.
        If TB_14.Text = "" Then
            MsgBox(aviso9 & " " & rLb_14.Text & " " & aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If


        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        ElseIf validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If

        conexionppal()

        'modificar venta existente

        Sql.CommandText = "Select DOCUMENT from [cr_table8] Where DOC_COMP = @camp2 AND COMPANY = @camp5"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader

        ' Clearing the parameters before reading HasRows is harmless, because the query has
        ' already run.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If

        recSet.Close()

        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 '256 + 32 + 4 'los colores de los botones + icono pregunta + botones si y no
        ' This routine always uses aviso36; it has no checkbox choice and never sends mail.
        Mensaje = aviso14 & aviso36
        Título = aviso13

        'Mostrar Mensaje : 
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = MsgBoxResult.Yes Then
            titulo = Me.Text
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            Me.Text = ".......RUN QUERY CONSEC......"

            'aca declaramos la consulta para el consecutivo
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table8] Where COMPANY = @camp5"
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()

            consec = recSet(0) + 1
            recSet.Close()
            Sql.Parameters.Clear()

            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA8......"
                ' This insert omits PLATAFORMA_VERSION, which sav_Cobro does write.
                Sql.CommandText = "insert into [cr_table8] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, NIT_CLIENT, USUARIO) " &
                                        "values(" & consec & ", @camp5, @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3, @camp6, @camp7)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()

                recSet.Close()


                Me.Text = ".......CONSULTING CONSEC......"
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table8] Where COMPANY = @camp5 AND DOC_COMP = @consec AND USUARIO = @camp7"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@consec", SqlDbType.Int).Value = CInt(consec)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                Sql.Parameters.Clear()

                Me.Text = ".......INSERTING DATA TABLA8DET......"
                ' One detail row: FACTURA 0, VR_2 to VR_6 all 0, TIP_CONS an empty string, and
                ' VR_1 = val1 with a point as the decimal separator. For example, 1500.75 is
                ' written as 1500.75.
                Sql.CommandText = "insert into [cr_table8det] (DOCUMENT, COMPANY, FACTURA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6, TIP_CONS) " &
                                    "values(" & consec_id & ", @camp5, " & 0.ToString & ", " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ",  '' )"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()
                Sql.Parameters.Clear()


                mensajefin = aviso20 & consec.ToString()

                'Inicializar Valores
                Mensaje = aviso27
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)

                If Respuesta = MsgBoxResult.Yes Then
                    imp()
                End If

                datConnection.Close()
                consec = consec + 1

            ElseIf InStr(1, permisos, "11S", 1) = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE8......"
                ' This update sets no P_VERS_MODIF, unlike the one in sav_Cobro.
                Sql.CommandText = "Update [cr_table8] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3, NIT_CLIENT = @camp6, [NOW MODIFI] = GETDATE(), [USER MODIFIC] = @camp7 WHERE DOC_COMP = @camp2 AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......UPDATING DATA TABLE8DET......"
                ' Only VR_1 is changed, in the rows whose DOCUMENT equals consec_id. If no row
                ' matches, nothing changes and no error is raised.
                Sql.CommandText = "Update [cr_table8det]  Set VR_1 = " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE DOCUMENT =  " & consec_id & " And COMPANY = @camp5"
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader

                recSet.Close()
                Sql.Parameters.Clear()

                datConnection.Close()

                mensajefin = aviso19 & TextBox52.Text
                Me.Text = titulo
            End If

            ' As in sav_Cobro, the message is shown for every Yes outcome, and then the form is
            ' cleared.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        ' Covers the No answer and the refusal branches, which leave the connection open.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        Exit Sub
ERR:
        ' The same cleanup as in sav_Cobro: parameters, cursor and caption, then reader and
        ' connection.
        Sql.Parameters.Clear()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        ' The error is reported but not raised again, so the caller continues as if the save had
        ' ended.
        MsgBox("error " & Err.Description)
    End Sub

End Class
