' Saves three kinds of documents from the order form: an advance payment (a header row in
' cr_table19 and one detail row in cr_table19det), stock-adjustment lines in cr_table18, and
' crossing lines in cr_table8det_cr. Each save method checks its inputs with validacionSQL, opens
' the shared connection through conexionppal, and looks up the entered document to set modific to
' "SI" (update) or "NO" (new). After the user confirms, it either inserts the rows or, when the
' permission and modificando allow it, rewrites them. All three reuse the form-level Sql command,
' recSet reader and datConnection, so each step clears parameters and closes the reader before the
' next command runs. Option Compare Text makes string tests such as modific = "SI"
' case-insensitive.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves or updates an advance payment. TB_4, TB_14 and CB_30 (while CB_30 is visible) must be
    ''' filled, and the free-text fields must pass validacionSQL. The amount written to the detail
    ''' row is taken from val1 and the payment date from fecha_pago, which are set elsewhere on the
    ''' form.
    ''' </summary>
    Private Sub sav_Anticipo_Pv()

        On Error GoTo MERR
        verduplicado()
        If TB_4.Text = "" Then
            MsgBox(aviso9 + " " + rLb_4.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If
        ' The bank combo is required only while it is shown, so a hidden, empty CB_30 still lets
        ' the save go on.
        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        If TB_14.Text = "" Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        ' A True result from validacionSQL rejects the text. The save stops with focus on the
        ' offending field, and no connection has been opened yet.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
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
        ' Looks up TextBox52 as a DOC_COMP for this company. Any matching row turns the save into
        ' a modification and warns the user with aviso15.
        Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOC_COMP = @camp2 AND COMPANY = @emp"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' The single Sql command is reused for every statement, so its parameters are cleared
        ' right after each execute. Otherwise the next Parameters.Add with the same name would
        ' collide.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()
        ' vbDefaultButton2 makes "No" the default answer, so pressing Enter does not save by
        ' accident.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14 + aviso36
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' The next consecutive number is the company's highest DOC_COMP plus one. IsNull turns
            ' an empty table into 0, so the first document gets 1. If the maximum is 41, consec
            ' becomes 42.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA19......"
                ' DOC_COMP is the freshly computed consec, and the date is written as a yyyy/MM/dd
                ' literal. BANK stores the company code joined to the combo text: "01" and "BC"
                ' give "01BC".
                Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK, TIP_COMP) values(" & consec & ", @emp, @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3, @tipcomp); Select SCOPE_IDENTITY()"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@tipcomp", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' The DOCUMENT returned by the header insert is taken as the key of the header just
                ' inserted and becomes the detail's foreign key.
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                Me.Text = ".......INSERTING DATA TABLA19DET......"
                ' Only VR_1 carries a value (val1); COMPRA and VR_2–VR_5 are fixed at zero and
                ' TIPO is empty. The invariant culture keeps the decimal point as a dot whatever
                ' the Windows locale, so 1250.5 is written as 1250.5, not 1250,5.
                Sql.CommandText = "insert into [cr_table19det] (DOCUMENT, COMPANY, COMPRA, VR_1, VR_2, VR_3, VR_4, VR_5,TIPO) values(" & consec_id & ", @emp, " & 0.ToString & ", " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", " & 0.ToString & ", '')"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                ' The confirmation shows the number just used, before consec is advanced below.
                mensajefin = aviso20 & consec.ToString
                Mensaje = aviso27
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    imp()
                End If
                datConnection.Close()
                consec = consec + 1
            ElseIf (InStr(1, permisos, "11S", CompareMethod.Text) = 0) Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE19......"
                ' The header keeps its DOC_COMP. Only observation, payment date, bank and type are
                ' rewritten, using the same formats as the insert.
                Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3, TIP_COMP = @tipcomp WHERE DOC_COMP = @camp2 AND COMPANY = @emp"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@tipcomp", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Me.Text = ".......UPDATING DATA TABLE19DET......"
                ' Only VR_1 of the detail is changed. The other detail columns keep what the
                ' insert wrote.
                Sql.CommandText = "Update [cr_table19det]  Set VR_1 = " & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE DOCUMENT =  " & consec_id & " And COMPANY = @emp"
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
                Me.Text = titulo
            End If
            ' Reached by every confirmed branch (insert, no permission, not editing, update), so
            ' the user always sees mensajefin before limpiar resets the form.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If
        ' Covers the path where the user answered No, which leaves the connection opened by
        ' conexionppal still open.
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
' Error handler: it clears leftover parameters so the next save starts clean, restores cursor and
' caption, then closes any open reader and the connection before showing the error text.
MERR:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If (recSet.IsClosed) = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves the adjustment lines listed in rLbx_2 as rows of cr_table18 that share one DOC_COMP.
    ''' An existing document is replaced inside a transaction.
    ''' </summary>
    Private Sub sav_Ajuste()
        On Error GoTo MERR
        ' An adjustment with no lines is rejected before anything touches the database.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select DOCUMENT from [cr_table18] Where DOC_COMP = @camp1 AND COMPANY = @emp"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"
            ' Same numbering rule as the advance payment, but taken over cr_table18: the highest
            ' DOC_COMP plus one, or 1 when the company has none.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table18] Where COMPANY = @emp"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then
                ' The loop runs 1..Count while indexing Items(i - 1). The 1-based i is also stored
                ' as ORDENPTOS, so the rows keep their list order numbered from 1.
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val3 = rLbx_2.Items(i - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                    ' A zero in the COMPRA column means no purchase was given. It is then filled
                    ' with the latest non-annulled cr_table16 document containing that PTO, or
                    ' stays 0 when none exists.
                    If val3 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = @emp AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp4 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val3 = recSet(0)
                        recSet.Close()
                    End If
                    Me.Text = ".......INSERTING DATA TABLA18......"
                    ' Every line gets the same consec as DOC_COMP. PRECIO and VR_3 are always 0,
                    ' CANT comes from the fourth sub-item, and the warehouse comes from CB_45.
                    Sql.CommandText = "insert into [cr_table18] (DOC_COMP, COMPANY, COMPRA, PTO, PRECIO, CANT, VR_3, OBSERV, USUARIO, ORDENPTOS, BODEGA) values(" & consec & ", @emp, " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4, 0, " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", 0, @camp1, @usu, " & CStr(i) & ", @camp17)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                mensajefin = aviso20 & consec.ToString
                datConnection.Close()
                consec = consec + 1
            ElseIf (InStr(1, permisos, "37S", CompareMethod.Text) = 0) Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' Existing lines are deleted and re-inserted rather than updated, because the list
                ' may have gained or lost rows. The transaction makes the delete and all inserts
                ' succeed or fail together, and MERR rolls it back on error.
                Sql.Transaction = datConnection.BeginTransaction()
                Sql.CommandText = "Delete from [cr_table18] where DOC_COMP = @camp2 AND COMPANY = @emp"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val3 = rLbx_2.Items(i - 1).SubItems(3).Text
                    val5 = rLbx_2.Items(i - 1).SubItems(4).Text
                    If val3 = 0 Then
                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = @emp AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp4 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val3 = recSet(0)
                        recSet.Close()
                    End If
                    Me.Text = ".......INSERTING DATA TABLA18......"
                    ' On modification the original DOC_COMP from TextBox52 is kept. The user goes
                    ' to [USER MODIFIC] with the server time in [NOW MODIFI], instead of USUARIO.
                    Sql.CommandText = "insert into [cr_table18] (DOC_COMP, COMPANY, COMPRA, PTO, PRECIO, CANT, VR_3, OBSERV, [USER MODIFIC],[NOW MODIFI],ORDENPTOS, BODEGA) values(@camp2, @emp, " & val3.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", @camp4, 0, " & val5.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", 0, @camp1, @usu, getdate(), " & CStr(i) & ", @camp17)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp17", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                Sql.Transaction.Commit()
                ' Clearing the transaction keeps later commands on the shared Sql object from
                ' being bound to a finished transaction.
                Sql.Transaction = Nothing

                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If
            ' limpiar runs both before and after the message box, so the form is already cleared
            ' while the message is on screen.
            limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
MERR:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If (recSet.IsClosed) = False Then
            recSet.Close()
        End If
        ' After Commit or Rollback a SqlTransaction's Connection becomes Nothing. This test
        ' therefore rolls back only a transaction that is still pending.
        If Sql.Transaction IsNot Nothing AndAlso Sql.Transaction.Connection IsNot Nothing Then
            Sql.Transaction.Rollback()
        End If
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Saves the crossing lines in rLbx_2 to cr_table8det_cr. Each row supplies invoice, type,
    ''' amount and the target DOCUMENT; an existing set of lines is replaced inside a transaction.
    ''' </summary>
    Private Sub sav_cruce_cl()
        On Error GoTo MERR
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        conexionppal()
        ' An empty TextBox52 skips the lookup and is always treated as a new crossing.
        If TextBox52.Text = "" Then
            modific = "NO"
        Else
            ' The join with cr_table8det_cr means modific becomes "SI" only when document
            ' TextBox52 already has at least one crossing line, not merely a header.
            Sql.CommandText = "Select A8.[DOC_COMP] from [cr_table8] A8, [cr_table8det_cr]
                C8 where A8.DOCUMENT = C8.DOCUMENT And A8.COMPANY =  @emp And A8.DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                modific = "SI"
                MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
            Else
                modific = "NO"
            End If
            recSet.Close()

        End If
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            If modific = "NO" Then
                ' Sub-items 1 to 4 of each row map to FACTURA, TIP_CONS, VR_1 and DOCUMENT. The
                ' target document is taken per row rather than from TextBox52.
                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(3).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    Sql.CommandText = "insert into [cr_table8det_cr] (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO ) values(@camp6, @emp, @camp4, @camp5," & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",@usu)"
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                ' The completion message is built from ant_select rather than from a consecutive
                ' number.
                mensajefin = aviso20 & ant_select
                datConnection.Close()
                consec = consec + 1
            ElseIf (InStr(1, permisos, "37S", CompareMethod.Text) = 0) Then
                mensajefin = av_100
            ElseIf modific = "SI" Then
                ' The delete key is read from the first row's fourth sub-item. Lines of any other
                ' document that appear in later rows are not deleted before they are inserted.
                c3 = rLbx_2.Items(0).SubItems(4).Text
                Sql.Transaction = datConnection.BeginTransaction()
                Sql.CommandText = "Delete from [cr_table8det_cr] where DOCUMENT = @camp6 AND COMPANY = @emp"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                For i As Integer = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(3).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    Sql.CommandText = "insert into [cr_table8det_cr] (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO ) values(@camp6, @emp, @camp4, @camp5," & val1.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",@usu)"
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@usu", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next
                ' Commit makes the delete and the re-inserts visible together. Resetting
                ' Transaction lets the shared command run outside a transaction again.
                Sql.Transaction.Commit()
                Sql.Transaction = Nothing
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If
            limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Exit Sub
' Same cleanup as the adjustment handler: clear parameters, restore the UI, close the reader, roll
' back a still-pending transaction and close the connection before reporting Err.Description.
MERR:
        Sql.Parameters.Clear()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        If (recSet.IsClosed) = False Then
            recSet.Close()
        End If
        If Sql.Transaction IsNot Nothing AndAlso Sql.Transaction.Connection IsNot Nothing Then
            Sql.Transaction.Rollback()
        End If
        Sql.Transaction = Nothing
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
End Class
