' Saves the rows of the rLbx_2 list view as a document in one of three tables. sav_cruce_cl writes
' detail rows to cr_table8det_cr, sav_cruce_pv writes them to cr_table19det_cr, and sav_Trasl
' writes transfer rows to cr_table20. Each method follows the same path: check the list and
' inputs, open datConnection through conexionppal, and look up whether the number in TextBox52
' already exists to set modific. It then asks for confirmation and either inserts every row or
' deletes the existing rows and inserts them again. All three share form-level state (Sql, recSet,
' datConnection, modific, consec, mensajefin), so each command's parameters are cleared and its
' reader closed before the next command runs. Option Compare Text makes the string comparisons and
' InStr calls here case-insensitive.
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the list rows into cr_table8det_cr, either as new rows or, when TextBox52 names a
    ''' document that already has detail rows, by replacing them; each row's document number comes
    ''' from its fifth column (SubItems(4)), not from TextBox52.
    ''' </summary>
    Private Sub sav_cruce_cl()
        On Error GoTo errHandler
        ' An empty list stops the save before any connection is opened.
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If
        ' validacionSQL returning True means the text was rejected; focus moves to that box and
        ' nothing is written.
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(TextBox52.Text, av_154) = True Then
            TextBox52.Focus()
            Exit Sub
        End If
        ' Every later command reuses the datConnection that conexionppal prepares.
        conexionppal()

        ' An empty TextBox52 always means a new document, so no lookup is made.
        If TextBox52.Text = "" Then
            modific = "NO"
        Else
            ' The join returns rows only when the cr_table8 header for this company and document
            ' also has detail rows in cr_table8det_cr, so a header without detail still counts as
            ' new.
            Sql.CommandText = "Select A8.[DOC_COMP] from [cr_table8] A8, [cr_table8det_cr]
                C8 where A8.DOCUMENT = C8.DOCUMENT And A8.COMPANY =  @camp5 And A8.DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Sql is shared, so parameters are cleared right after execution to keep them out of
            ' the next command built on it.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                modific = "SI"
                MsgBox(aviso15, vbExclamation, "CalvaTo")
            Else
                modific = "NO"
            End If
            ' The reader must be closed before the connection runs another command, since a
            ' connection without multiple active result sets allows only one open reader.
            recSet.Close()
        End If

        ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the save.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then

            ' The caption is kept here and restored at the end and in the error handler.
            titulo = Me.Text
            Cursor = Cursors.WaitCursor
            If modific = "NO" Then
                Dim i As Integer
                ' The loop runs from 1 to Count and reads item i - 1 because list view items are
                ' zero-based; with three rows it reads items 0, 1 and 2.
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                    ' CDbl raises an error on non-numeric text in the fourth column, which jumps
                    ' to errHandler; rows inserted before that point stay in the table because
                    ' each insert runs on its own.
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    Sql.CommandText = "insert into [cr_table8det_cr] (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO ) values(@camp6, @camp5, @camp7, @camp8, @camp9, @camp10)"
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp9", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                mensajefin = aviso20 & ant_select
                datConnection.Close()
                ' consec is kept as a string, so it is converted to a number, incremented and
                ' converted back; "41" becomes "42".
                consec = CStr(CDbl(consec) + 1)
            ElseIf InStr(1, permisos, "37S") = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" Then
                ' The delete uses the document from the first row only, so every row is expected
                ' to carry the same document in its fifth column; a row with a different one is
                ' inserted without its old rows being removed.
                c3 = rLbx_2.Items(0).SubItems(4).Text
                ' Existing detail rows are deleted first and the whole list is then inserted
                ' again, so the table ends with the rows now shown for that document.
                Sql.CommandText = "Delete from [cr_table8det_cr] where DOCUMENT = @camp6 AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Dim i As Integer
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(2).Text
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    Sql.CommandText = "insert into [cr_table8det_cr] (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO ) values(@camp6, @camp5, @camp7, @camp8, @camp9, @camp10)"
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Parameters.Add("@camp9", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If

            limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False 'OCULTAR BARRA DE PROGRESO PARA EL USUARIO
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' Closes the connection on paths that leave it open, such as a No answer or the permission
        ' branch, neither of which closes it.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Exit Sub
' Reached on any runtime error after On Error GoTo. It clears leftover parameters, restores cursor
' and caption, and closes any open reader and the connection before showing the error text.
errHandler:
        Sql.Parameters.Clear()
        Cursor = Cursors.Default
        ' titulo is only captured after the Yes answer, so an error raised earlier restores
        ' whatever caption titulo held from a previous save.
        Me.Text = titulo
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Same flow as sav_cruce_cl against cr_table19 and cr_table19det_cr, but each row's COMPRA
    ''' comes from the second column and TIPO from the sixth column (SubItems(5)).
    ''' </summary>
    Private Sub sav_cruce_pv()
        On Error GoTo errHandler
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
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

        If TextBox52.Text = "" Then
            modific = "NO"
        Else
            ' As with cr_table8, a match needs both a cr_table19 header and detail rows for this
            ' company and document.
            Sql.CommandText = "Select A19.[DOC_COMP] from [cr_table19] A19, [cr_table19det_cr]
                C19 where A19.DOCUMENT = C19.DOCUMENT And A19.COMPANY =  @camp5 And A19.DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                modific = "SI"
                MsgBox(aviso15, vbExclamation, "CalvaTo")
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
            Cursor = Cursors.WaitCursor
            If modific = "NO" Then
                Dim i As Integer
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(5).Text
                    ' The column list and the Add calls follow different orders; SqlClient binds
                    ' parameters by name, so the order of the Add calls does not matter.
                    Sql.CommandText = "insert into [cr_table19det_cr] (DOCUMENT, COMPANY, COMPRA,  VR_1, USUARIO, TIPO ) values(@camp6, @camp5, @camp7, @camp9, @camp10, @camp8)"
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp9", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                ' The message shows ant_select, while consec is only advanced for the next save.
                mensajefin = aviso20 & ant_select
                datConnection.Close()
                consec = CStr(CDbl(consec) + 1)
            ElseIf InStr(1, permisos, "37S") = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" Then
                c3 = rLbx_2.Items(0).SubItems(4).Text
                c2 = rLbx_2.Items(0).SubItems(5).Text
                ' As in the cl variant, only the first row's document is deleted before all rows
                ' are reinserted.
                Sql.CommandText = "Delete from [cr_table19det_cr] where DOCUMENT = @camp6 AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()
                Dim i As Integer
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val1 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    c3 = rLbx_2.Items(i - 1).SubItems(4).Text
                    c2 = rLbx_2.Items(i - 1).SubItems(5).Text
                    Sql.CommandText = "insert into [cr_table19det_cr] (DOCUMENT, COMPANY, COMPRA, VR_1, USUARIO, TIPO ) values(@camp6, @camp5, @camp7, @camp9, @camp10, @camp8)"
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c3
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp9", SqlDbType.Float).Value = val1
                    Sql.Parameters.Add("@camp10", SqlDbType.VarChar).Value = usuario
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = c2
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If

            limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False 'OCULTAR BARRA DE PROGRESO PARA EL USUARIO
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Exit Sub
errHandler:
        Sql.Parameters.Clear()
        Cursor = Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Saves the list as a transfer in cr_table20, one row per list item, all under one DOC_COMP; a
    ''' new transfer gets the next DOC_COMP for the company, while an existing one is replaced only
    ''' when modificando is "S".
    ''' </summary>
    Private Sub sav_Trasl()
        On Error GoTo errHandler
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If
        ' Required fields are checked only while visible, so a hidden empty control does not block
        ' the save.
        If TB_4.Text = "" And TB_4.Visible Then
            MsgBox(aviso9 + " " + rLb_4.Text + " " + aviso10, vbCritical)
            TB_5.Focus()
            Exit Sub
        End If
        If CB_31.Text = "" And CB_31.Visible Then
            MsgBox(aviso9 + " " + rLb_31.Text + " " + aviso10, vbCritical)
            CB_31.Focus()
            Exit Sub
        End If
        If CB_45.Text = "" And CB_45.Visible Then
            MsgBox(aviso9 + " " + rLb_45.Text + " " + aviso10, vbCritical)
            CB_45.Focus()
            Exit Sub
        End If
        ' The value stored as BODENT (CB_45) must differ from the one stored as BODSAL (CB_31).
        ' The comparison ignores case under Option Compare Text, and two empty combos also count
        ' as equal and stop the save.
        If CB_45.Text = CB_31.Text Then
            MsgBox(aviso9 + " " + rLb_45.Text + " " + aviso10, vbCritical)
            CB_45.Focus()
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

        ' Unlike the other two methods, this lookup always runs, and it matches TextBox52 against
        ' DOC_COMP rather than DOCUMENT.
        Sql.CommandText = "Select DOCUMENT from [cr_table20] Where DOC_COMP = @camp2 AND COMPANY = @camp5"
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, vbExclamation, "CysaRio")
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
            Cursor = Cursors.WaitCursor

            ' The next number is read even when an existing transfer will be replaced, though only
            ' the new-transfer branch uses it.
            Me.Text = ".......RUN QUERY CONSEC......"
            ' IsNull turns the Max for a company with no rows into 0, so its first transfer gets
            ' number 1; a highest DOC_COMP of 41 gives consec "42".
            Sql.CommandText = "Select IsNull(Max(DOC_COMP),0) as total from [cr_table20] Where COMPANY = @camp5"
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            ' Read is called once without checking its result, which works because an aggregate
            ' query without GROUP BY returns exactly one row.
            recSet.Read()
            consec = CType(recSet(0) + 1, String)
            recSet.Close()

            If modific = "NO" Then
                Dim i As Integer
                ' Every row of one transfer shares consec, CB_45, CB_31, the trimmed TB_10 note
                ' and the date; only the product from the second column and the quantity from the
                ' fourth vary.
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val5 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    Me.Text = ".......INSERTING DATA TABLA20......"
                    Sql.CommandText = "insert into [cr_table20] (DOC_COMP, COMPANY, PTO, CANT, BODENT, BODSAL, FECHAING, OBSERV, USUARIO) values(@camp2, @camp5, @camp6, @camp7, @camp3, @camp4, @camp8, @camp1, @camp9)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = consec
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp7", SqlDbType.Float).Value = val5
                    ' fecha_pago is stored as text in year/month/day order, with a four-digit year
                    ' and two-digit month and day.
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                ' The message uses consec before it is advanced, so it reports the number just
                ' saved.
                mensajefin = aviso20 & consec.ToString
                datConnection.Close()
                consec = CStr(CDbl(consec) + 1)
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' Replacing deletes every cr_table20 row for this DOC_COMP and company, then
                ' reinserts the list under the TextBox52 number; if an insert fails after the
                ' delete, the deleted rows stay removed.
                Sql.CommandText = "Delete from [cr_table20] where DOC_COMP = @camp2 AND COMPANY = @camp5"
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                recSet.Close()

                Dim i As Integer
                For i = 1 To rLbx_2.Items.Count
                    c1 = rLbx_2.Items(i - 1).SubItems(1).Text
                    val5 = CDbl(rLbx_2.Items(i - 1).SubItems(3).Text)
                    Me.Text = ".......INSERTING DATA TABLA20......"
                    Sql.CommandText = "insert into [cr_table20] (DOC_COMP, COMPANY, PTO, CANT, BODENT, BODSAL, FECHAING, OBSERV, USUARIO) values(@camp2, @camp5, @camp6, @camp7, @camp3, @camp4, @camp8, @camp1, @camp9)"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = TextBox52.Text
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = CB_45.Text
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = CB_31.Text
                    Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = c1
                    Sql.Parameters.Add("@camp7", SqlDbType.Float).Value = val5
                    Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = Format(fecha_pago, "yyyy/MM/dd")
                    Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = usuario
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    recSet.Close()
                Next i
                datConnection.Close()
                mensajefin = aviso19 & TextBox52.Text
            End If

            limpiar()
            MessageBox.Show(mensajefin, "CalvaTo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            limpiar()
            ProgressBar1.Visible = False 'OCULTAR BARRA DE PROGRESO PARA EL USUARIO
            Cursor = Cursors.Default
            Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Exit Sub
' Cleanup mirrors the other two handlers. Because Sql and recSet are shared form state, clearing
' and closing them here keeps the next save from starting with stale parameters or an open reader.
errHandler:
        Sql.Parameters.Clear()
        Cursor = Cursors.Default
        Me.Text = titulo
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
