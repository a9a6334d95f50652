' Loads the open items for the party whose key is in Lb_15 into the rLbx_1 list view, and checks
' whether that party has a pending document that is still unlinked. The three loaders share the
' form-level Sql command, datConnection, recSet, the query fragments campos, consultaini and
' orderbyfin, and the pend_ant flag. The dynamic loaders first read a stored layout from
' cr_parametrorep and cr_parametrorepdet, then assemble and run the SELECT it describes. Option
' Compare Text makes every string comparison here case-insensitive, so "a" matches "A" and "falso"
' matches "Falso".
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two paths: when t_cxp is "A" it lists stored-procedure rows and totals their balances;
    ''' otherwise it builds the "rLbx_1COBRO" layout query, then looks for one pending document and
    ''' can write a number the user types into it.
    ''' </summary>
    Private Sub call_cartera()
        On Error GoTo error_handler
        If t_cxp = "A" Then
            conexionppal()
            ' codempresa is concatenated into the text, while the party key travels as @camp1.
            Sql.CommandText = "exec spConsultaCarteraXCliente " & codempresa & ", @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            ' Parameters are cleared right after execution so the shared command does not carry
            ' @camp1 into the next statement, where adding it again would duplicate it.
            Sql.Parameters.Clear()
            Dim Item1 As System.Windows.Forms.ListViewItem
            Dim campT As Double
            rLbx_1.Items.Clear()
            If recSet.HasRows Then
                While recSet.Read()
                    ' Rows whose balance (col 2 minus col 3 minus col 4) lies within -1..1 are
                    ' treated as settled and skipped: 100 - 60 - 39.5 = 0.5 is hidden, 100 - 60 -
                    ' 30 = 10 is shown.
                    If recSet.Item(2) - recSet.Item(3) - recSet.Item(4) < -1 Or recSet.Item(2) - recSet.Item(3) - recSet.Item(4) > 1 Then
                        ' The item text is a running row number, so the first listed row shows 1.
                        Item1 = New System.Windows.Forms.ListViewItem(rLbx_1.Items.Count + 1)
                        Item1.SubItems.Add(recSet(0))
                        Item1.SubItems.Add(recSet(5))
                        Item1.SubItems.Add(FormatNumber(recSet.Item(2), 2))
                        ' This column shows cols 3 and 4 added together, and the next one shows
                        ' the remaining balance.
                        Item1.SubItems.Add(FormatNumber(recSet.Item(3) + recSet.Item(4), 2))
                        Item1.SubItems.Add(FormatNumber(recSet.Item(2) - recSet.Item(3) - recSet.Item(4), 2))
                        Item1.SubItems.Add(recSet(1))
                        rLbx_1.Items.Add(Item1)
                        ' campT starts at 0 and sums only the balances of listed rows.
                        campT = campT + recSet.Item(2) - recSet.Item(3) - recSet.Item(4)
                    End If
                End While
            End If
            ' With no qualifying rows the label shows 0.00.
            Lb_19.Text = FormatNumber(campT, 2)
            recSet.Close()
            datConnection.Close()
            ' This branch returns here, so the pending-document check below never runs for it.
            Exit Sub
        Else
            rLbx_1.Items.Clear()
            rLbx_2.Items.Clear()
            ' The caption is saved so both the normal end and error_handler can restore it after
            ' the "RUN QUERY" text.
            titulo = Me.Text
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......RUN QUERY......"
            conexionppal()
            'CONSULTA REPORT
            Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A2.FORMAT_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1COBRO' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
            ' The layout rows arrive in ORDER_REPORT order: the first row gives the table,
            ' criteria and order fragments plus the first field, and each later row appends one
            ' more field.
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            If recSet.HasRows Then
                recSet.Read()
                orderbyfin = recSet.Item(2)
                campos = recSet.Item(3)
                If TB_10.Text <> "" Then
                    If Trim(TB_10.Text) <> "BB" Then
                    End If
                End If
                ' The stored criteria fragment must already hold the WHERE clause, because " AND
                ' A2.APTO = @camp1" is appended straight after it.
                consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND A2.APTO =  @camp1"
                Do While recSet.Read()
                    campos = campos + ", " + recSet.Item(3)
                Loop
                recSet.Close()
            End If
            ' This also covers the case where the layout had no rows. If it had none, the three
            ' fragments keep whatever an earlier call left in them.
            recSet.Close()
            ' The result is "Select f1, f2, ... <tables> <criteria> AND ... <order by>", with the
            ' field list in layout order.
            consulta = "Select " & campos & consultaini & orderbyfin
            Sql.CommandText = consulta
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            'Si existen datos
            If recSet.HasRows Then
                Dim Item1 As System.Windows.Forms.ListViewItem
                Dim Registro As Integer
                Registro = 0
                While recSet.Read()
                    Item1 = New System.Windows.Forms.ListViewItem(Registro + 1)
                    Dim campo2 As Integer
                    campo2 = 0
                    While campo2 <> recSet.FieldCount
                        ' Only columns from index 2 onward get two-decimal formatting. Columns 0
                        ' and 1 are added as read, even when they are numeric.
                        If IsNumeric(recSet.Item(campo2)) And campo2 > 1 Then
                            Item1.SubItems.Add(FormatNumber(recSet.Item(campo2), 2))
                        Else
                            Item1.SubItems.Add(recSet(campo2))
                        End If
                        campo2 = campo2 + 1
                    End While
                    rLbx_1.Items.Add(Item1)
                    Registro = Registro + 1
                End While
            End If
            'fin cargar report

            recSet.Close()

            Dim numero As Integer = 0
            Dim cajcomp As Integer = 0
            Dim valtotcr As Double = 0
            ' Looks for detail lines with FACTURA = 0 under a header for this company and party
            ' that is not annulled. Only the first such row is read below.
            Sql.CommandText = "Select B8.DOCUMENT, A8.DOC_COMP, B8.VR_1 From cr_table8 A8, cr_table8det B8 Where  A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = '" & codempresa & "' AND A8.NIT_CLIENT = @camp1 AND B8.FACTURA = 0 AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S')"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader()
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                recSet.Read()
                ' pend_ant is form-level, so later code can see whether a pending document was
                ' found.
                pend_ant = "S"
                numero = recSet.Item(0)
                cajcomp = recSet.Item(1)
                valtotcr = recSet.Item(2)
            Else
                pend_ant = "N"
            End If
            recSet.Close()
            datConnection.Close()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
            If pend_ant = "S" Then
                'actualiza numero de factura de anticipo en documento que cruza	
                Mensaje = av_144 & " " & FormatNumber(valtotcr, 2).ToString & " N° " & cajcomp.ToString()
                ' Yes/No with the second button as default, so pressing Enter declines.
                Estilo = vbQuestion + vbYesNo + vbDefaultButton2
                Título = av_145
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                ' Any answer other than Yes leaves the document untouched.
                If Respuesta <> vbYes Then Exit Sub
                mynum = InputBox(av_146, "CalvaTo")
                ' InputBox returns an empty string when the user cancels or types nothing.
                If mynum = "" Then
                    MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                    Exit Sub
                End If
                If mynum = "Falso" Then
                    MsgBox(av_150, MsgBoxStyle.Information, "CalvaTo")
                    Exit Sub
                End If
                conexionppal()
                ' Every detail line with this DOCUMENT number gets the typed value, not only the
                ' line read above.
                Sql.CommandText = "Update cr_table8det SET FACTURA = @factura Where  DOCUMENT = " & numero.ToString()
                Sql.Parameters.AddWithValue("@factura", mynum)
                Sql.Connection = datConnection
                ' The update runs through ExecuteReader, and its reader is closed at once so the
                ' connection can be closed.
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Close()
                datConnection.Close()
            End If
        End If

        Exit Sub

' Reached from any failing statement. It clears leftover parameters, closes whichever reader and
' connection are still open, restores the cursor and caption, then shows the error text.
error_handler:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Recomputes the remaining balance as pagtotal minus val_tot_anticipo: 500 - 200 gives 300.00
    ''' in TB_49, and then calcpaque runs. When the difference is 0 or negative, TB_49 keeps its
    ''' previous value.
    ''' </summary>
    Private Sub CB_50_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_50.SelectedIndexChanged
        If pagtotal - val_tot_anticipo > 0 Then
            saldo_anticipo = pagtotal - val_tot_anticipo
            TB_49.Text = FormatNumber(saldo_anticipo, 2)
            calcpaque()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same layout-driven load as the dynamic path of call_cartera, using layout
    ''' "rLbx_1CRUCE_CL". It then sets pend_ant but never prompts or updates anything.
    ''' </summary>
    Private Sub call_ant_pen()
        On Error GoTo error_handler
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        'CONSULTA REPORT
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A2.FORMAT_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1CRUCE_CL' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            If TB_10.Text <> "" Then
                If Trim(TB_10.Text) <> "BB" Then
                End If
            End If
            ' The party filter is again on A2.APTO, so the stored layout must alias a table as A2.
            consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND A2.APTO =  @camp1"
            Do While recSet.Read()
                campos = campos + ", " + recSet.Item(3)
            Loop
            recSet.Close()
        End If
        recSet.Close()
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        'Si existen datos
        If recSet.HasRows Then
            Dim Item1 As System.Windows.Forms.ListViewItem
            Dim Registro As Integer
            Registro = 0
            While recSet.Read()
                ' Rows whose column 3 is 0 are dropped. Registro counts only kept rows, so the
                ' numbering stays 1, 2, 3 with no gaps.
                If recSet.Item(3) <> 0 Then
                    Item1 = New System.Windows.Forms.ListViewItem(Registro + 1)
                    Dim campo2 As Integer
                    campo2 = 0
                    While campo2 <> recSet.FieldCount
                        ' Column 5 is always added as read, even when it is numeric.
                        If campo2 = 5 Then
                            Item1.SubItems.Add(recSet(campo2))
                        ElseIf IsNumeric(recSet.Item(campo2)) And campo2 > 1 Then
                            Item1.SubItems.Add(FormatNumber(recSet.Item(campo2), 2))
                        Else
                            Item1.SubItems.Add(recSet(campo2))
                        End If
                        campo2 = campo2 + 1
                    End While
                    rLbx_1.Items.Add(Item1)
                    Registro = Registro + 1
                End If
            End While
        End If
        'fin cargar report

        recSet.Close()
        Dim numero As Integer = 0
        Dim cajcomp As Integer = 0
        Dim valtotcr As Double = 0
        ' Only pend_ant is used after this lookup. numero, cajcomp and valtotcr stay local and are
        ' discarded.
        Sql.CommandText = "Select B8.DOCUMENT, A8.DOC_COMP, B8.VR_1 From cr_table8 A8, cr_table8det B8 Where  A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = '" & codempresa & "' AND A8.NIT_CLIENT = @camp1 AND B8.FACTURA = 0 AND (A8.ANNUL IS NULL OR A8.ANNUL <> 'S')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            pend_ant = "S"
            numero = recSet.Item(0)
            cajcomp = recSet.Item(1)
            valtotcr = recSet.Item(2)
        Else
            pend_ant = "N"
        End If
        recSet.Close()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        Exit Sub

error_handler:
        ' Same cleanup as in call_cartera, restoring the cursor and caption saved at the start.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Variant of call_ant_pen for layout "rLbx_1CRUCE_PV". It matches the party against part of a
    ''' document code and checks a different pair of tables for the pending document.
    ''' </summary>
    Private Sub call_ant_pen_pv()
        On Error GoTo error_handler
        rLbx_1.Items.Clear()
        rLbx_2.Items.Clear()
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......RUN QUERY......"
        conexionppal()
        'CONSULTA REPORT
        Sql.CommandText = "Select A1.TABLESREPORT, A1.CRITERIAREPORT, A1.ORDERBYREPORT, A2.FIELD_REPORT, A2.FORMAT_REPORT from [cr_parametrorep] A1, [cr_parametrorepdet] A2 WHERE A1.COMPANY = '" & codempresa & "' AND A2.COMPANY = '" & codempresa & "' AND A1.NAME = '" & codempresa & "rLbx_1CRUCE_PV' AND A1.NAME = A2.NAME  ORDER BY A2.ORDER_REPORT ASC"
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        If recSet.HasRows Then
            recSet.Read()
            orderbyfin = recSet.Item(2)
            campos = recSet.Item(3)
            If TB_10.Text <> "" Then
                If Trim(TB_10.Text) <> "BB" Then
                End If
            End If
            ' SQL SUBSTRING is 1-based, so this compares up to 25 characters starting at the 6th:
            ' for document "ABCDE12345" the compared value is "12345".
            consultaini = " " + recSet.Item(0) + " " + recSet.Item(1) + " AND SubString(A12.DOCUMENT,6,25) =  @camp1"
            Do While recSet.Read()
                campos = campos + ", " + recSet.Item(3)
            Loop
            recSet.Close()
        End If
        recSet.Close()
        'CONSULTA REPORT
        consulta = "Select " & campos & consultaini & orderbyfin
        Sql.CommandText = consulta
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        'Si existen datos
        If recSet.HasRows Then
            Dim Item1 As System.Windows.Forms.ListViewItem
            Dim Registro As Integer
            Registro = 0
            While recSet.Read()
                ' As in call_ant_pen, rows with column 3 equal to 0 are skipped, and only kept
                ' rows are numbered.
                If recSet.Item(3) <> 0 Then
                    Item1 = New System.Windows.Forms.ListViewItem(Registro + 1)
                    Dim campo2 As Integer
                    campo2 = 0
                    While campo2 <> recSet.FieldCount
                        If campo2 = 5 Then
                            Item1.SubItems.Add(recSet(campo2))
                        ElseIf IsNumeric(recSet.Item(campo2)) And campo2 > 1 Then
                            Item1.SubItems.Add(FormatNumber(recSet.Item(campo2), 2))
                        Else
                            Item1.SubItems.Add(recSet(campo2))
                        End If
                        campo2 = campo2 + 1
                    End While
                    rLbx_1.Items.Add(Item1)
                    Registro = Registro + 1
                End If
            End While
        End If
        'fin cargar report

        recSet.Close()

        Dim numero As Integer = 0
        Dim cajcomp As Integer = 0
        Dim valtotcr As Double = 0
        ' Here the pending test is COMPRA = 0 in cr_table19det, and the party key is matched
        ' against TIP_COMP rather than a client column.
        Sql.CommandText = "Select B19.DOCUMENT, A19.DOC_COMP, B19.VR_1 From cr_table19 A19, cr_table19det B19 Where  A19.DOCUMENT = B19.DOCUMENT AND A19.COMPANY = '" & codempresa & "' AND A19.TIP_COMP = @camp1 AND B19.COMPRA = 0 AND (A19.ANNUL IS NULL OR A19.ANNUL <> 'S')"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = Lb_15.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            recSet.Read()
            pend_ant = "S"
            numero = recSet.Item(0)
            cajcomp = recSet.Item(1)
            valtotcr = recSet.Item(2)
        Else
            pend_ant = "N"
        End If
        recSet.Close()

        ' The connection is closed only after the last reader, because every query in this method
        ' reuses it.
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        Exit Sub

error_handler:
        ' Same cleanup as the other loaders, so a failure never leaves the wait cursor or the "RUN
        ' QUERY" caption showing.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

End Class
