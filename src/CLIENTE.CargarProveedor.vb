' Option Compare Text makes every string "=" and "<>" in this file case-insensitive, so tests such
' as tipo_proveed = "E", recSet(12) = "1" or nameform = "PROVEEDOR" also match lower-case values.
' The code loads records into the form's fields when the user presses Enter in TB_1 or TB_2,
' choosing the loader from nameform. Each loader opens the shared connection through conexionppal
' and prefixes the typed key with codempresa. It runs a parameterized query on the shared Sql
' command and copies reader columns by position into controls, then closes the reader and the
' connection. The supplier loader also looks up a city and expands a packed payroll string into
' rLbx_2 rows before calling calcpaque. nexttop fills the rrLbx_3 search list five rows at a time.
Option Compare Text

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the cr_table12 record for the key in TB_1, then runs a city lookup and one cr_table11
    ''' lookup per payroll entry, all on the same open connection, which is closed only after the
    ''' loop.
    ''' </summary>
    Private Sub call_proveed()
        On Error GoTo fallo
        ' When validacionSQL rejects the typed key, nothing is queried and focus returns to TB_1.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus() : Exit Sub
        End If
        ' conexionppal must run before the command is given datConnection; every path out of this
        ' method closes that connection again.
        conexionppal()
        ' The IsNull defaults give the reader a value in every column that the code reads, so the
        ' direct assignments below do not meet DBNull. A missing ACTIVO counts as active and a
        ' missing date comes back as a fixed date.
        Sql.CommandText = "Select [NAME], [MAIL], PHONE1, PHONE2, TIPO, VALOR1, VALOR2, OBSERV, IsNull(ACTIVO, '1'), IsNull(ADRESS, ''), IsNull(CITY, ''), " & _
            "IsNull(SALARY, 0), IsNull(TIPO_CONTRATO, ''), IsNull(STRING1, ''), IsNull(STRING2, ''), IsNull(STRING3, ''), IsNull(STRING4, ''), IsNull(PERIOD_DAYS, 0), " & _
            "IsNull(FECHA_NACE, '1009-01-01'), IsNull(FECHA_ING, '1009-01-01'), IsNull(NOMINA, '') " & _
            "from cr_table12 WHERE DOCUMENT = @camp1"
        ' Stored keys start with the company code, so the typed key alone would not match.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' With no row found, the city and payroll steps below must not load an earlier lookup's.
        code_city = ""
        nomina_par_empl = ""
        ' When no row matches, the controls keep whatever the previous lookup put there.
        If recSet.HasRows = True Then
            recSet.Read()
            TB_14.Text = recSet(0)
            TB_5.Text = recSet(1)
            TB_7.Text = recSet(2)
            TB_8.Text = recSet(3)
            ' Any TIPO other than "E" (or "e") falls into the second label.
            tipo_proveed = recSet(4)
            If tipo_proveed = "E" Then
                CB_42.Text = av_367
            Else
                CB_42.Text = av_356
            End If
            TB_10.Text = recSet(7)
            ' Only "0" shows NO, so a null ACTIVO, already turned into '1' by the query, shows SI.
            If recSet(8) = "0" Then
                CB_30.Text = "NO"
            Else
                CB_30.Text = "SI"
            End If
            TB_16.Text = recSet(9)
            ' numero2 keeps the salary after this method returns; the payroll amounts below and
            ' calcpaque work from it.
            numero2 = recSet(11)
            TB_9.Text = FormatNumber(numero2, 0)
            ' Codes outside 1 to 5 leave CB_33 showing its previous text.
            If recSet(12) = "1" Then
                CB_33.Text = av_371
            ElseIf recSet(12) = "2" Then
                CB_33.Text = av_372
            ElseIf recSet(12) = "3" Then
                CB_33.Text = av_373
            ElseIf recSet(12) = "4" Then
                CB_33.Text = av_374
            ElseIf recSet(12) = "5" Then
                CB_33.Text = av_375
            End If
            TB_38.Text = recSet(13)
            TB_39.Text = recSet(14)
            TB_40.Text = recSet(15)
            TB_41.Text = recSet(16)
            ' PERIOD_DAYS is kept in days_payment as well as shown in TB_19.
            days_payment = recSet(17)
            TB_19.Text = days_payment
            ' Format with "yyyy-MM-dd" turns the dates into text, so a date of 5 March 2020 shows
            ' as 2020-03-05.
            date_birthday = recSet(18)
            TB_35.Text = Format(date_birthday, "yyyy-MM-dd")
            fecha_vigencia = recSet(19)
            TB_36.Text = Format(fecha_vigencia, "yyyy-MM-dd")
            ' The CITY column holds a key into cr_table28; the display name is read in the next
            ' step.
            code_city = recSet(10)
            nomina_par_empl = recSet(20)
        End If
        recSet.Close()
        ' The reader from the first query is already closed here, which the shared command and
        ' connection need before they run another query. If the key has no matching row, TB_17
        ' keeps its earlier text.
        If code_city <> "" Then
            Sql.CommandText = "Select CITY from cr_table28 WHERE DOCUMENT = @camp1"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = code_city
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows = True Then
                recSet.Read()
                TB_17.Text = recSet(0)
            End If
            recSet.Close()
        Else
            TB_17.Text = ""
        End If

        ' The payroll string is parsed only when the record has one; otherwise rLbx_2 is left as
        ' it was.
        If nomina_par_empl <> "" Then
            rLbx_2.Items.Clear()
            Dim Iconti, index_f, index_l, marca_conce, Iconti_det, longi As Integer
            Dim code_t, fila_c, val_p As String
            ' The text after the "¤¤" marker gives the number of entries. Each entry n sits
            ' between the text "n~" and the text "(n+1)~".
            Iconti = 0 : index_f = 0 : index_l = 0 : marca_conce = InStr(1, nomina_par_empl, "¤¤", CompareMethod.Text)
            Iconti_det = 1
            ' The three characters after the marker are turned into an Integer by implicit
            ' conversion, so a non-numeric count raises an error and control jumps to fallo.
            longi = Mid(nomina_par_empl, marca_conce + 2, 3)
            fila_c = ""
            code_t = ""
            val_p = ""
            Dim rLbx_21 As ListViewItem
            ' Iconti is the length of the "n~" prefix: 2 for entries 1 to 9, 3 for 10 to 99, 4
            ' from 100 up.
            While longi >= Iconti_det
                If Iconti_det > 99 Then
                    Iconti = 4
                ElseIf Iconti_det > 9 Then
                    Iconti = 3
                Else
                    Iconti = 2
                End If
                ' Both InStr calls search from the start of the whole string, and a result of 0
                ' means that prefix was not found.
                index_f = InStr(1, nomina_par_empl, Iconti_det.ToString() & "~", CompareMethod.Text)
                index_l = InStr(1, nomina_par_empl, (Iconti_det + 1).ToString() & "~", CompareMethod.Text)
                ' fila_c is the text between the two prefixes. For "3~A12¬15¬4~", index_f points
                ' at "3", the cut starts two characters later, and fila_c becomes "A12¬15¬".
                fila_c = Mid(nomina_par_empl, index_f + Iconti, index_l - index_f - Iconti)
                ' Fields are separated by "¬": the first is the concept code, so code_t is "A12"
                ' in the example, and the slice then skips past it and its separator.
                code_t = Mid(fila_c, 1, InStr(1, fila_c, "¬", CompareMethod.Text) - 1)
                Iconti = Len(code_t)
                fila_c = Mid(fila_c, Iconti + 2, Len(fila_c))
                ' The second field is the value, "15" in the example; whatever follows the second
                ' "¬" is dropped.
                val_p = Mid(fila_c, 1, InStr(1, fila_c, "¬", CompareMethod.Text) - 1)
                Iconti = Len(val_p)
                fila_c = Mid(fila_c, Iconti + 2, Len(fila_c))
                ' Concept keys are stored as "NOMIN" plus the code, so "A12" is looked up as
                ' "NOMIN A12" without the space. A code with no row adds nothing to the list.
                Sql.CommandText = "Select DESCR, OBSERV, TIPO from [cr_table11] WHERE DOCUMENT = @camp1 AND COMPANY = 'NOMIN'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "NOMIN" & code_t
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()
                    ' Rows are numbered from the current count, so numbers stay consecutive even
                    ' when some codes are skipped. The columns are number, code, TIPO, DESCR,
                    ' OBSERV, value, a fixed "1.00" and amount.
                    rLbx_21 = New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    rLbx_21.SubItems.Add(code_t)
                    rLbx_21.SubItems.Add(recSet(2))
                    rLbx_21.SubItems.Add(recSet(0))
                    rLbx_21.SubItems.Add(recSet(1))
                    rLbx_21.SubItems.Add(FormatNumber(val_p, 2))
                    rLbx_21.SubItems.Add(FormatNumber(1, 2))
                    ' TIPO "R" gives a negative percentage of the salary: with numero2 = 1,000,000
                    ' and value 15, numero1 = 1,000,000 × 0.15 × -1 = -150,000.
                    If recSet(2) = "R" Then
                        numero1 = numero2 * (CDbl(val_p) / 100) * -1
                    Else
                        ' Otherwise a value above 100 counts as a fixed amount, so 250 gives 250,
                        ' and a value up to 100 counts as a percentage, so 15 gives 150,000.
                        If CDbl(val_p) > 100 Then
                            numero1 = CDbl(val_p)
                        Else
                            numero1 = numero2 * (CDbl(val_p) / 100)
                        End If
                    End If
                    rLbx_21.SubItems.Add(FormatNumber(numero1, 2))
                    rLbx_2.Items.Add(rLbx_21)
                End If
                recSet.Close()
                ' Scrolls the list so that the row just added can be seen.
                If rLbx_2.Items.Count > 0 Then rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()
                Iconti_det += 1
            End While
            ' calcpaque runs once, after all entries are in rLbx_2.
            calcpaque()
        End If
        ' Closes the connection on the normal path; fallo closes it when an error occurs.
        datConnection.Close()
        Exit Sub
' Error handler shared by every step above: it removes leftover parameters so the next command
' starts without them, closes whatever is still open and shows the error text.
fallo:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Like the other lookups, a failure clears the parameters and closes the reader and the
    ''' connection.
    ''' </summary>
    Private Sub call_presup()
        ' Looks up a cr_table13 record together with the DESCR of the cr_table11 row whose
        ' DOCUMENT equals its CUENTA. Unlike the TB_1 lookups, it calls validacionSQL on neither
        ' input.
        On Error GoTo fallo
        conexionppal()
        Sql.CommandText = "Select A13.*, A11.DESCR from cr_table13 A13, cr_table11 A11 WHERE A13.CUENTA = A11.DOCUMENT AND A13.DOCUMENT = @camp1"
        ' The key is the company code, the text of Lb_21 and the trimmed TB_2 text, joined without
        ' separators.
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            ' Mid from position 6 drops the first five characters of the stored keys, the same
            ' prefix that nexttop removes with SUBSTRING(DOCUMENT,6,...), so Lb_21 and TB_2 show
            ' the short codes.
            Lb_21.Text = Trim(Mid(recSet(1), 6, 20))
            TB_2.Text = Trim(Mid(recSet(2), 6, 10))
            ' Column 4 goes through numero1 so that it can be shown with two decimals.
            numero1 = recSet(4)
            TB_4.Text = FormatNumber(numero1, 2)
            TB_10.Text = recSet(5)
            TB_14.Text = recSet(6)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
fallo:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a cr_table15 record by the company-prefixed key in TB_1. Select * is read by ordinal,
    ''' so the columns used depend on the table's column order.
    ''' </summary>
    Private Sub call_banco()
        On Error GoTo fallo
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus() : Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select * from cr_table15 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            TB_14.Text = recSet(1)
            TB_10.Text = recSet(3)
            ' Column 4 is not wrapped in IsNull by this query, so DBNull is tested here; null and
            ' any value but "0" both show SI.
            If IsDBNull(recSet(4)) = False Then
                If recSet(4) = "0" Then
                    CB_30.Text = "NO"
                Else
                    CB_30.Text = "SI"
                End If
            Else
                CB_30.Text = "SI"
            End If
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
fallo:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads a cr_table11 record by the company-prefixed key in TB_1 into the account fields.
    ''' </summary>
    Private Sub call_cuenta()
        On Error GoTo fallo
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus() : Exit Sub
        End If
        conexionppal()
        ' Here too only ACTIVO "0" shows as inactive, since a null ACTIVO is returned as '1'.
        Sql.CommandText = "Select DESCR, TIPO, OBSERV, IsNull(ACTIVO, '1'), IsNull(CODIGO_NE, '') from cr_table11 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()
            TB_14.Text = recSet(0)
            ' TIPO "R" selects av_386; every other type selects av_387.
            If recSet(1) = "R" Then
                CB_42.Text = av_386
            Else
                CB_42.Text = av_387
            End If
            TB_10.Text = recSet(2)
            If recSet(3) = "0" Then
                CB_30.Text = av_366
            Else
                CB_30.Text = av_365
            End If
            ' CODIGO_NE, or an empty string when it is null, goes into TB_5.
            TB_5.Text = recSet(4)
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
fallo:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Enter in TB_1 runs the lookup that matches the current nameform; for any other nameform the
    ''' key does nothing.
    ''' </summary>
    Private Sub TB_1_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If nameform = "USUARIOS" Then
                call_user()
            ElseIf nameform = "NOVEDAD" Then
                call_noved()
            ElseIf nameform = "CUENTA" Then
                call_cuenta()
            ElseIf nameform = "BANCO" Then
                call_banco()
            ElseIf nameform = "PROVEEDOR" Then
                call_proveed()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in TB_2 loads the record for the PRESUP form only.
    ''' </summary>
    Private Sub TB_2_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            If nameform = "PRESUP" Then
                call_presup()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The rrLbx_3 search list is hidden as soon as it loses focus.
    ''' </summary>
    Private Sub rrLbx_3_Leave(sender As Object, e As EventArgs) Handles rrLbx_3.Leave
        rrLbx_3.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the selected rLbx_2 row back into the editing fields; which fields get which columns
    ''' depends on nameform.
    ''' </summary>
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then
            If nameform = "CONSECUTIVO" Then
                TB_5.Text = rLbx_2.SelectedItems(0).SubItems(1).Text
                tipoConse = TB_5.Text
                TB_1.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_2.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                ' The ReadOnly state follows column 4. When it is numeric and usuario has one
                ' particular value, TB_9 is not changed, so it keeps its earlier state. When it is
                ' numeric for other users, TB_9 is locked too.
                If IsNumeric(rLbx_2.SelectedItems(0).SubItems(4).Text) And usuario = "soporte@proveedor.example" Then
                    TB_1.ReadOnly = True : TB_2.ReadOnly = True : TB_8.ReadOnly = True
                ElseIf IsNumeric(rLbx_2.SelectedItems(0).SubItems(4).Text) = True Then
                    TB_1.ReadOnly = True : TB_2.ReadOnly = True : TB_8.ReadOnly = True : TB_9.ReadOnly = True
                Else
                    TB_1.ReadOnly = False : TB_2.ReadOnly = False : TB_8.ReadOnly = False : TB_9.ReadOnly = False
                End If
                TB_9.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(5).Text
                TB_7.Text = rLbx_2.SelectedItems(0).SubItems(6).Text
                CB_30.Text = rLbx_2.SelectedItems(0).SubItems(7).Text
                ' Under Option Compare Text, "s" also sets defecto.
                If CB_30.Text = "S" Then
                    defecto = True
                Else
                    defecto = False
                End If
                TB_8.Text = rLbx_2.SelectedItems(0).SubItems(8).Text
                ' fecha_vigencia and porc_iva take the shown text by implicit conversion, so text
                ' that cannot be converted raises an error, and this handler has no error handler.
                fecha_vigencia = TB_8.Text
                porc_iva = TB_7.Text
                TB_10.Text = rLbx_2.SelectedItems(0).SubItems(9).Text
                TB_11.Text = rLbx_2.SelectedItems(0).SubItems(10).Text
                TB_20.Text = rLbx_2.SelectedItems(0).SubItems(11).Text
                TB_24.Text = rLbx_2.SelectedItems(0).SubItems(12).Text
                TB_23.Text = rLbx_2.SelectedItems(0).SubItems(13).Text
                CB_31.Text = rLbx_2.SelectedItems(0).SubItems(14).Text
            ElseIf nameform = "PROVEEDOR" Then
                ' Reads back the columns that call_proveed builds: code, TIPO, DESCR and OBSERV.
                code_cuenta_gasto = rLbx_2.SelectedItems(0).SubItems(1).Text
                tipo_gasto = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_37.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                observ_gasto = rLbx_2.SelectedItems(0).SubItems(4).Text
                ' Column 5 is the entry value, so CDbl fails if that text is not numeric.
                numero1 = CDbl(rLbx_2.SelectedItems(0).SubItems(5).Text)
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(5).Text
                ' The row number is kept in indexlistv as text.
                indexlistv = rLbx_2.SelectedItems(0).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete removes only the first selected row, leaves the remaining row numbers unchanged,
    ''' clears indexlistv and recalculates through calcpaque.
    ''' </summary>
    Private Sub rLbx_2_KeyDown(sender As Object, e As KeyEventArgs) Handles rLbx_2.KeyDown
        If e.KeyCode = Keys.Delete Then
            If rLbx_2.SelectedItems.Count > 0 Then
                rLbx_2.Items.Remove(rLbx_2.SelectedItems(0))
                indexlistv = ""
                calcpaque()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills rrLbx_3 with one page of search matches for the current nameform, using filaini as the
    ''' row offset.
    ''' </summary>
    Private Sub nexttop()
        On Error GoTo fallo
        conexionppal()
        ' In the user form, searching from TB_17 looks up cities by the text of TB_17; every other
        ' search matches TB_14 anywhere in the name or description.
        If nameform = "USUARIOS" And fromcontrl = "TB_17" Then
            ' ROW_NUMBER orders the matches by name and the outer filter keeps rows above filaini
            ' up to filaini + 5, so filaini = 10 returns rows 11 to 15.
            Sql.CommandText = "Select DOCUMENT, CITY FROM " & _
            "(Select DOCUMENT, CITY, ROW_NUMBER() OVER (ORDER BY CITY) as row " & _
            "FROM cr_table28 " & _
            "Where CITY LIKE @camp2) as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_17.Text & "%"
        ElseIf nameform = "USUARIOS" Then
            Sql.CommandText = "Select APTO, NAME FROM " & _
            "(Select APTO, NAME, ROW_NUMBER() OVER (ORDER BY NAME) as row " & _
            "FROM cr_table2 " & _
            "Where COMPANY = @camp1 AND NAME LIKE @camp2 AND TIPO <> 'A' AND TIPO <> 'V' AND APTO <> '0000') as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        ElseIf nameform = "NOVEDAD" Or nameform = "ASIGNNOV" Then
            Sql.CommandText = "Select DOCUMENT, DESCR FROM " & _
            "(Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row " & _
            "FROM cr_table5 " & _
            "Where COMPANY = @camp1 AND DESCR LIKE @camp2) as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        ElseIf nameform = "CUENTA" Or nameform = "PRESUP" Then
            Sql.CommandText = "Select DOCUMENT, DESCR FROM " & _
            "(Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row " & _
            "FROM cr_table11 " & _
            "Where COMPANY = @camp1 AND DESCR LIKE @camp2) as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        ElseIf nameform = "BANCO" Then
            Sql.CommandText = "Select DOCUMENT, DESCR FROM " & _
            "(Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row " & _
            "FROM cr_table15 " & _
            "Where COMPANY = @camp1 AND DESCR LIKE @camp2) as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        ElseIf nameform = "PROVEEDOR" Then
            Sql.CommandText = "Select DOCUMENT, NAME FROM " & _
            "(Select SUBSTRING(DOCUMENT,6,15) AS DOCUMENT, NAME, ROW_NUMBER() OVER (ORDER BY NAME) as row " & _
            "FROM cr_table12 " & _
            "Where COMPANY = @camp1 AND NAME LIKE @camp2) as alias " & _
            "Where row > " & filaini.ToString() & " and row <=" & (filaini + 5).ToString()
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = "%" & TB_14.Text & "%"
        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' The list is cleared in both branches, so a page with no matches shows an empty list.
        If recSet.HasRows = True Then
            rrLbx_3.Items.Clear()
            While recSet.Read
                Dim itmx As New ListViewItem(recSet(0).ToString)
                itmx.SubItems.Add(recSet(1))
                If rrLbx_3.Columns.Count > 2 Then
                    itmx.SubItems.Add(recSet(2))
                    itmx.SubItems.Add(recSet(3))
                End If
                rrLbx_3.Items.Add(itmx)
            End While
        Else
            rrLbx_3.Items.Clear()
        End If
        recSet.Close()
        datConnection.Close()
        Exit Sub
fallo:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
End Class
