' Product lookup, advance-balance entry and a customer or supplier search for the order form, all
' working through shared connection, command and reader objects and module-level variables.
' Leaving TB_44 looks up a product reference, fills description, price, tax and product code, then
' runs calcpaque. Leaving TB_49 stores a numeric advance balance and runs calcpaque too. Pressing
' Enter in TB_14 fills the drop-down list rrLbx_3 with up to five matches, from a local server for
' FACTURA when local mode is on, or else from a stored procedure on the main server. Option
' Compare Text makes every string comparison here ignore case, so "factura" matches "FACTURA".
Option Compare Text

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_44_Leave(sender As Object, e As EventArgs) Handles TB_44.Leave

        On Error GoTo mierror

        ' On an invoice or order with no line number and no customer yet, Lb_12 is set to "1"
        ' before call_Detalles runs, ahead of the product lookup.
        If (nameform = "FACTURA" Or nameform = "PEDIDO") And Lb_12.Text = "" AndAlso TB_14.Text = "" Then
            Lb_12.Text = "1"
            call_Detalles()
        End If

        ' When validacionSQL returns True the text is not searched, and focus stays on the field.
        If validacionSQL(TB_44.Text, av_154) = True Then
            TB_44.Focus()
            Exit Sub
        End If

        If TB_44.Text = "" Then Exit Sub

        Call conexionppal()
        ' Columns are read by position below: 0 reference, 1 description, 2 and 3 the two prices,
        ' 4 tax with null turned to 0, and 5 up to 20 characters of DOCUMENT starting at position
        ' 6, with spaces trimmed.
        Sql.CommandText = "Select A5.REFERENCIA, A5.DESCR, A5.VALOR1, A5.VALOR2, ISNULL(A5.IVA,0), TRIM(SUBSTRING(DOCUMENT, 6,20)) from " &
                          "cr_table5 A5" & vbCrLf & "                where A5.COMPANY = @camp2 AND A5.REFERENCIA = @camp1"

        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_44.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' The shared command's parameters are cleared once the reader is open, so its next use
        ' starts with none left over.
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            TB_16.Text = recSet.Item(1)

            ' Customer type "X" takes the second price (column 3), and every other type takes the
            ' first price (column 2).
            If tipo_cliente = "X" Then   'vendedor a precio
                val5 = recSet.Item(3)
            Else
                val5 = recSet.Item(2)
            End If

            ' The price is shown with two decimals and regional grouping, so 1234.5 shows as
            ' 1,234.50 under a US-style setting.
            TB_9.Text = FormatNumber(val5, 2)   'precio

            numero4_IVA = recSet.Item(4)
            codeProd = recSet.Item(5)
            ' The reference box is emptied so the next product can be typed in. The price, tax and
            ' code are kept in variables for calcpaque.
            TB_44.Text = ""

            Call calcpaque()
            TB_8.Focus()
        Else
            MsgBox(av_97)
        End If

        recSet.Close()
        datConnection.Close()

        Exit Sub
' The error path clears parameters and closes the reader and connection, so the shared objects can
' be used on the next lookup. It also restores the cursor and the form title.
mierror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default

        Me.Text = titulo
        MsgBox("Error " & Err.Description)

    End Sub

    Private Sub TB_49_Leave(sender As Object, e As EventArgs) Handles TB_49.Leave
        ' An empty box leaves saldo_anticipo at its earlier value.
        If TB_49.Text = "" Then Exit Sub

        If IsNumeric(TB_49.Text) Then
            ' The text is converted on assignment and shown again with two decimals, so "1500"
            ' becomes 1,500.00 before totals are recalculated.
            saldo_anticipo = TB_49.Text
            TB_49.Text = FormatNumber(saldo_anticipo, 2)
            Call calcpaque()
        Else
            MessageBox.Show(av_111)
            TB_49.Text = ""
        End If
    End Sub

    Private Sub TB_14_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_14.KeyUp
        ' Any key other than Enter hides the result list, so typing again closes an open list.
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If

        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If

        If TB_14.Text = "" Or e.KeyCode <> Keys.Enter Then Exit Sub

        ' Paging starts at row 0, so the queries return rows 1 to 5, i.e. rows greater than 0 and
        ' up to 0 + 5.
        filaini = 0
        'Conexion con el servidor
        If nameform = "ASIGNNOV" Then
            fromcontrl = "TB_14"
            tabla = "cr_table5"
        ElseIf nameform = "GASTO" Then
            fromcontrl = "TB_14"
            tabla = "cr_table11"
        ElseIf nameform = "PAGO2" Then
            fromcontrl = "TB_14"
            tabla = "cr_table12"
        ElseIf nameform = "COMPRA" Or nameform = "NUEVO_GASTO" Or nameform = "O_COMPRA" Then
            fromcontrl = "TB_14"
            tabla = "cr_table12"
        ElseIf nameform = "FACTURA" Or nameform = "COBRO" Or nameform = "PEDIDO" Or nameform = "PRESTAMO" Or nameform = "PAGOPRESTAMO" Then
            fromcontrl = "TB_14"
            tabla = "cr_table2"
        ElseIf nameform = "PAGO" Then
            fromcontrl = "TB_14"
            tabla = "cr_table12"
        ElseIf nameform = "CRUCE_CL" Then
            fromcontrl = "TB_14"
            tabla = "cr_table2"
        ElseIf nameform = "CRUCE_PV" Then
            fromcontrl = "TB_14"
            tabla = "cr_table12"
        ElseIf nameform = "ANTICIPO_CL" Then
            fromcontrl = "TB_14"
            tabla = "cr_table2"
        ElseIf nameform = "ANTICIPO_PV" Then
            fromcontrl = "TB_14"
            tabla = "cr_table12"
        End If

        ' Only an invoice uses the local server, and only when hab_server_local is "S". Every
        ' other case goes to the main server branch.
        If hab_server_local = "S" And nameform = "FACTURA" Then  'factura
            ' A connection left open by an earlier failed search is closed first.
            If datConnection3.State <> ConnectionState.Closed Then datConnection3.Close()
            Sql3.Parameters.Clear()
            ' The local connection string is built from the local server settings each time, and
            ' it points at the master catalog.
            datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master; user id = " & user_local & "; password = " & passw_ser_local
            datConnection3.Open()

            ' A numeric entry searches PASSW and sorts by it, while text searches NAME and sorts
            ' by it. Both leave out TIPO 'V' and 'A'.
            If IsNumeric(TB_14.Text) Then
                Sql3.CommandText = "Select APTO, [NAME], TIPO, [PASSW], DCTO, [DAYS], rte_fte, rte_iva, rte_ica, TIP_TRIB From " &
                                    "(Select APTO, [NAME], TIPO, PASSW, DCTO, [DAYS], rte_fte, rte_iva, rte_ica, TIP_TRIB, ROW_NUMBER() OVER (ORDER BY [PASSW]) as row FROM Cliente where COMPANY = @camp1" &
                                        " AND [PASSW] LIKE @camp2 AND TIPO <> 'V' AND TIPO <> 'A') AS alias WHERE row > " & filaini.ToString & " and row <= " & filaini.ToString & " + 5 "
            Else
                Sql3.CommandText = "Select APTO, [NAME], TIPO, PASSW, DCTO, [DAYS], rte_fte, rte_iva, rte_ica, TIP_TRIB From " &
                                    "(Select APTO, [NAME], TIPO, PASSW, DCTO, [DAYS], rte_fte, rte_iva, rte_ica, TIP_TRIB, ROW_NUMBER() OVER (ORDER BY [NAME]) as row FROM Cliente where COMPANY = @camp1" &
                                        " AND [NAME] LIKE @camp2 AND TIPO <> 'V' AND TIPO <> 'A') AS alias WHERE row > " & filaini.ToString & " and row <= " & filaini.ToString & " + 5 "
            End If

            Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            ' The pattern is wrapped in % so it matches anywhere, e.g. "ana" matches "Mariana".
            Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
            Sql3.Connection = datConnection3
            recSet3 = Sql3.ExecuteReader
            Sql3.Parameters.Clear()

            If recSet3.HasRows Then
                rrLbx_3.Items.Clear()

                ' Columns are rebuilt only when the list is hidden, so a repeat search with the
                ' list open keeps its columns and only replaces the rows. The list sits 26 pixels
                ' below TB_14 and has the same width.
                If rrLbx_3.Visible = False Then
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_14.Left
                    rrLbx_3.Top = TB_14.Top + 26
                    rrLbx_3.Width = TB_14.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)
                    rrLbx_3.Columns.Add("TIPO", 50)
                    rrLbx_3.Columns.Add("DOCUMENT", 50)
                    ' Zero-width columns keep discount, days, the three retentions and the tax
                    ' type in each row without showing them.
                    rrLbx_3.Columns.Add("dcto", 0)
                    rrLbx_3.Columns.Add("days", 0)
                    rrLbx_3.Columns.Add("rte_fte", 0)
                    rrLbx_3.Columns.Add("rte_iva", 0)
                    rrLbx_3.Columns.Add("rte_ica", 0)
                    rrLbx_3.Columns.Add("tip_trib", 0)
                End If

                Do While recSet3.Read
                    ' The item text is the APTO column, with the name as the first subitem, then
                    ' the remaining values in query order.
                    Dim lvitem2 As New ListViewItem(recSet3.Item(0).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(1))

                    ' From here to the end of the procedure errors are skipped. A null value
                    ' is added as empty text, so each value stays in its column.
                    On Error Resume Next

                    lvitem2.SubItems.Add(recSet3.Item(2).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(3).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(4).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(5).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(6).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(7).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(8).ToString)
                    lvitem2.SubItems.Add(recSet3.Item(9).ToString)

                    rrLbx_3.Items.Add(lvitem2)
                Loop
            Else
                ' When nothing is found, answering Yes only shows the offline notice, and the list
                ' is hidden either way.
                If MsgBox(av_84 & "," & av_183, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MessageBox.Show("You are in OFF-line mode; you should sync data", "CysaRio")
                End If

                rrLbx_3.Visible = False
            End If

            recSet3.Close()
            datConnection3.Close()
        Else   'serv central
            Call conexionppal()
            fromcontrl = "TB_14"
            ' The main server search passes the form name, company, contains pattern, Lb_12 text,
            ' tipoemp, start row and source control to spProcedimiento13. The row count is passed
            ' as text.
            Sql.CommandText = "exec spProcedimiento13 @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nameform 'opcion
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = tipoemp
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = filaini
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = fromcontrl
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()

            If recSet.HasRows Then
                rrLbx_3.Items.Clear()

                If rrLbx_3.Visible = False Then
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_14.Left
                    rrLbx_3.Top = TB_14.Top + 26
                    rrLbx_3.Width = TB_14.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)

                    ' TIPO is added for every form except PRESTAMO, and the hidden detail columns
                    ' only for invoices.
                    If nameform <> "PRESTAMO" Or nameform = "PAGOPRESTAMO" Then
                        rrLbx_3.Columns.Add("TIPO", 50)

                        If nameform = "FACTURA" Then
                            rrLbx_3.Columns.Add("DOCUMENT", 50)
                            rrLbx_3.Columns.Add("dcto", 0)
                            rrLbx_3.Columns.Add("days", 0)
                            rrLbx_3.Columns.Add("rte_fte", 0)
                            rrLbx_3.Columns.Add("rte_iva", 0)
                            rrLbx_3.Columns.Add("rte_ica", 0)
                            rrLbx_3.Columns.Add("tip_trib", 0)
                        End If
                    End If
                End If

                Do While recSet.Read
                    Dim lvitem2 As New ListViewItem(recSet.Item(0).ToString)
                    lvitem2.SubItems.Add(recSet.Item(1))

                    ' As in the local search, a null value is added as empty text, so each value
                    ' stays in its column.
                    On Error Resume Next

                    lvitem2.SubItems.Add(recSet.Item(2).ToString)

                    ' Extra subitems are read only for invoices, matching the columns built above.
                    If nameform = "FACTURA" Then
                        lvitem2.SubItems.Add(recSet.Item(3).ToString)
                        lvitem2.SubItems.Add(recSet.Item(4).ToString)
                        lvitem2.SubItems.Add(recSet.Item(5).ToString)
                        lvitem2.SubItems.Add(recSet.Item(6).ToString)
                        lvitem2.SubItems.Add(recSet.Item(7).ToString)
                        lvitem2.SubItems.Add(recSet.Item(8).ToString)
                        lvitem2.SubItems.Add(recSet.Item(9).ToString)
                    End If

                    rrLbx_3.Items.Add(lvitem2)
                Loop
            Else
                ' For an invoice with no match, Yes keeps the typed text in newClient and opens
                ' CLIENTE in USUARIOS mode. If CLIENTE is already in that mode it is only brought
                ' to focus.
                If nameform = "FACTURA" Then
                    If MsgBox(av_84 & "," & av_183, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        newClient = TB_14.Text

                        If CLIENTE.nameform <> "USUARIOS" Then
                            ' Closing before showing reopens the form with the new title and mode.
                            CLIENTE.Close()
                            CLIENTE.Text = "Clientes  " & empresa
                            CLIENTE.nameform = "USUARIOS"
                            CLIENTE.Show()
                        Else
                            CLIENTE.Focus()
                        End If

                        rrLbx_3.Visible = False
                        recSet.Close()
                        datConnection.Close()
                    End If
                Else
                    MsgBox(av_84)
                End If

                rrLbx_3.Visible = False
            End If

            recSet.Close()
            datConnection.Close()
        End If

        ' Focus moves to the result list so a match can be picked with the arrow keys.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
            rrLbx_3.Focus()
        End If
    End Sub

End Class
