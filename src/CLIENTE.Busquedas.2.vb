' Implements type-ahead lookups on the shared CLIENTE form. Pressing Enter in TB_14, TB_17 or
' TB_37 runs a TOP 5 LIKE query, chosen by nameform, and shows the rows in the floating list
' rrLbx_3 under that box. Enter in the list writes the chosen row back to the form, and
' salirlistview3 then hides the list and moves focus. fromcontrl records which box opened the list
' and is cleared on exit. All handlers share the connection opened by conexionppal, the Sql
' command and the recSet reader, and Text compare mode makes the nameform tests case-insensitive.
Option Compare Text
Imports System.Data.SqlClient
Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exact-name lookup for USUARIOS when leaving TB_14. Fields are copied by column ordinal, so
    ''' the column order of cr_table2 must not change.
    ''' </summary>
    Private Sub TB_14_Leave(sender As Object, e As EventArgs) Handles TB_14.Leave
        On Error GoTo Error_TB_14_Leave
        ' Runs only while TB_1 is empty, so leaving the name box does not overwrite a record that
        ' is already loaded.
        If nameform = "USUARIOS" And TB_1.Text = "" And TB_14.Text <> "" Then
            ' A True result from validacionSQL rejects the text: focus goes back to the box and no
            ' query runs.
            If validacionSQL(TB_14.Text, av_154) = True Then TB_14.Focus() : Exit Sub
            conexionppal()
            Sql.CommandText = "Select * from cr_table2 WHERE COMPANY = @emp AND NAME = @camp1 AND TIPO <> 'A' AND TIPO <> 'V'"
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Parameters are cleared as soon as the reader opens because Sql is shared; otherwise
            ' the next handler would add a second @emp or @camp1 to the same command.
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                MsgBox(av_124)
                ' Only the first matching row is used, even if several rows share the name.
                recSet.Read()
                TB_5.Text = recSet(1)
                TB_2.Text = recSet(3)
                TB_14.Text = recSet(4)
                TB_1.Text = recSet(5)
                TB_7.Text = recSet(7)
                TB_8.Text = recSet(8)
                ' tipo_u is built from columns 9 and 1 together, while TB_6 shows column 9 alone.
                tipo_u = recSet(9) + recSet(1)
                TB_6.Text = recSet(9)
                numero1 = recSet(10)
                ' FormatNumber with 0 decimals rounds and adds grouping, so 1234567.6 shows as
                ' 1,234,568 under a comma-grouping culture.
                TB_4.Text = FormatNumber(numero1, 0)
                TB_10.Text = recSet(11)
                numero2 = recSet(13)
                TB_9.Text = FormatNumber(numero2, 0)
                CB_30.Text = recSet(14)
                ' Column 15 may be NULL, and DBNull cannot be assigned to Text, so it is blanked
                ' instead.
                If IsDBNull(recSet(15)) Then
                    CB_31.Text = ""
                Else
                    CB_31.Text = recSet(15)
                End If
                If IsDBNull(recSet(18)) Then
                    ' A missing birth date is replaced with the fixed default, so TB_12 always
                    ' receives a yyyy-MM-dd value.
                    date_birthday = "1910-01-01"
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                Else
                    date_birthday = recSet(18)
                    TB_12.Text = Format(date_birthday, "yyyy-MM-dd")
                End If
            End If
            ' The reader is closed before the connection. The error path below does the same
            ' cleanup conditionally.
            recSet.Close()
            datConnection.Close()
        End If
        Exit Sub
' Reached on any runtime error after On Error. It clears parameters, closes the reader and
' connection only if they are still open, then reports the error text.
Error_TB_14_Leave:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' City search. Any key other than Enter hides the list, so typing again dismisses stale
    ''' suggestions.
    ''' </summary>
    Private Sub TB_17_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_17.KeyUp
        On Error GoTo Error_TB_17_KeyUp
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If TB_17.Text <> "" And e.KeyCode = Keys.Enter Then
            If validacionSQL(TB_17.Text, av_154) = True Then TB_17.Focus() : Exit Sub
            conexionppal()
            ' Only USUARIOS and PROVEEDOR set the command text here.
            If nameform = "USUARIOS" Or nameform = "PROVEEDOR" Then 'busca en municipios CITY
                ' Marks TB_17 as the source, so rrLbx_3_KeyDown writes the pick to the city box
                ' and salirlistview3 chooses the following field.
                fromcontrl = "TB_17"
                tabla = "cr_table28"
                Sql.CommandText = "Select TOP 5 DOCUMENT, CITY from " & tabla & " WHERE CITY LIKE @camp1 ORDER BY CITY ASC"
            End If
            ' Wrapping in % gives a contains match, so "bog" matches any CITY with those letters
            ' anywhere.
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_17.Text & "%"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                ' Columns and rows are loaded only when the list was hidden. Because every
                ' non-Enter key hides it, a new search normally comes through here.
                If rrLbx_3.Visible = False Then
                    Dim list As ListViewItem
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_17.Left
                    ' Placed 26 pixels below the top of the box, with the same left edge and
                    ' width, so it drops down under TB_17.
                    rrLbx_3.Top = TB_17.Top + 26
                    rrLbx_3.Width = TB_17.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 50)
                    rrLbx_3.Columns.Add("NOMBRE", 200)
                    While recSet.Read
                        list = New ListViewItem(recSet(0).ToString)
                        list.SubItems.Add(recSet(1))
                        rrLbx_3.Items.Add(list)
                    End While
                End If
            Else
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If
            recSet.Close()
            ' Moves focus to the list so that its KeyDown handler receives the Enter that picks a
            ' row.
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then rrLbx_3.Focus()
            datConnection.Close()
        End If
        Exit Sub
Error_TB_17_KeyUp:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Name or description search. nameform chooses the table and columns, and every query returns
    ''' a code in column 0 and a name in column 1.
    ''' </summary>
    Private Sub TB_14_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_14.KeyUp
        On Error GoTo Error_TB_14_KeyUp
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        ' Validation happens before the empty-text check here, unlike in TB_17_KeyUp.
        If validacionSQL(TB_14.Text, av_154) = True Then TB_14.Focus() : Exit Sub
        If TB_14.Text <> "" And e.KeyCode = Keys.Enter Then
            conexionppal()
            ' An empty fromcontrl makes rrLbx_3_KeyDown treat the pick as a whole-record load into
            ' TB_1 and TB_14.
            fromcontrl = ""
            If nameform = "USUARIOS" Then
                tabla = "cr_table2"
                ' Rows with TIPO A or V and APTO '0000' are left out of the user suggestions.
                Sql.CommandText = "Select TOP 5 APTO, NAME from " & tabla & " WHERE COMPANY = @emp AND NAME LIKE  @camp1  AND TIPO <> 'A' AND TIPO <> 'V' AND APTO <> '0000' ORDER BY NAME ASC"
            ElseIf nameform = "NOVEDAD" Or nameform = "ASIGNNOV" Then
                tabla = "cr_table5"
                ' SUBSTRING(DOCUMENT,6,10) drops the first five characters, so a DOCUMENT of
                ' XXXXX0042 shows as 0042.
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @emp AND DESCR LIKE  @camp1  ORDER BY DESCR ASC"
            ElseIf nameform = "CUENTA" Or nameform = "PRESUP" Then
                tabla = "cr_table11"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @emp AND DESCR LIKE @camp1 ORDER BY DESCR ASC"
            ElseIf nameform = "BANCO" Then
                tabla = "cr_table15"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR from " & tabla & " WHERE COMPANY = @emp AND DESCR LIKE @camp1 ORDER BY DESCR ASC"
            ElseIf nameform = "PROVEEDOR" Then
                tabla = "cr_table12"
                ' Providers take up to 15 characters after the first five, rather than 10.
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,15), NAME from " & tabla & " WHERE COMPANY = @emp AND NAME LIKE @camp1 ORDER BY NAME ASC"
            End If
            Sql.Parameters.Add("@emp", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                If rrLbx_3.Visible = False Then
                    Dim list As ListViewItem
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    ' Top is not set here; it is set below, just before the list takes focus.
                    rrLbx_3.Left = TB_14.Left
                    rrLbx_3.Width = TB_14.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)
                    While recSet.Read
                        list = New ListViewItem(recSet(0).ToString)
                        list.SubItems.Add(recSet(1))
                        rrLbx_3.Items.Add(list)
                    End While
                End If
            Else
                MsgBox(av_84)
                rrLbx_3.Visible = False
            End If
            recSet.Close()
            If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Down Then
                rrLbx_3.Left = TB_14.Left
                rrLbx_3.Top = TB_14.Top + 26
                rrLbx_3.Width = TB_14.Width
                rrLbx_3.Focus()
            End If
            datConnection.Close()
        End If
        Exit Sub
Error_TB_14_KeyUp:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Expense-account search, active only for PROVEEDOR. It reads cr_table11 with the company
    ''' fixed to 'NOMIN' instead of codempresa.
    ''' </summary>
    Private Sub TB_37_KeyUp(sender As Object, e As KeyEventArgs) Handles TB_37.KeyUp
        On Error GoTo Error_TB_37_KeyUp
        If e.KeyCode <> Keys.Enter Then
            rrLbx_3.Visible = False
            Exit Sub
        End If
        If validacionSQL(TB_37.Text, av_154) = True Then TB_37.Focus() : Exit Sub
        If TB_37.Text <> "" And e.KeyCode = Keys.Enter And nameform = "PROVEEDOR" Then
            conexionppal()
            If nameform = "PROVEEDOR" Then
                fromcontrl = "TB_37"
                tabla = "cr_table11"
                Sql.CommandText = "Select TOP 5 SUBSTRING(DOCUMENT,6,10), DESCR, TIPO, OBSERV from " & tabla & " WHERE COMPANY = 'NOMIN' AND DESCR LIKE @camp1 ORDER BY DESCR ASC"
            End If
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "%" & TB_37.Text & "%"
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                rrLbx_3.Items.Clear()
                If rrLbx_3.Visible = False Then
                    Dim list As ListViewItem
                    rrLbx_3.Columns.Clear()
                    rrLbx_3.Visible = True
                    rrLbx_3.Left = TB_37.Left
                    rrLbx_3.Width = TB_37.Width
                    rrLbx_3.Columns.Add("DOCUMENT ", 100)
                    rrLbx_3.Columns.Add("NOMBRE", 450)
                    ' TIPO and OBSERV get zero width, so they are hidden but still kept as
                    ' SubItems(2) and (3), which rrLbx_3_KeyDown copies into tipo_gasto and
                    ' observ_gasto.
                    rrLbx_3.Columns.Add("TIPO", 0)
                    rrLbx_3.Columns.Add("OBSERV", 0)
                    While recSet.Read
                        list = New ListViewItem(recSet(0).ToString)
                        list.SubItems.Add(recSet(1))
                        list.SubItems.Add(recSet(2))
                        list.SubItems.Add(recSet(3))
                        rrLbx_3.Items.Add(list)
                    End While
                End If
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
Error_TB_37_KeyUp:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed() Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Plus and minus keys move filaini in steps of 5 and call nexttop. Minus at 0 leaves filaini
    ''' at 0, so it never goes negative here.
    ''' </summary>
    Private Sub rrLbx_3_KeyUp(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyUp 'scroll with key 22/02/2023
        If e.KeyCode = Keys.Oemplus Or e.KeyCode = Keys.Add Then
            filaini = filaini + 5
            nexttop()
        ElseIf e.KeyCode = Keys.OemMinus Or e.KeyCode = Keys.Subtract Then
            If filaini = 0 Then
                nexttop()
            Else
                filaini = filaini - 5
                nexttop()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter applies the selected row. The ElseIf order matters: branches that test fromcontrl come
    ''' before the plain nameform branch, so a city pick under USUARIOS is not loaded as a user.
    ''' </summary>
    Private Sub rrLbx_3_KeyDown(sender As Object, e As KeyEventArgs) Handles rrLbx_3.KeyDown
        If e.KeyCode = Keys.Enter Then
            If rrLbx_3.SelectedItems.Count > 0 Then
                ' PRESUP only copies the code into Lb_21.
                If nameform = "PRESUP" Then
                    Lb_21.Text = rrLbx_3.SelectedItems(0).Text
                ElseIf nameform = "USUARIOS" And fromcontrl = "TB_17" And CB_47.Visible = True Then
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_17.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                    conexionppal()
                    Sql.CommandText = "Select DOCUMENT from cr_table35 WHERE CODE_CITY = @city"
                    Sql.Parameters.Add("@city", SqlDbType.VarChar).Value = code_city
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    Sql.Parameters.Clear()
                    If recSet.HasRows Then
                        Me.CB_47.Items.Clear()
                        Do While recSet.Read
                            Me.CB_47.Items.Add(recSet(0))
                        Loop
                    End If
                    recSet.Close()
                    datConnection.Close()
                ElseIf nameform = "USUARIOS" And fromcontrl = "TB_17" Then
                    code_city = rrLbx_3.SelectedItems(0).Text
                    TB_17.Text = rrLbx_3.SelectedItems(0).SubItems(1).Text
                ElseIf nameform = "USUARIOS" Then
                    ' Column 0 goes to TB_1 and the name to TB_14, then control passes to
                    ' call_user; the other forms follow the same pattern with their own loader.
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
                    ' Stores the account code and the hidden TIPO and OBSERV values for later use
                    ' by the provider form.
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
            ' Called on every Enter, even with nothing selected, so the list always closes.
            salirlistview3()
        End If
    End Sub
    ''' <summary>
    ''' Hides the list, resets filaini and sets focus based on nameform and fromcontrl. fromcontrl
    ''' is read before it is cleared, so the next search starts with no source box.
    ''' </summary>
    Private Sub salirlistview3()
        rrLbx_3.Visible = False
        filaini = 0
        ' A USUARIOS city pick goes to TB_18 only when it is visible; otherwise no branch matches
        ' until the final Else, which focuses TB_2.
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
        fromcontrl = ""
    End Sub
End Class
