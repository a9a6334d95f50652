' Handles keystrokes and focus changes on the PEDIDO form's search and amount boxes. Pressing
' Enter in TB_16 or TB_52 runs a LIKE search with the typed text and fills the rrLbx_3 ListView
' with the matching rows. In rrLbx_3, the plus and minus keys page through those results five rows
' at a time by moving the shared offset filaini and calling nexttop or nexttop_local. The shared
' fields filaini, fromcontrl and nameform carry state from the search handlers to the paging
' handler, so fromcontrl must be set by a search before paging reads it. Option Compare Text makes
' every nameform string comparison here case-insensitive.
Option Compare Text
Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub TB_16_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_16.KeyUp
        ' Any runtime error jumps to fiveyearerror, which clears the command parameters, closes
        ' the open reader and connections, and then shows the error text.
        On Error GoTo fiveyearerror
        ' Each new search starts on the first page; rrLbx_3_KeyUp later adds or subtracts 5 from
        ' this offset.
        filaini = 0
        If e.KeyCode = Keys.Enter Then
            ' In FACTURA, when Lb_12 and TB_14 are both empty, Enter first sets Lb_12 to "1" and
            ' calls call_Detalles before the search runs.
            If nameform = "FACTURA" And Lb_12.Text = "" Then
                If TB_14.Text = "" Then
                    Lb_12.Text = "1"
                    call_Detalles()
                End If
            End If
        End If
        ' Keys other than Enter hide the result list and stop here, so the query runs only on
        ' Enter.
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If

        ' A True result from validacionSQL for the typed text blocks the search and returns focus
        ' to TB_16.
        If validacionSQL(TB_16.Text, av_154) = True Then
            TB_16.Focus()
        Else
            If TB_16.Text <> "" And e.KeyCode = Keys.Enter Then
                ' fromcontrl is set to "TB_16" for each listed form, and rrLbx_3_KeyUp reads it to
                ' choose local or server paging. For a nameform outside these lists, fromcontrl
                ' and tabla keep their previous values.
                If nameform = "COMPRA" Or nameform = "TRASLADO" Or nameform = "NC" Or nameform = "ND" Or nameform = "NDE" Or nameform = "AJUSTE" Or nameform = "ASIGNNOV" Or nameform = "O_COMPRA" Then
                    fromcontrl = "TB_16"
                    tabla = "cr_table5"
                ElseIf nameform = "FACTURA" Or nameform = "PEDIDO" Then
                    fromcontrl = "TB_16"
                    tabla = "cr_table5"
                ElseIf nameform = "PAGO2" Or nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE" Then
                    fromcontrl = "TB_16"
                    tabla = "cr_table11"
                End If

                ''sincronizacion server-local
                If hab_server_local = "S" And nameform = "FACTURA" Then
                    ' This local path runs only when hab_server_local is "S" and the form is
                    ' FACTURA. It opens datConnection3 on the master catalog of the local server
                    ' built from ruta_local, user_local and passw_ser_local.
                    datConnection3.ConnectionString = "data source = " & ruta_local & "; initial catalog =master" & "; user id = " & user_local & "; password = " & passw_ser_local
                    datConnection3.Open()
                    ' ROW_NUMBER ordered by DESCR gives a five-row window: filaini 0 returns rows
                    ' 1 to 5, and filaini 5 returns rows 6 to 10. PTO is 15 characters of DOCUMENT
                    ' starting at position 6, and inv is always 0.
                    Sql3.CommandText = "Select PTO, [DESCR], PRICE1, PRICE2, 0 inv, Iva From (Select SUBSTRING(DOCUMENT,6,15) PTO, [DESCR], PRICE1, PRICE2, 0 inv, Iva, ROW_NUMBER() OVER (ORDER BY [DESCR]) as row FROM Novd where COMPANY = @camp2 AND [DESCR] LIKE @camp1) AS alias WHERE row > " & filaini.ToString & " and row <= " & filaini.ToString & " + 5 "
                    Sql3.Parameters.Clear()
                    ' The search text is wrapped in % so that it matches anywhere inside DESCR.
                    Sql3.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_16.Text & "%"
                    Sql3.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql3.Connection = datConnection3
                    recSet3 = Sql3.ExecuteReader
                    ' Clearing the parameters right after execution keeps the shared Sql3 command
                    ' from carrying them into its next use.
                    Sql3.Parameters.Clear()
                    ''recibiendo datos recordset
                    If recSet3.HasRows = True Then
                        rrLbx_3.Items.Clear()
                        ' Columns are rebuilt only while the list is hidden. A list that is
                        ' already visible keeps its column layout, and only its rows are replaced.
                        If rrLbx_3.Visible = False Then
                            rrLbx_3.Columns.Clear()
                            rrLbx_3.Visible = True
                            rrLbx_3.Left = TB_14.Left
                            rrLbx_3.Top = TB_14.Top + 26
                            rrLbx_3.Width = TB_14.Width
                            rrLbx_3.Columns.Add("DOCUMENT ", 100)
                            rrLbx_3.Columns.Add("NOMBRE", 450)
                            rrLbx_3.Columns.Add(av_161, 100)
                            rrLbx_3.Columns.Add(av_162, 100)
                            rrLbx_3.Columns.Add(av_163, 100)
                            rrLbx_3.Columns.Add(av_213, 70)
                        End If
                        While recSet3.Read()
                            Dim lbasd As ListViewItem
                            lbasd = New ListViewItem(recSet3(0).ToString)
                            lbasd.SubItems.Add(recSet3(1))
                            ' From here on, On Error Resume Next replaces the fiveyearerror
                            ' handler for the rest of the procedure. A failing subitem read is
                            ' then skipped, and the row is still added. The query selects six
                            ' columns, indices 0 to 5.
                            On Error Resume Next
                            lbasd.SubItems.Add(recSet3(2))
                            lbasd.SubItems.Add(recSet3(3))
                            lbasd.SubItems.Add(recSet3(4))
                            lbasd.SubItems.Add(recSet3(5))
                            lbasd.SubItems.Add(recSet3(6))
                            rrLbx_3.Items.Add(lbasd)
                        End While
                    Else
                        ' When no rows are found, the Yes/No prompt only leads to an offline-mode
                        ' notice, and the list is hidden whatever the answer.
                        If MsgBox(av_84 & "," & av_183, vbYesNo) = vbYes Then
                            MessageBox.Show("You are in OFF-line mode; you should sync data", "CysaRio")
                        End If

                        rrLbx_3.Visible = False
                    End If
                    recSet3.Close()
                    datConnection3.Close()
                Else
                    ' In the server path, spProcedimiento13 receives, in order: the form name,
                    ' company, LIKE pattern, Lb_12, employee type, page offset and source control.
                    conexionppal()
                    Sql.CommandText = "exec spProcedimiento13 @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7 "
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = nameform
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                    Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = "%" & TB_16.Text & "%"
                    Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = Lb_12.Text
                    ' For NUEVO_GASTO or AJUSTE_ANE with hpm2 "E", the employee type sent is
                    ' "NOMIN" instead of tipoemp.
                    If (nameform = "NUEVO_GASTO" Or nameform = "AJUSTE_ANE") And hpm2 = "E" Then
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = "NOMIN"
                    Else
                        Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = tipoemp
                    End If

                    ' The page offset is sent as VarChar, so the procedure receives filaini as
                    ' text.
                    Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = filaini
                    Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = fromcontrl
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    ''recibiendo datos recordset
                    If recSet.HasRows = True Then
                        rrLbx_3.Items.Clear()
                        ' Here the list sits at the left edge under TB_16 with the width of
                        ' rLbx_2. The column count depends on the form: six for FACTURA and
                        ' PEDIDO, four for NC and NDE, five for COMPRA, two for PAGO2, NUEVO_GASTO
                        ' and AJUSTE_ANE, and three for the others.
                        If rrLbx_3.Visible = False Then
                            rrLbx_3.Columns.Clear()
                            rrLbx_3.Visible = True
                            rrLbx_3.Left = 0
                            rrLbx_3.Top = TB_16.Top + 26
                            rrLbx_3.Width = rLbx_2.Width
                            rrLbx_3.Columns.Add("DOCUMENT ", 100)
                            rrLbx_3.Columns.Add("NOMBRE", 450)
                            If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                                rrLbx_3.Columns.Add(av_161, 100)
                                rrLbx_3.Columns.Add(av_162, 100)
                                rrLbx_3.Columns.Add(av_163, 100)
                                rrLbx_3.Columns.Add(av_213, 70)
                            ElseIf nameform = "NC" Or nameform = "NDE" Then
                                rrLbx_3.Columns.Add(av_163, 100)
                                rrLbx_3.Columns.Add(av_336, 70)
                            ElseIf nameform = "COMPRA" Then '(*) 26.08.23 se agrega columna costo final de venta y promedio, con 70 de ancho
                                rrLbx_3.Columns.Add(av_163, 100)
                                rrLbx_3.Columns.Add(av_213, 70)
                                rrLbx_3.Columns.Add("Last_Cost", 70)
                            ElseIf nameform <> "PAGO2" And nameform <> "NUEVO_GASTO" And nameform <> "AJUSTE_ANE" Then
                                rrLbx_3.Columns.Add(av_163, 100)
                            End If
                        End If
                        ' The subitems read for each form match the columns added above, so the
                        ' procedure must return at least that many columns for the form.
                        While recSet.Read()
                            Dim lbasd As ListViewItem
                            lbasd = New ListViewItem(recSet(0).ToString)
                            lbasd.SubItems.Add(recSet(1))
                            If nameform = "FACTURA" Or nameform = "PEDIDO" Then
                                lbasd.SubItems.Add(recSet(2))
                                lbasd.SubItems.Add(recSet(3))
                                lbasd.SubItems.Add(recSet(4))
                                lbasd.SubItems.Add(recSet(5))
                            ElseIf nameform = "NC" Or nameform = "NDE" Then
                                lbasd.SubItems.Add(recSet(2))
                                lbasd.SubItems.Add(recSet(3))
                            ElseIf nameform = "COMPRA" Then '(*) 26.08.23 se agrega columna costo final de venta y promedio a consultar
                                lbasd.SubItems.Add(recSet(2))
                                lbasd.SubItems.Add(recSet(3))
                                lbasd.SubItems.Add(recSet(4))
                            ElseIf nameform <> "PAGO2" And nameform <> "NUEVO_GASTO" And nameform <> "AJUSTE_ANE" Then
                                lbasd.SubItems.Add(recSet(2))
                            End If
                            rrLbx_3.Items.Add(lbasd)
                        End While
                    Else
                        ' With no matches the user is told, and in O_COMPRA focus moves to TB_8.
                        MsgBox(av_84)
                        If nameform = "O_COMPRA" Then
                            TB_8.Focus()
                        End If

                        rrLbx_3.Visible = False
                    End If
                    recSet.Close()
                    datConnection.Close()
                    TAAB = False

                End If

                ' Focus moves into rrLbx_3 with TAAB True, so the next keys reach rrLbx_3_KeyUp
                ' for paging.
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                    TAAB = True
                    rrLbx_3.Focus()
                End If

            End If
        End If
        Exit Sub

fiveyearerror:
        ' The cleanup checks recSet and both connections before closing them, because the error
        ' may have occurred before any of them was opened.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        If datConnection3.State = ConnectionState.Open Then
            datConnection3.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' For FACTURA, this handler searches cr_table2 by NAME for sellers of TIPO V or A in the
    ''' current company, excluding one support address. It shows the first two characters of MAIL as
    ''' the code, in name order, using the same list and error cleanup as the TB_16 search.
    ''' </summary>
    Private Sub TB_52_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_52.KeyUp
        On Error GoTo fiveyearerror
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_52.Text <> "" And e.KeyCode = Keys.Enter Then
            If validacionSQL(TB_52.Text, av_154) = True Then
                TB_52.Focus()
            Else
                conexionppal()
                If nameform = "FACTURA" Then
                    fromcontrl = "TB_52"
                    tabla = "cr_table2"
                    Sql.CommandText = "Select SUBSTRING([MAIL], 1, 2), [NAME] from " & tabla & " WHERE MAIL <> 'soporte@vendor.example' AND COMPANY = @camp2 AND [NAME] LIKE @camp1 AND (TIPO = 'V' OR TIPO = 'A') ORDER BY [NAME] ASC"
                    Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                End If
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_52.Text & "%"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                ''recibiendo datos recordset
                If recSet.HasRows = True Then
                    rrLbx_3.Items.Clear()
                    If rrLbx_3.Visible = False Then
                        rrLbx_3.Columns.Clear()
                        rrLbx_3.Visible = True
                        ' The list is placed directly under TB_52 with the same width, showing two
                        ' columns: the code and the name.
                        rrLbx_3.Left = TB_52.Left
                        rrLbx_3.Top = TB_52.Top + 26
                        rrLbx_3.Width = TB_52.Width
                        rrLbx_3.Columns.Add("DOCUMENT ", 50) ''&&& 06.11.2019 
                        rrLbx_3.Columns.Add("NAME", 200)
                    End If
                    While recSet.Read()
                        Dim lbasd As ListViewItem
                        lbasd = New ListViewItem(recSet(0).ToString)
                        lbasd.SubItems.Add(recSet(1))
                        rrLbx_3.Items.Add(lbasd)
                    End While
                Else
                    MsgBox(av_84)
                    rrLbx_3.Visible = False
                End If
                recSet.Close()
                ' Enter moves focus into the result list before the main connection is closed.
                If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                    rrLbx_3.Focus()
                End If
                datConnection.Close()
            End If
        End If
        Exit Sub

fiveyearerror:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' On leaving TB_54, numeric text is stored in trm_valor and shown with two decimal places, so
    ''' "1234.5" becomes "1,234.50" under a culture that uses commas for grouping. Non-numeric text
    ''' brings a message and clears the box. calcpaque runs in every case, including when the box is
    ''' empty.
    ''' </summary>
    Private Sub TB_54_Leave(sender As Object, e As EventArgs) Handles TB_54.Leave
        If TB_54.Text <> "" Then
            If IsNumeric(TB_54.Text) = True Then
                trm_valor = TB_54.Text
                TB_54.Text = FormatNumber(trm_valor, 2)
            Else
                MessageBox.Show(av_111)
                TB_54.Text = ""
            End If
        End If
        calcpaque()
    End Sub

    ''' <summary>
    ''' This works the same way as TB_54 but stores the value in flete_valor, and no recalculation
    ''' follows.
    ''' </summary>
    Private Sub TB_55_Leave(sender As Object, e As EventArgs) Handles TB_55.Leave
        If TB_55.Text <> "" Then
            If IsNumeric(TB_55.Text) = True Then
                flete_valor = TB_55.Text
                TB_55.Text = FormatNumber(flete_valor, 2)
            Else
                MessageBox.Show(av_111)
                TB_55.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plus, from either the main keyboard or the keypad, raises filaini by 5 and reloads the list.
    ''' Minus lowers it by 5, so 10 becomes 5 and the local query then shows rows 6 to 10. At 0,
    ''' minus reloads the same first page instead of going negative. The local reload is used only
    ''' for FACTURA with server-local sync on and a last search from TB_14 or TB_16.
    ''' </summary>
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then ''&&& 03.10.2019
            filaini = filaini + 5
            If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                nexttop_local()
            Else
                nexttop()
            End If

        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            If filaini = 0 Then
                If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                    nexttop_local()
                Else
                    nexttop()
                End If
            Else
                filaini = filaini - 5
                If hab_server_local = "S" And nameform = "FACTURA" And (fromcontrl = "TB_14" Or fromcontrl = "TB_16") Then
                    nexttop_local()
                Else
                    nexttop()
                End If
            End If
        End If
    End Sub
End Class
