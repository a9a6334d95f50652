' Type-ahead lookups for the CLIENTE form. Pressing Enter in TB_14, TB_17 or TB_37 runs a TOP 5
' LIKE query, chosen by nameform, through the shared Sql command, recSet reader and datConnection
' (opened by conexionppal), and fills the list view rrLbx_3 just under that box. Enter inside the
' list copies the chosen row into fields or globals, and salirlistview3 then hides the list and
' moves focus. fromcontrl must be set before the list opens, because the selection and focus
' branches read it; it is cleared on exit. Option Compare Text makes every nameform and fromcontrl
' test case-insensitive.
Option Compare Text
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For USUARIOS with TB_1 still empty, leaving TB_14 looks up an exact NAME match and, if one
    ''' exists, loads that record into the form. The rrLbx_3.Visible test skips the lookup when
    ''' focus is leaving only because the suggestion list opened.
    ''' </summary>
    Private Sub TB_14_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_14.Leave
        On Error GoTo myerror
        If nameform = "USUARIOS" And TB_1.Text = "" And TB_14.Text <> "" And rrLbx_3.Visible = False Then
            rrLbx_3.Visible = False
            ' A True result from validacionSQL keeps focus in TB_14 and stops before any database
            ' work.
            If validacionSQL(TB_14.Text, av_154) = True Then
                TB_14.Focus()
                Exit Sub
            End If
            'busco
            conexionppal()

            ' Select * is read by column position below, from Item(1) to Item(18), so any change
            ' to the column order of cr_table2 shifts every field this fills.
            Sql.CommandText = "Select * from cr_table2 WHERE COMPANY = @company AND NAME = @camp1 AND TIPO <> 'A' AND TIPO <> 'V'"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared right after execution so the next query on the shared Sql
            ' command starts with no leftover @camp1 or @company.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                MsgBox(av_124)

                ' Only the first matching row is loaded, even if several customers share the name.
                recSet.Read()
                'cliente existente. lo selecciono
                TB_5.Text = recSet.Item(1)  'nit
                TB_2.Text = recSet.Item(3)  'regimen
                TB_14.Text = recSet.Item(4)  'nombre
                TB_1.Text = recSet.Item(5)  'documento
                TB_7.Text = recSet.Item(7)  'first name
                TB_8.Text = recSet.Item(8)  'last name
                ' tipo_u joins column 9 and column 1 with +, so it depends on both values being
                ' non-null.
                tipo_u = recSet.Item(9) + recSet.Item(1)
                TB_6.Text = recSet.Item(9) 'name

                numero1 = recSet.Item(10)   'credit limit
                ' FormatNumber with zero decimals rounds and groups digits by the regional
                ' settings, e.g. 1500000.4 shows as 1,500,000 under en-US.
                TB_4.Text = FormatNumber(numero1, 0)

                TB_10.Text = recSet.Item(11)  'fech retencion
                numero2 = recSet.Item(13)     'porcentaje
                TB_9.Text = FormatNumber(numero2, 0)

                CB_30.Text = recSet.Item(14) 'ciudad

                If IsDBNull(recSet.Item(15)) = True Then
                    CB_31.Text = ""
                Else
                    CB_31.Text = recSet.Item(15)
                End If

                ' A null column 18 falls back to the fixed 1910-01-01 date so TB_12 is never left
                ' empty.
                If IsDBNull(recSet.Item(18)) = True Then
                    date_birthday = "1910-01-01"
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                Else
                    date_birthday = recSet.Item(18)
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                End If

            End If
            recSet.Close()
            datConnection.Close()
        End If
        Exit Sub
' Shared cleanup for any runtime error: it clears parameters, closes the reader and connection if
' still open, and shows the error text, so the next lookup can reuse the same objects.
myerror:
        Sql.Parameters.Clear()
        If Not (recSet.IsClosed) Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Searches cities while the user types in TB_17; any key other than Enter just hides the list.
    ''' </summary>
    Private Sub TB_17_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_17.KeyUp
        On Error GoTo myerror
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_17.Text <> "" And e.KeyCode = Keys.Enter Then 'busqueda del city
            If validacionSQL(TB_17.Text, av_154) = True Then
                TB_17.Focus()
                Exit Sub
            End If

            conexionppal()
            ' Only USUARIOS and PROVEEDOR set the city query; fromcontrl = "TB_17" later sends the
            ' selection back into TB_17 and code_city.
            If nameform = "USUARIOS" Or nameform = "PROVEEDOR" Then
                fromcontrl = "TB_17"
                tabla = "cr_table28"  'city
                Sql.CommandText = "Select TOP 5 DOCUMENT, CITY from " & tabla & " WHERE CITY LIKE @camp1 ORDER BY CITY ASC"
            End If

            ' The text is wrapped in wildcards, so typing "bog" matches any CITY containing "bog"
            ' anywhere, and at most five rows come back in alphabetical order.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_17.Text & "%"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear() 'limpio el control
                ' Columns and position are rebuilt only when the list is hidden; when it is
                ' already showing, only its rows are replaced.
                If rrLbx_3.Visible = False Then 'si no tiene filas lo agrego y si esta vis lo limpio
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_17.Left
                    ' The list is placed 26 pixels below the top of the text box so it drops down
                    ' right under it.
                    rrLbx_3.Top = TB_17.Top + 26
                    rrLbx_3.Width = TB_17.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 50)
                    rrLbx_3.Columns.Add("NOMBRE", 200)
                End If
                While recSet.Read
                    Dim row As New ListViewItem(recSet(0).ToString) 'codigo
                    row.SubItems.Add(recSet.Item(1)) 'descripcion
                    rrLbx_3.Items.Add(row)
                End While
            Else
                ' With no matches a message appears and the list is hidden, so a stale list from
                ' an earlier search is not left open.
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If
            recSet.Close()
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                rrLbx_3.Focus()
            End If

            datConnection.Close()
        End If
        Exit Sub
myerror:
        Sql.Parameters.Clear()
        If Not (recSet.IsClosed) Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Main search box: the table and the columns searched depend on nameform. fromcontrl is
    ''' cleared, so a selection falls through to the plain per-form branch in rrLbx_3_KeyDown.
    ''' </summary>
    Private Sub TB_14_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_14.KeyUp
        On Error GoTo myerror
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If

        If TB_14.Text <> "" And e.KeyCode = Keys.Enter Then 'busqueda del cliente
            conexionppal()
            fromcontrl = ""
            If nameform = "USUARIOS" Then
                tabla = "cr_table2" 'clientes

                ' The customer search leaves out TIPO 'A' and 'V' rows and APTO '0000', and
                ' returns APTO as the code that rrLbx_3_KeyDown copies into TB_1.
                Sql.CommandText = "Select TOP 5 APTO, NAME from " & tabla & " WHERE COMPANY = @company AND NAME LIKE  @camp1  AND TIPO <> 'A'" & " AND TIPO <> 'V' AND APTO <> '0000' ORDER BY NAME ASC"

            ElseIf nameform = "NOVEDAD" Or nameform = "ASIGNNOV" Then
                tabla = "cr_table5"  'novedad
                ' SUBSTRING(DOCUMENT,6,10) drops the first five characters and keeps up to ten
                ' from the sixth on, so 'ABCDE1234' shows as '1234'.
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @company AND DESCR LIKE  @camp1  ORDER BY DESCR ASC"

            ElseIf nameform = "CUENTA" Or nameform = "PRESUP" Then 'For del plan de cuentas o presupuesto
                'no hay clientes para la cuenta
                tabla = "cr_table11"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @company AND DESCR LIKE @camp1 ORDER BY DESCR ASC"

            ElseIf nameform = "BANCO" Then
                tabla = "cr_table15"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @company AND DESCR LIKE @camp1 ORDER BY DESCR ASC"

            ElseIf nameform = "PROVEEDOR" Then
                tabla = "cr_table12"
                ' Suppliers keep up to fifteen characters after the first five instead of ten.
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,15), NAME from " & tabla & " WHERE COMPANY = @company AND NAME LIKE @camp1 ORDER BY NAME ASC"
            End If

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
            Sql.Parameters.Add("@company", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear() 'limpio el control
                If rrLbx_3.Visible = False Then 'si no tiene filas lo agrego y si esta vis lo limpio
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_14.Left
                    rrLbx_3.Width = TB_14.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)
                End If
                While recSet.Read
                    Dim row As New ListViewItem(recSet(0).ToString) 'codigo
                    row.SubItems.Add(recSet.Item(1)) 'descripcion
                    rrLbx_3.Items.Add(row)
                End While
            Else
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If
            recSet.Close()
            ' The list is moved under TB_14 again here, because TB_17 or TB_37 may have positioned
            ' it last while it stayed visible.
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                rrLbx_3.Left = TB_14.Left
                rrLbx_3.Top = TB_14.Top + 26
                rrLbx_3.Width = TB_14.Width
                rrLbx_3.Focus()
            End If
            datConnection.Close()
        End If
        Exit Sub
myerror:
        Sql.Parameters.Clear()
        If Not (recSet.IsClosed) Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub TB_37_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_37.KeyUp
        On Error GoTo myerror
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If validacionSQL(TB_37.Text, av_154) = True Then
            TB_37.Focus()
            Exit Sub
        End If
        ' Account search for PROVEEDOR only. It filters on the fixed COMPANY 'NOMIN' instead of
        ' codempresa, so there is no @company parameter.
        If TB_37.Text <> "" And e.KeyCode = Keys.Enter And nameform = "PROVEEDOR" Then 'busqueda del plan cuentas
            'buscar de la cuenta
            conexionppal()
            If nameform = "PROVEEDOR" Then
                fromcontrl = "TB_37"
                tabla = "cr_table11" 'cuentas
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR, TIPO, OBSERV from " & tabla & " WHERE COMPANY = 'NOMIN' AND DESCR LIKE @camp1 ORDER BY DESCR ASC"
            End If

            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_37.Text & "%"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear() 'limpio el control
                If rrLbx_3.Visible = False Then 'si no tiene filas lo agrego y si esta vis lo limpio
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_37.Left
                    rrLbx_3.Width = TB_37.Width
                    ' TIPO and OBSERV get zero-width columns: they stay hidden but are carried in
                    ' each row, so rrLbx_3_KeyDown can read them as SubItems(2) and (3).
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)
                    rrLbx_3.Columns.Add("TIPO", 0)
                    rrLbx_3.Columns.Add("OBSERV", 0)
                End If
                While recSet.Read
                    Dim row As New ListViewItem(recSet(0).ToString) 'codigo
                    row.SubItems.Add(recSet.Item(1)) 'descripcion
                    row.SubItems.Add(recSet.Item(2)) 'tipo
                    row.SubItems.Add(recSet.Item(3)) 'observ
                    rrLbx_3.Items.Add(row)
                End While
            Else
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If
            recSet.Close()
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                rrLbx_3.Left = TB_37.Left
                rrLbx_3.Top = TB_37.Top + 26
                rrLbx_3.Width = TB_37.Width
                rrLbx_3.Focus()
            End If
            datConnection.Close()
        End If
        Exit Sub
myerror:
        Sql.Parameters.Clear()
        If Not (recSet.IsClosed) Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Plus moves filaini forward by five rows and minus moves it back by five, never below zero;
    ''' for example, 10 goes to 5, and 0 stays 0. nexttop is called in every case, including when
    ''' the offset does not change.
    ''' </summary>
    Private Sub rrLbx_3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyUp
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini += 5
            nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            If filaini = 0 Then
                nexttop()
            Else
                filaini -= 5
                nexttop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The branch order matters. The fromcontrl-specific cases for USUARIOS and PROVEEDOR come
    ''' before the plain ones, or a city or account pick would be treated as a customer or supplier
    ''' pick.
    ''' </summary>
    Private Sub rrLbx_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Return Then 'enter
            If rrLbx_3.SelectedItems.Count > 0 Then
                If nameform = "PRESUP" Then
                    Lb_21.Text = rrLbx_3.SelectedItems(0).Text
                ElseIf nameform = "USUARIOS" And fromcontrl = "TB_17" And CB_47.Visible = True Then
                    ' For users with CB_47 showing, choosing a city also reloads CB_47 with the
                    ' DOCUMENT values in cr_table35 for that city code.
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_17.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    conexionppal()
                    Sql.CommandText = "Select DOCUMENT from cr_table35 WHERE CODE_CITY = @camp1"
                    Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = code_city
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    ' CB_47 is cleared only when rows are found, so a city with no entries keeps
                    ' the previous items.
                    If recSet.HasRows Then
                        CB_47.Items.Clear()
                        While recSet.Read
                            CB_47.Items.Add(recSet.Item(0))
                        End While
                    End If
                    recSet.Close()
                    datConnection.Close()
                ElseIf nameform = "USUARIOS" And fromcontrl = "TB_17" Then
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_17.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "USUARIOS" Then
                    TB_1.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_user()
                ElseIf nameform = "NOVEDAD" Then
                    TB_1.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_noved()
                ElseIf nameform = "CUENTA" Then
                    TB_1.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_cuenta()
                ElseIf nameform = "BANCO" Then
                    TB_1.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_banco()
                ElseIf nameform = "PROVEEDOR" And fromcontrl = "TB_17" Then
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_17.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "PROVEEDOR" And fromcontrl = "TB_37" Then
                    ' The hidden TIPO and OBSERV columns of the chosen account feed tipo_gasto and
                    ' observ_gasto along with the account code.
                    code_cuenta_gasto = rrLbx_3.SelectedItems(0).Text
                    TB_37.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    tipo_gasto = rrLbx_3.SelectedItems(0).SubItems(2).Text
                    observ_gasto = rrLbx_3.SelectedItems(0).SubItems(3).Text
                ElseIf nameform = "PROVEEDOR" Then
                    TB_1.Text = rrLbx_3.SelectedItems(0).Text
                    TB_14.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    call_proveed()
                End If
            End If
            ' It runs on every Enter in the list, even when nothing is selected, so the list
            ' always closes.
            salirlistview3()
        End If
    End Sub

    ''' <summary>
    ''' Closes the suggestion list, resets paging to the first row, and sends focus to the next
    ''' field, chosen from nameform and the box that opened the list.
    ''' </summary>
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        ' The paging offset returns to zero so the next search starts on its first five rows.
        filaini = 0
        ' Users go on to TB_18 after a city only while TB_18 is visible; otherwise they fall
        ' through to the later branches.
        If nameform = "USUARIOS" And fromcontrl = "TB_17" And TB_18.Visible = True Then
            TB_18.Focus()
        ElseIf nameform = "PROVEEDOR" And fromcontrl = "TB_17" Then
            TB_16.Focus()
        ElseIf nameform = "PROVEEDOR" And fromcontrl = "TB_37" Then
            TB_6.Focus()
        ElseIf nameform = "PROVEEDOR" Then
            TB_1.Focus()
        ElseIf nameform = "CUENTA" Then
            CB_30.Focus()
        Else
            TB_2.Focus()
        End If
        ' fromcontrl is cleared last because the focus choice above still depends on it.
        fromcontrl = ""
    End Sub

End Class
