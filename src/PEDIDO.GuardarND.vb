' Saves the rows of the rLbx_2 list as one document: a header row plus one detail row per list
' item, in cr_table17/cr_table17det (sav_ND) or cr_table19/cr_table19det2 (sav_Pago2). Both
' routines follow the same path: validate, check whether TextBox52 names an existing DOC_COMP, ask
' for confirmation, compute the next DOC_COMP, then either insert a new header and its details or
' rewrite an existing one. They share form-level state (the Sql command, datConnection, recSet,
' modific, modificando, consec, consec_id and the c/val scratch fields), so each command clears
' its parameters and closes its reader before the next one runs. Option Compare Text makes the
' string comparisons below, such as modific = "SI", case-insensitive.
Option Compare Text

Imports System.Globalization

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the list as a cr_table17 header with cr_table17det details, or rewrites the details
    ''' of an existing DOC_COMP when modificando is "S".
    ''' </summary>
    Private Sub sav_ND()
        ' Any runtime error, including a database exception, jumps to error_, which restores the
        ' cursor and caption and closes the reader and connection.
        On Error GoTo error_
        ' An empty list stops the save before any database work.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' CB_30 is only required while it is visible; a hidden combo passes with any text.
        If CB_30.Text = "" And CB_30.Visible Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus() : Exit Sub
        End If

        ' Each field is checked in turn and the first one that validacionSQL flags gets the focus,
        ' so only one problem is reported per attempt.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then TB_10.Focus() : Exit Sub
        If validacionSQL(TextBox52.Text, av_154) = True Then TextBox52.Focus() : Exit Sub
        If validacionSQL(CB_30.Text, av_154) = True Then CB_30.Focus() : Exit Sub

        Call conexionppal()

        ' Only HasRows is used: any row with this DOC_COMP for the company turns the save into a
        ' modification, and the selected columns are never read.
        Sql.CommandText = "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table17] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared right after execution because the same Sql object is reused, and
        ' a leftover @camp1 would collide with the next command's parameters.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        ' The reader must be closed before the next ExecuteReader on the same connection, which
        ' allows one open reader by default.
        recSet.Close()
        ' DefaultButton2 makes No the default, so pressing Enter cancels the save.
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        ' rChB_1 only chooses the second half of the confirmation text; it does not change what is
        ' written here.
        If rChB_1.Checked Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If

        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            ' The caption is saved so the progress captions set below can be undone on both the
            ' normal exit and the error exit.
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor

            '##################################################################################
            'Tabla maestro de compras
            '##################################################################################
            Me.Text = ".......RUN QUERY CONSEC......"
            ' The next DOC_COMP is the company's highest plus one: a max of 41 gives 42, and an
            ' empty table gives IsNull 0 and so 1. It is computed on the update path too, where it
            ' is not written.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then


                ' The combo is set to NumBanco, the same value stored as BANK through @camp3.
                CB_30.Text = NumBanco
                '18/11/2019
                Me.Text = ".......INSERTING DATA TABLA17......"
                ' Numbers go into the text through ToString with the invariant culture, so the
                ' decimal separator is always a period.
                Sql.CommandText = "insert into [cr_table17] (DOC_COMP, COMPANY, [OBSERV], BANK, TOTAL_ND," &
                "PROVEEDOR, IVA,[VR_1],[VR_2], FORMA_PAGO) values(" &
                consec & ", '" & codempresa & "', @camp1, @camp3, " & pagtotal.ToString(CultureInfo.InvariantCulture) & ",@camp4, " & porc_iva.ToString(CultureInfo.InvariantCulture) & "," & rte_fte.ToString(CultureInfo.InvariantCulture) & ", " & rte_iva.ToString(CultureInfo.InvariantCulture) & ", @camp5); Select SCOPE_IDENTITY()"

                ' Maps OBSERV to the trimmed TB_10, BANK to NumBanco, PROVEEDOR to the Lb_12 label
                ' and FORMA_PAGO to NumForma_pago.
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' DOCUMENT is not in the insert column list, so the database fills it. The insert
                ' returns the DOCUMENT it generated, which is the new header's key for its detail
                ' rows.
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()

                ' Items are zero-based, hence i - 1. Column 1 gives COMPRA, column 2 with the
                ' company code prefixed gives PTO, column 5 gives PRECIO and column 4 gives CANT.
                For i As Integer = 1 To rLbx_2.Items.Count

                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(5).Text
                    val4 = rLbx_2.Items(i - 1).SubItems(4).Text
                    ' Column 7 is only read when the list has more than seven columns, which
                    ' avoids an out-of-range index on narrower lists.
                    If rLbx_2.Columns.Count > 7 Then c4 = rLbx_2.Items(i - 1).SubItems(7).Text Else c4 = ""

                    '----OC SIN RECIBO
                    If val4 = 0 Then
                        ' A zero quantity is replaced by the highest DOC_COMP among non-annulled
                        ' cr_table16 documents whose detail has this PTO, or by 0 if there are
                        ' none. For example, matches 7 and 12 give 12. The PTO match uses c3, the
                        ' code without the company prefix.
                        Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp1 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Read()
                        val4 = recSet(0)
                        recSet.Close()
                    End If

                    Me.Text = ".......INSERTING DATA TABLA17DET......"
                    ' Each detail row is keyed by consec_id, the DOCUMENT returned by the header
                    ' insert, and VR_3 is always written as 0.
                    Sql.CommandText = "insert into [cr_table17det] ([DOCUMENT],[COMPANY]," &
                    "[COMPRA],[PTO],[PRECIO],[CANT],[VR_3]) values(" & consec_id &
                        ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString(CultureInfo.InvariantCulture) & "," & val4.ToString(CultureInfo.InvariantCulture) & ", " & 0.ToString & ")"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                Next

                ' The completion message reports consec, the DOC_COMP, not the generated DOCUMENT.
                mensajefin = aviso20 & consec.ToString

                Mensaje = aviso27
                Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                ' Printing is only offered for a new document, and imp() runs before datConnection
                ' is closed.
                If Respuesta = MsgBoxResult.Yes Then
                    imp()
                End If
                datConnection.Close()
                ' Advancing consec only affects form state, because the next save recomputes it
                ' from the table.
                consec = consec + 1
            Else
                ' For an existing document, an empty modificando writes nothing and only sets the
                ' av_335 message. Only "S" rewrites the document, and any other value also writes
                ' nothing.
                If modific = "SI" And modificando = "" Then

                    mensajefin = av_335

                ElseIf modific = "SI" And modificando = "S" Then


                    '18/11/2019
                    Me.Text = ".......UPDATING DATA TABLE17......"
                    ' The header is matched by the DOC_COMP in TextBox52 plus the company. It
                    ' updates the same fields as the insert except PROVEEDOR, which keeps its
                    ' stored value.
                    Sql.CommandText = "Update [cr_table17] Set [OBSERV] = @camp1, " &
                        "TOTAL_ND = " & pagtotal.ToString(CultureInfo.InvariantCulture) & ", IVA = " & porc_iva.ToString(CultureInfo.InvariantCulture) & ",[VR_1] = " & rte_fte.ToString(CultureInfo.InvariantCulture) & ",[VR_2] = " & rte_iva.ToString(CultureInfo.InvariantCulture) & ", " &
                        "BANK =  @camp3,FORMA_PAGO = @camp4 WHERE DOC_COMP = @camp2 And COMPANY = '" & codempresa & "'"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' All detail rows with DOCUMENT equal to consec_id are deleted and then
                    ' rebuilt from the list, so the stored details end up matching the list
                    ' exactly instead of being merged.
                    Sql.CommandText = "Delete from [cr_table17det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    recSet.Close()

                    ' Reads the same columns as the insert loop, with the same zero-quantity
                    ' lookup.
                    For i As Integer = 1 To rLbx_2.Items.Count

                        c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                        c2 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                        c3 = rLbx_2.Items(i - 1).SubItems(2).Text
                        val1 = rLbx_2.Items(i - 1).SubItems(5).Text
                        val4 = rLbx_2.Items(i - 1).SubItems(4).Text
                        If rLbx_2.Columns.Count > 7 Then c4 = rLbx_2.Items(i - 1).SubItems(7).Text Else c4 = ""

                        '----OC SIN RECIBO
                        If val4 = 0 Then
                            Sql.CommandText = "SELECT ISNULL(MAX(A16.DOC_COMP),0) FROM cr_table16 A16, cr_table16det B16 whEre A16.company = '" & codempresa & "' AND A16.DOCUMENT = B16.DOCUMENT AND B16.PTO = @camp1 AND B16.COMPANY = A16.COMPANY AND (A16.ANNUL IS NULL OR A16.ANNUL <> 'S')"
                            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                            Sql.Connection = datConnection
                            recSet = Sql.ExecuteReader
                            Sql.Parameters.Clear()
                            recSet.Read()
                            val4 = recSet(0)
                            recSet.Close()
                        End If

                        ' A row with a blank purchase code takes the code from the first list row.
                        If c1 = "" Then c1 = rLbx_2.Items(0).SubItems(1).Text

                        '18/11/2019
                        Me.Text = ".......INSERTING DATA TABLA17DET......"
                        Sql.CommandText = "insert into [cr_table17det] ([DOCUMENT],[COMPANY]," &
                            "[COMPRA],[PTO],[PRECIO],[CANT],[VR_3]) values(" & consec_id &
                            ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString(CultureInfo.InvariantCulture) & ", " & val4.ToString(CultureInfo.InvariantCulture) & ", " & 0.ToString & ")"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next

                    datConnection.Close()
                    ' On update the message reports the DOC_COMP typed in TextBox52.
                    mensajefin = aviso19 & TextBox52.Text

                End If

            End If
            ' Shown after every confirmed save, including the av_335 case where nothing was
            ' written; limpiar() runs after the message is dismissed.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        ' Also closes the connection when the user answered No and no save ran.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default  'mod cursor
        Me.Text = titulo
        Exit Sub
' Clears the parameters so the shared command is clean for the next call, closes any open reader
' and connection, then shows Err.Description. Rows written before the failure stay in the
' database, since these commands run without a transaction.
error_:

        Me.Cursor = Cursors.Default  'mod cursor
        Me.Text = titulo

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Writes the list as a cr_table19 header with cr_table19det2 details. It follows the same flow
    ''' as sav_ND, but without SQL-text validation, and updating an existing document also requires
    ''' the "11S" permission.
    ''' </summary>
    Private Sub sav_Pago2()

        On Error GoTo error_

        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If CB_30.Text = "" And CB_30.Visible Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus() : Exit Sub
        End If

        Call conexionppal()

        ' Any cr_table19 row with this DOC_COMP for the company marks the save as a modification.
        Sql.CommandText = "Select DOCUMENT from [cr_table19] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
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
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        If rChB_1.Checked Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor  'mod cursor

            '##################################################################################
            'Tabla maestro de compras
            '##################################################################################
            Me.Text = ".......RUN QUERY CONSEC......"
            ' Next DOC_COMP is the company's highest in cr_table19 plus one, or 1 when there is
            ' none.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA19......"
                ' FECHAPAGO is written as fecha_pago in yyyy/MM/dd form. BANK is the company code
                ' joined to the CB_30 text, and TIP_COMP comes from Lb_15.
                Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK,TIP_COMP) values(" &
                consec & ", '" & codempresa & "', @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp2,@camp3); Select SCOPE_IDENTITY()"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ' The insert returns the DOCUMENT it generated, the key of the detail rows.
                recSet.Read()
                ' consec_id keeps the generated DOCUMENT in form state for the detail inserts
                ' below.
                consec_id = recSet(0)
                recSet.Close()

                ' fecha_pago is reassigned from each row's column 1, so after the loop it holds
                ' the last row's date.
                For i As Integer = 1 To rLbx_2.Items.Count

                    fecha_pago = rLbx_2.Items(i - 1).SubItems(1).Text
                    ' Columns 2 and 4 get the company code prefixed and become PROVEEDOR and
                    ' CUENTA. Column 6 becomes FACTURA, and columns 7 to 9 fill VR_1 to VR_3.
                    c1 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                    c2 = codempresa & rLbx_2.Items(i - 1).SubItems(4).Text
                    c3 = rLbx_2.Items(i - 1).SubItems(6).Text
                    val1 = rLbx_2.Items(i - 1).SubItems(7).Text
                    val2 = rLbx_2.Items(i - 1).SubItems(8).Text
                    val3 = rLbx_2.Items(i - 1).SubItems(9).Text

                    Me.Text = ".......INSERTING DATA TABLA19DET2......"
                    ' VR_4 to VR_6 are always written as 0.
                    Sql.CommandText = "insert into [cr_table19det2] (DOCUMENT, COMPANY, FECHAPAGO, FACTURA, PROVEEDOR, CUENTA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6) values(" & consec_id & ", '" & codempresa &
                        "', '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp1, @camp2, @camp3, " & val1.ToString & ", " & val2.ToString & ", " & val3.ToString & ", 0, 0, 0)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                Next
                mensajefin = aviso20 & consec.ToString

                Mensaje = aviso27
                Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                Título = "PRINT"
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.Yes Then
                    imp()
                End If
                ' The connection is closed only after the optional print has run.
                datConnection.Close()
                consec = consec + 1
            Else
                ' This is the existing-document path. If permisos lacks "11S", nothing is written
                ' and av_100 is shown, whatever modificando holds, because the permission is
                ' checked first.
                If InStr(1, permisos, "11S", CompareMethod.Text) = 0 Then
                    mensajefin = av_100

                ElseIf modific = "SI" And modificando = "" Then
                    mensajefin = av_335

                ElseIf modific = "SI" And modificando = "S" Then

                    Me.Text = ".......UPDATING DATA TABLE19......"
                    ' The header keeps its DOCUMENT; only OBSERV, FECHAPAGO and BANK change,
                    ' matched by the DOC_COMP in TextBox52.
                    Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp2 " &
                        "WHERE DOC_COMP = @camp3 AND COMPANY = '" & codempresa & "'"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    ' Deleting every detail row for consec_id before reinserting makes the stored
                    ' details equal to the current list.
                    Sql.CommandText = "Delete from [cr_table19det2] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    recSet.Close()

                    ' Rebuilds the details with the same column mapping as the insert path, again
                    ' overwriting fecha_pago row by row.
                    For i As Integer = 1 To rLbx_2.Items.Count

                        fecha_pago = rLbx_2.Items(i - 1).SubItems(1).Text
                        c1 = codempresa & rLbx_2.Items(i - 1).SubItems(2).Text
                        c2 = codempresa & rLbx_2.Items(i - 1).SubItems(4).Text
                        c3 = rLbx_2.Items(i - 1).SubItems(6).Text
                        val1 = rLbx_2.Items(i - 1).SubItems(7).Text
                        val2 = rLbx_2.Items(i - 1).SubItems(8).Text
                        val3 = rLbx_2.Items(i - 1).SubItems(9).Text

                        Me.Text = ".......INSERTING DATA TABLA19DET2......"
                        Sql.CommandText = "insert into [cr_table19det2] (DOCUMENT, COMPANY, FECHAPAGO, FACTURA, PROVEEDOR, CUENTA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6) values(" & consec_id & ", '" & codempresa &
                            "', '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp1, @camp2, @camp3, " & val1.ToString & ", " & val2.ToString & ", " & val3.ToString & ", 0, 0, 0)"
                        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                        Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                        Sql.Connection = datConnection
                        recSet = Sql.ExecuteReader
                        Sql.Parameters.Clear()
                        recSet.Close()

                    Next
                    datConnection.Close()
                    mensajefin = aviso19 & TextBox52.Text
                    ' Restores the caption early; the normal exit below sets it again.
                    Me.Text = titulo
                End If
            End If
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        ' Closes the connection on paths that did not close it, such as a No answer or the
        ' permission refusal.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default  'mod cursor
        Me.Text = titulo
        Exit Sub
' Same recovery as in sav_ND: restore cursor and caption, clear parameters, close reader and
' connection, report the error text.
error_:

        Me.Cursor = Cursors.Default  'mod cursor
        Me.Text = titulo

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)

    End Sub

End Class
