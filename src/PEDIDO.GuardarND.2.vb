' Saves the document built in the rLbx_2 list into SQL Server tables: sav_ND writes a header to
' cr_table17 and lines to cr_table17det, and sav_Pago2 writes a header to cr_table19 and lines to
' cr_table19det2. Both follow the same path: check the form, open the shared connection, look up
' TextBox52's number for company codempresa to set modific, ask for confirmation, then either
' insert a new header and its lines or, when modific is "SI" and modificando is "S", update the
' header, delete its lines and re-insert them from the list. They share form-level state: the Sql
' command, the recSet reader, datConnection, consec, consec_id and the scratch fields c1–c4 and
' val1–val4. Every command clears Sql.Parameters after it runs, so the next command can reuse
' names such as @camp1 without a duplicate-parameter error.
Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ControlChars


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

#Region "Declaration"
#End Region

    ''' <summary>
    ''' Saves the current list as a cr_table17 document. On any runtime error control jumps to Err_,
    ''' which restores the cursor and caption, clears parameters and closes the reader and
    ''' connection.
    ''' </summary>
    Private Sub sav_ND()
        Dim I, X As Integer
        On Error GoTo Err_
        ' The list must have at least one row. CB_30 is required only while it is visible.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        ' A True result from validacionSQL stops the save and focuses that field. The checks run
        ' in order TB_10, TextBox52, CB_30, so only the first field that fails is reported.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        ElseIf validacionSQL((TextBox52.Text), av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        ElseIf validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If
        conexionppal()
        ' Only HasRows is used here. Any header with DOC_COMP equal to TextBox52 for this company
        ' makes modific "SI", which marks an existing document. The selected columns are never
        ' read.
        Sql.CommandText = "Select DOCUMENT,FORMA_PAGO,BANK from [cr_table17] Where DOC_COMP = @camp1 AND COMPANY = '" & codempresa & "'"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Parameters are cleared as soon as the reader is created. The reader itself must be
        ' closed before the next command, because SqlClient allows one open reader per connection
        ' unless MARS is enabled.
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation, "CalvaTo")
        Else
            modific = "NO"
        End If
        recSet.Close()
        Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
        ' rChB_1 decides which text is appended to the confirmation message.
        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If
        Título = aviso13

        ' DefaultButton2 makes No the default. Any answer other than Yes skips every write and
        ' goes straight to the cleanup after the If.
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            ' The caption is saved here so that both the normal exit and Err_ can put it back
            ' after the progress captions below.
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' The next number is the company's highest DOC_COMP plus one. IsNull yields 0 when the
            ' company has no rows, so its first document is 1. If the highest is 41, consec
            ' becomes 42.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table17] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            ' Three outcomes follow: a new document is inserted, an existing one only gets a
            ' message, or an existing one is rewritten when modificando is "S".
            If modific = "NO" Then
                CB_30.Text = NumBanco

                Me.Text = ".......INSERTING DATA TABLA17......"

                ' The numeric totals pagtotal, porc_iva, rte_fte and rte_iva are concatenated as
                ' text with ToString, while the free text goes in as parameters. ExecuteReader is
                ' used even for writes, and each reader is closed straight away.
                Sql.CommandText = "insert into [cr_table17] (DOC_COMP, COMPANY, [OBSERV], BANK, TOTAL_ND,PROVEEDOR, IVA,[VR_1],[VR_2], FORMA_PAGO) values(" & consec & ", " & "'" & codempresa & "'" & ", @camp1, @camp3, " & pagtotal.ToString & ",@camp4, " & porc_iva.ToString & "," & rte_fte.ToString & ", " & rte_iva.ToString & ", @camp5)"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = NumForma_pago

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' consec_id is read back as the company's highest DOCUMENT after the insert. It
                ' becomes the DOCUMENT value of every detail row below.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table17] Where COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                ' X runs from 1 to the row count and the code indexes row X-1. Subitem 1 is
                ' COMPRA, subitem 2 is the PTO code, subitem 5 is the price and subitem 4 is the
                ' quantity. c2 prefixes the code with codempresa for storage, and c3 keeps it bare
                ' for the lookup below.
                I = rLbx_2.Items.Count
                X = 1
                Do While X <= I
                    c1 = rLbx_2.Items(X - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items(X - 1).SubItems(2).Text
                    c3 = rLbx_2.Items(X - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(X - 1).SubItems(5).Text
                    val4 = rLbx_2.Items(X - 1).SubItems(4).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items(X - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If

                    ' When the quantity column reads 0, val4 is replaced by the highest DOC_COMP
                    ' of a non-annulled cr_table16 document whose detail has this bare PTO. ANNUL
                    ' counts as non-annulled when it is null or anything other than 'S'. If no
                    ' such document exists, the result is 0.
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

                    Me.Text = ".......INSERTING DATA TABLA17DET......"

                    ' Price and quantity are concatenated as text, and VR_3 is always written as
                    ' 0.
                    Sql.CommandText = "insert into [cr_table17det] ([DOCUMENT],[COMPANY],[COMPRA],[PTO],[PRECIO],[CANT],[VR_3]) values(" & consec_id & ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString & "," & val4.ToString & ", " & 0.ToString & ")"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    X += 1
                Loop
                ' mensajefin reports the DOC_COMP just used, before consec is advanced.
                mensajefin = aviso20 & consec.ToString
                Mensaje = aviso27
                Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                Título = "PRINT"

                ' Answering Yes calls imp. Answering No prints nothing.
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.No Then

                Else
                    imp()
                End If
                ' The connection is closed here, so the State check after the If finds it already
                ' closed.
                datConnection.Close()
                consec += 1
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE17......"

                ' The header is located by the number typed in TextBox52. Totals are concatenated
                ' the same way as in the insert.
                Sql.CommandText = "Update [cr_table17] Set [OBSERV] = @camp1, TOTAL_ND = " & pagtotal.ToString & ", IVA = " & porc_iva.ToString & ",[VR_1] = " & rte_fte.ToString & ",[VR_2] = " & rte_iva.ToString & ", BANK =  @camp3,FORMA_PAGO = @camp4 WHERE DOC_COMP = @camp2 And COMPANY = '" & codempresa & "'"

                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = NumBanco
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = NumForma_pago
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                ' All detail rows for consec_id are deleted and then rebuilt from the list. This
                ' branch does not assign consec_id, so it uses whatever value the form field
                ' already holds.
                Sql.CommandText = "Delete from [cr_table17det] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                I = rLbx_2.Items.Count
                X = 1
                Do While X <= I
                    c1 = rLbx_2.Items(X - 1).SubItems(1).Text
                    c2 = codempresa & rLbx_2.Items(X - 1).SubItems(2).Text
                    c3 = rLbx_2.Items(X - 1).SubItems(2).Text
                    val1 = rLbx_2.Items(X - 1).SubItems(5).Text
                    val4 = rLbx_2.Items(X - 1).SubItems(4).Text
                    If rLbx_2.Columns.Count > 7 Then
                        c4 = rLbx_2.Items(X - 1).SubItems(7).Text
                    Else
                        c4 = ""
                    End If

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
                    ' In this loop, a row with an empty COMPRA takes the value from the first row
                    ' of the list.
                    If c1 = "" Then
                        c1 = rLbx_2.Items(0).SubItems(1).Text
                    End If
                    Me.Text = ".......INSERTING DATA TABLA17DET......"

                    Sql.CommandText = "insert into [cr_table17det] ([DOCUMENT],[COMPANY],[COMPRA],[PTO],[PRECIO],[CANT],[VR_3]) values(" & consec_id & ", '" & codempresa & "', @camp1, @camp2, " & val1.ToString & ", " & val4.ToString & ", " & 0.ToString & ")"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()

                    X += 1
                Loop

                datConnection.Close()
                ' The message reports the edited document's number from TextBox52, not consec.
                mensajefin = aviso19 & TextBox52.Text
            End If
            ' One message closes all three branches, and then limpiar runs.
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
' Resets the UI and database state so the form can be used again after a failure. The reader is
' closed only if it is still open.
Err_:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        ' Turns off the handler set at the start of the method.
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Saves the list as a cr_table19 payment document through the same check, confirm,
    ''' insert-or-rewrite flow as sav_ND. Here BANK is stored as codempresa followed by CB_30's
    ''' text. The header also carries FECHAPAGO and TIP_COMP, and editing an existing document needs
    ''' "11S" in permisos.
    ''' </summary>
    Private Sub sav_Pago2()
        Dim I, X As Integer
        On Error GoTo Err_
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        ElseIf CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 & " " & rLb_30.Text & " " & aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If
        conexionppal()
        ' Same existence test as in sav_ND, against cr_table19. Here there is no validacionSQL
        ' step before it.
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
        If rChB_1.Checked = True Then
            Mensaje = aviso14 & aviso35
        Else
            Mensaje = aviso14 & aviso36
        End If
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = MsgBoxResult.Yes Then
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY CONSEC......"

            ' The next DOC_COMP is the highest for the company plus one, with 0 when there are
            ' none.
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table19] Where COMPANY = '" & codempresa & "'"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            consec = recSet(0) + 1
            recSet.Close()

            If modific = "NO" Then
                Me.Text = ".......INSERTING DATA TABLA19......"

                ' FECHAPAGO is formatted as yyyy/MM/dd inside the SQL text. Parameters are matched
                ' by name, so their order of addition does not matter.
                Sql.CommandText = "insert into [cr_table19] (DOC_COMP, COMPANY, [OBSERV], FECHAPAGO, BANK,TIP_COMP) values(" & consec & ", " & "'" & codempresa & "', @camp1, '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp3,@camp4)"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_15.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Me.Text = ".......CONSULTING CONSEC......"
                ' The new header's DOCUMENT is taken as the company's highest DOCUMENT and reused
                ' for every line.
                Sql.CommandText = "Select IsNull(Max(DOCUMENT),0) from [cr_table19] Where COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Read()
                consec_id = recSet(0)
                recSet.Close()
                I = rLbx_2.Items.Count
                X = 1
                Do While X <= I
                    ' fecha_pago is overwritten from each row's subitem 1, so after the loop it
                    ' holds the last row's date. Subitems 2 and 4 become PROVEEDOR and CUENTA with
                    ' the company prefix, subitem 6 becomes FACTURA, and subitems 7 to 9 become
                    ' VR_1 to VR_3. VR_4 to VR_6 are written as 0.
                    fecha_pago = rLbx_2.Items(X - 1).SubItems(1).Text
                    c1 = codempresa & rLbx_2.Items(X - 1).SubItems(2).Text
                    c2 = codempresa & rLbx_2.Items(X - 1).SubItems(4).Text
                    c3 = rLbx_2.Items(X - 1).SubItems(6).Text
                    val1 = rLbx_2.Items(X - 1).SubItems(7).Text
                    val2 = rLbx_2.Items(X - 1).SubItems(8).Text
                    val3 = rLbx_2.Items(X - 1).SubItems(9).Text

                    Me.Text = ".......INSERTING DATA TABLA19DET2......"

                    Sql.CommandText = "insert into [cr_table19det2] (DOCUMENT, COMPANY, FECHAPAGO, FACTURA, PROVEEDOR, CUENTA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6) values(" & consec_id & ", " & "'" & codempresa & "', '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp1, @camp2, @camp3, " & val1.ToString & ", " & val2.ToString & ", " & val3.ToString & ", 0, 0, 0)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    X += 1
                Loop
                mensajefin = aviso20 & consec.ToString
                Mensaje = aviso27
                Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                Título = "PRINT"

                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = MsgBoxResult.No Then

                Else
                    imp()
                End If
                datConnection.Close()
                consec += 1
            ElseIf InStr(permisos, "11S") = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                Me.Text = ".......UPDATING DATA TABLE19......"

                ' The header's FECHAPAGO comes from fecha_pago as it stands when this branch runs.
                ' TIP_COMP is not changed.
                Sql.CommandText = "Update [cr_table19] Set [OBSERV] = @camp1, FECHAPAGO = '" & Format(fecha_pago, "yyyy/MM/dd") & "', BANK = @camp3 WHERE DOC_COMP = @camp2 AND COMPANY = '" & codempresa & "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa & CB_30.Text

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                ' Detail rows for consec_id are deleted before the list is re-inserted. consec_id
                ' is not assigned in this branch.
                Sql.CommandText = "Delete from [cr_table19det2] where DOCUMENT = '" & consec_id.ToString & "' AND COMPANY = '" & codempresa & "'"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                recSet.Close()

                I = rLbx_2.Items.Count
                X = 1
                Do While X <= I
                    ' The same row-to-column mapping as the insert loop applies here.
                    fecha_pago = rLbx_2.Items(X - 1).SubItems(1).Text
                    c1 = codempresa & rLbx_2.Items(X - 1).SubItems(2).Text
                    c2 = codempresa & rLbx_2.Items(X - 1).SubItems(4).Text
                    c3 = rLbx_2.Items(X - 1).SubItems(6).Text
                    val1 = rLbx_2.Items(X - 1).SubItems(7).Text
                    val2 = rLbx_2.Items(X - 1).SubItems(8).Text
                    val3 = rLbx_2.Items(X - 1).SubItems(9).Text

                    Me.Text = ".......INSERTING DATA TABLA19DET2......"

                    Sql.CommandText = "insert into [cr_table19det2] (DOCUMENT, COMPANY, FECHAPAGO, FACTURA, PROVEEDOR, CUENTA, VR_1, VR_2, VR_3, VR_4, VR_5, VR_6) values(" & consec_id & ", " & "'" & codempresa & "', '" & Format(fecha_pago, "yyyy/MM/dd") & "', @camp1, @camp2, @camp3, " & val1.ToString & ", " & val2.ToString & ", " & val3.ToString & ", 0, 0, 0)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = c2

                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                    X += 1
                Loop

                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
                Me.Text = titulo
            End If
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
        End If

        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Exit Sub
' The same recovery as in sav_ND: restore the caption and cursor, clear parameters, close the open
' reader and connection, and report the error.
Err_:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
        On Error GoTo 0

    End Sub

End Class
