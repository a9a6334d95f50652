' Loads records into the CLIENTE form for the current lookup mode held in nameform, and serves the
' search popup. Pressing Enter in TB_1 or TB_2 runs one loader. Each loader opens the shared
' connection through conexionppal and runs a parameterized query on the shared Sql command, keyed
' by codempresa plus the typed code. It copies the row into controls, then closes the reader and
' the connection. The supplier loader also expands a packed payroll text into rLbx_2 rows, which
' the selection and Delete handlers feed back into edit fields and calcpaque. Option Compare Text
' makes every string comparison here case-insensitive.
Option Compare Text

Imports ClosedXML.Excel
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class CLIENTE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form from the cr_table12 row for codempresa &amp; TB_1.Text, then resolves the
    ''' city name and rebuilds rLbx_2 from the NOMINA text; the payroll loop relies on numero2
    ''' having been set from SALARY first.
    ''' </summary>
    Private Sub call_proveed()
        On Error GoTo com_err1

        ' A True result from validacionSQL ends the lookup before any connection is opened and
        ' returns focus to TB_1.
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select [NAME], [MAIL], PHONE1, PHONE2, TIPO, VALOR1, VALOR2, OBSERV, IsNull(ACTIVO, '1'), IsNull(ADRESS, ''), IsNull(CITY, ''), IsNull(SALARY, 0), IsNull(TIPO_CONTRATO, ''), IsNull(STRING1, ''), IsNull(STRING2, ''), IsNull(STRING3, ''), IsNull(STRING4, ''), IsNull(PERIOD_DAYS, 0), IsNull(FECHA_NACE, '1009-01-01'), IsNull(FECHA_ING, '1009-01-01'), IsNull(NOMINA, '') from cr_table12 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        ' Clearing the parameters right after execution lets the shared Sql object take a fresh
        ' @camp1 in the next query without a duplicate-name error.
        Sql.Parameters.Clear()

        ' When no row is found, code_city and nomina_par_empl stay empty, so the city and
        ' payroll steps below do not load data from an earlier lookup.
        code_city = ""
        nomina_par_empl = ""
        If recSet.HasRows = True Then
            recSet.Read()
            ' Columns are read by their position in the SELECT list, so the list order and these
            ' indexes must change together.
            TB_14.Text = recSet(0)
            TB_5.Text = recSet(1)
            TB_7.Text = recSet(2)
            TB_8.Text = recSet(3)
            tipo_proveed = recSet(4)
            ' With Option Compare Text, a lowercase "e" also selects av_367.
            If tipo_proveed = "E" Then
                CB_42.Text = av_367
            Else
                CB_42.Text = av_356
            End If
            TB_10.Text = recSet(7)
            ' The query turns a null ACTIVO into '1', so only an explicit "0" shows NO.
            If recSet(8) = "0" Then
                CB_30.Text = "NO"
            Else
                CB_30.Text = "SI"
            End If
            TB_16.Text = recSet(9)
            ' numero2 keeps the salary for the percentage amounts below; TB_9 shows it with no
            ' decimals, e.g. 1500000 becomes "1,500,000" under comma grouping.
            numero2 = recSet(11)
            TB_9.Text = FormatNumber(numero2, 0)
            ' Codes "1" to "5" each pick one label; any other value, including the empty default,
            ' leaves CB_33 with whatever text it already had.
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
            days_payment = recSet(17)
            TB_19.Text = days_payment
            date_birthday = recSet(18)
            ' Null birth and start dates come back as the fixed date written in the query and are
            ' shown as yyyy-MM-dd.
            TB_35.Text = Format(date_birthday, "yyyy-MM-dd")
            fecha_vigencia = recSet(19)
            TB_36.Text = Format(fecha_vigencia, "yyyy-MM-dd")
            ' These two are set last, so they become non-empty only when a row was found and read
            ' without error.
            code_city = recSet(10)
            nomina_par_empl = recSet(20)
        End If
        recSet.Close()

        ' The city key is used without the company prefix. If cr_table28 has no match, TB_17 keeps
        ' its earlier text; an empty code clears it.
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

        ' NOMINA packs numbered entries of the form n~code¬percentage¬, followed by "¤¤" and a
        ' three-digit entry count. The loop walks the entries 1 to count and adds one rLbx_2 row
        ' per code found in cr_table11.
        If nomina_par_empl <> "" Then

            rLbx_2.Items.Clear()

            Dim num_aux As Integer = 0
            Dim num_aux2 As Integer = 0
            Dim num_aux3 As Integer = 0
            ' The three characters after "¤¤" give the entry count, e.g. a tail of "¤¤003" yields
            ' 3.
            Dim strlong_com As Integer = InStr(1, nomina_par_empl, "¤¤", CompareMethod.Text)
            Dim strcont_com As String = 1
            Dim cantid_com As Integer = CInt(Mid(nomina_par_empl, strlong_com + 2, 3))
            Dim longstr As String = ""
            Dim long_cop_str As Integer = 0
            Dim dato_mostrar As String = ""
            Dim porc_mostrar As String = ""

            While cantid_com >= strcont_com
                ' num_aux is the counter's digit count plus one for the "~", so it skips the
                ' marker: counter 9 gives 2, 10 gives 3, 100 gives 4.
                If strcont_com > 99 Then
                    num_aux = 4
                ElseIf strcont_com > 9 Then
                    num_aux = 3
                Else
                    num_aux = 2
                End If
                ' Trace: in "1~0510¬15¬2~…", the marker "1~" is found at 1 and "2~" later. longstr
                ' becomes "0510¬15¬", giving code "0510" and percentage "15".
                num_aux2 = InStr(1, nomina_par_empl, strcont_com.ToString & "~", CompareMethod.Text)
                num_aux3 = InStr(1, nomina_par_empl, (strcont_com + 1).ToString & "~", CompareMethod.Text)
                ' The entry text runs from just after this counter's marker up to the start of the
                ' next counter's marker.
                longstr = Mid(nomina_par_empl, num_aux2 + num_aux, num_aux3 - num_aux2 - num_aux)
                ' The first ¬-delimited field is the item code and the second is the percentage;
                ' anything after the second ¬ is dropped.
                dato_mostrar = Mid(longstr, 1, InStr(1, longstr, "¬", CompareMethod.Text) - 1)
                long_cop_str = Len(dato_mostrar)
                longstr = Mid(longstr, long_cop_str + 2, Len(longstr))
                porc_mostrar = Mid(longstr, 1, InStr(1, longstr, "¬", CompareMethod.Text) - 1)
                long_cop_str = Len(porc_mostrar)
                longstr = Mid(longstr, long_cop_str + 2, Len(longstr))

                ' Payroll items are looked up under company "NOMIN" with document "NOMIN" & code,
                ' the same five-character prefix scheme the other keys use with codempresa.
                Sql.CommandText = "Select DESCR, OBSERV, TIPO from [cr_table11] WHERE DOCUMENT = @camp1 AND COMPANY = '" & "NOMIN" & "'"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = "NOMIN" & dato_mostrar
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()
                If recSet.HasRows = True Then
                    recSet.Read()

                    ' The first column is the 1-based row position. Columns 1 to 5 (code, TIPO,
                    ' DESCR, OBSERV, percentage) are the ones rLbx_2_SelectedIndexChanged reads
                    ' back.
                    Dim lista_prov As New ListViewItem(CStr(rLbx_2.Items.Count + 1))
                    lista_prov.SubItems.Add(dato_mostrar)
                    lista_prov.SubItems.Add(recSet(2))
                    lista_prov.SubItems.Add(recSet(0))
                    lista_prov.SubItems.Add(recSet(1))
                    lista_prov.SubItems.Add(FormatNumber(porc_mostrar, 2))
                    ' The quantity column is always written as 1.00.
                    lista_prov.SubItems.Add(FormatNumber(1, 2))
                    ' Amount rule, with salary 1,000,000 and percentage 15: TIPO "R" gives
                    ' -150,000; any other TIPO gives 150,000. A percentage above 100, such as
                    ' 50000, is taken as a fixed amount of 50,000.
                    If recSet(2) = "R" Then
                        numero1 = numero2 * (CDbl(porc_mostrar) / 100) * -1
                    Else
                        If CDbl(porc_mostrar) > 100 Then
                            numero1 = CDbl(porc_mostrar)
                        Else
                            numero1 = numero2 * (CDbl(porc_mostrar) / 100)
                        End If
                    End If
                    lista_prov.SubItems.Add(FormatNumber(numero1, 2))
                    rLbx_2.Items.Add(lista_prov)

                End If
                ' A code with no cr_table11 row adds nothing, and since the position comes from
                ' Items.Count, the numbers shown stay consecutive.
                recSet.Close()
                ' Scrolls the list so the row just added stays in view.
                If rLbx_2.Items.Count > 0 Then rLbx_2.Items(rLbx_2.Items.Count - 1).EnsureVisible()

                strcont_com = strcont_com + 1
            End While
            ' The totals are recalculated once, after all entries are loaded, and only when the
            ' NOMINA text is not empty.
            calcpaque()

        End If

        datConnection.Close()

        Exit Sub
' Any runtime error lands here. The handler clears the shared parameters, discards the pool and
' closes an open reader and connection, then reports the error text.
com_err1:
        Sql.Parameters.Clear()

        ' ClearPool discards the pooled connections, so after a failure the next conexionppal call
        ' does not reuse one of them.
        If recSet.IsClosed = False Then SqlConnection.ClearPool(datConnection)
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then SqlConnection.ClearPool(datConnection)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Database errors are reported in a message box after the reader and connection are closed.
    ''' </summary>
    Private Sub call_presup()
        On Error GoTo com_err1

        ' Loads the cr_table13 row joined to its cr_table11 description. The key is codempresa,
        ' then the Lb_21 code, then the trimmed TB_2 code.
        conexionppal()
        Sql.CommandText = "Select A13.*, A11.DESCR from cr_table13 A13, cr_table11 A11 WHERE A13.CUENTA = A11.DOCUMENT AND A13.DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & Lb_21.Text & Trim(TB_2.Text)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            recSet.Read()

            ' Mid from position 6 strips the five-character company prefix from the stored keys
            ' before they are shown back in Lb_21 and TB_2.
            Lb_21.Text = Trim(Mid(recSet(1), 6, 20))
            TB_2.Text = Trim(Mid(recSet(2), 6, 10))
            ' A13.* columns are read by position, so a column change in cr_table13 shifts these
            ' indexes; numero1 takes column 4 and shows it with two decimals.
            numero1 = recSet(4)
            TB_4.Text = FormatNumber(numero1, 2)
            TB_10.Text = recSet(5)
            TB_14.Text = recSet(6)

        End If
        recSet.Close()
        datConnection.Close()

        Exit Sub
com_err1:
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then SqlConnection.ClearPool(datConnection)
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then SqlConnection.ClearPool(datConnection)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Fills the description, notes and active flag from the cr_table15 row for codempresa &amp;
    ''' TB_1.Text, reading Select * columns by position.
    ''' </summary>
    Private Sub call_banco()

        On Error GoTo com_err1
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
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
            ' A null active flag shows SI, the same as any value other than "0".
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
com_err1:
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then SqlConnection.ClearPool(datConnection)
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then SqlConnection.ClearPool(datConnection)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Fills the form from the cr_table11 row for codempresa &amp; TB_1.Text. TIPO "R" picks
    ''' av_386, an ACTIVO of "0" picks av_366, and the query returns an empty string for a null
    ''' CODIGO_NE.
    ''' </summary>
    Private Sub call_cuenta()

        On Error GoTo com_err1
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        conexionppal()
        Sql.CommandText = "Select DESCR, TIPO, OBSERV, IsNull(ACTIVO, '1'), IsNull(CODIGO_NE, '') from cr_table11 WHERE DOCUMENT = @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & TB_1.Text
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows = True Then
            recSet.Read()
            TB_14.Text = recSet(0)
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
            TB_5.Text = recSet(4)

        End If
        recSet.Close()
        datConnection.Close()

        Exit Sub
com_err1:
        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then SqlConnection.ClearPool(datConnection)
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then SqlConnection.ClearPool(datConnection)
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)

    End Sub

    ''' <summary>
    ''' Enter in TB_1 runs the loader for the current nameform; other modes ignore the key.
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
    ''' Enter in TB_2 loads a record only in PRESUP mode, where the key also needs Lb_21.
    ''' </summary>
    Private Sub TB_2_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_2.KeyDown
        If e.KeyCode = Keys.Enter Then
            If nameform = "PRESUP" Then
                call_presup()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the search popup once focus leaves it.
    ''' </summary>
    Private Sub rrLbx_3_Leave(sender As Object, e As EventArgs) Handles rrLbx_3.Leave
        rrLbx_3.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the selected row back into the edit fields, with column meanings depending on
    ''' nameform. In PROVEEDOR mode it mirrors the columns written by call_proveed.
    ''' </summary>
    Private Sub rLbx_2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rLbx_2.SelectedIndexChanged
        If rLbx_2.SelectedItems.Count > 0 Then
            If nameform = "CONSECUTIVO" Then
                TB_5.Text = rLbx_2.SelectedItems(0).SubItems(1).Text
                tipoConse = TB_5.Text
                TB_1.Text = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_2.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                ' A numeric column 4 locks TB_1, TB_2 and TB_8. Only the second numeric branch
                ' also locks TB_9, so for the one usuario value tested here TB_9 keeps its current
                ' ReadOnly state.
                If IsNumeric(rLbx_2.SelectedItems(0).SubItems(4).Text) And usuario = "soporte@vendor.example" Then
                    TB_1.ReadOnly = True
                    TB_2.ReadOnly = True
                    TB_8.ReadOnly = True
                ElseIf IsNumeric(rLbx_2.SelectedItems(0).SubItems(4).Text) Then
                    TB_1.ReadOnly = True
                    TB_2.ReadOnly = True
                    TB_8.ReadOnly = True
                    TB_9.ReadOnly = True
                Else
                    TB_1.ReadOnly = False
                    TB_2.ReadOnly = False
                    TB_8.ReadOnly = False
                    TB_9.ReadOnly = False
                End If
                TB_9.Text = rLbx_2.SelectedItems(0).SubItems(4).Text
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(5).Text 'inicial
                TB_7.Text = rLbx_2.SelectedItems(0).SubItems(6).Text ' periodo_dias
                CB_30.Text = rLbx_2.SelectedItems(0).SubItems(7).Text
                ' defecto becomes True only for "S" (or "s", under Option Compare Text).
                If CB_30.Text = "S" Then
                    defecto = True
                Else
                    defecto = False
                End If
                TB_8.Text = rLbx_2.SelectedItems(0).SubItems(8).Text 'Fecha vign
                fecha_vigencia = TB_8.Text
                porc_iva = TB_7.Text
                TB_10.Text = rLbx_2.SelectedItems(0).SubItems(9).Text 'Descripcion
                TB_11.Text = rLbx_2.SelectedItems(0).SubItems(10).Text 'observaciones
                TB_20.Text = rLbx_2.SelectedItems(0).SubItems(11).Text 'usa consecutivo
                TB_24.Text = rLbx_2.SelectedItems(0).SubItems(12).Text 'presupuesto
                TB_23.Text = rLbx_2.SelectedItems(0).SubItems(13).Text 'consecutivo inventario
                CB_31.Text = rLbx_2.SelectedItems(0).SubItems(14).Text 'empresas que aplica
            ElseIf nameform = "PROVEEDOR" Then
                ' indexlistv keeps the selected row's position text, and the Delete handler resets
                ' it.
                code_cuenta_gasto = rLbx_2.SelectedItems(0).SubItems(1).Text
                tipo_gasto = rLbx_2.SelectedItems(0).SubItems(2).Text
                TB_37.Text = rLbx_2.SelectedItems(0).SubItems(3).Text
                observ_gasto = rLbx_2.SelectedItems(0).SubItems(4).Text
                numero1 = rLbx_2.SelectedItems(0).SubItems(5).Text
                TB_6.Text = rLbx_2.SelectedItems(0).SubItems(5).Text
                indexlistv = rLbx_2.SelectedItems(0).Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the selected payroll row and recalculates. The remaining rows keep the
    ''' position numbers they were given in their first column.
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
    ''' Fills the rrLbx_3 popup with one page of name matches, up to five rows after offset filaini.
    ''' For example, a filaini of 10 returns ROW_NUMBER 11 to 15 in name order.
    ''' </summary>
    Private Sub nexttop()
        conexionppal()
        ' In USUARIOS mode, a search started from TB_17 looks up cities by TB_17's text; otherwise
        ' it looks up names by TB_14's text within codempresa.
        If nameform = "USUARIOS" And fromcontrl = "TB_17" Then
            Sql.CommandText = "Select DOCUMENT, CITY FROM (Select DOCUMENT, CITY, ROW_NUMBER() OVER (ORDER BY CITY) as row FROM cr_table28 Where CITY LIKE '%' + @camp1 + '%') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_17.Text

        ElseIf nameform = "USUARIOS" Then
            Sql.CommandText = "Select APTO, NAME FROM (Select APTO, NAME, ROW_NUMBER() OVER (ORDER BY NAME) as row FROM cr_table2 Where COMPANY = @camp2 AND NAME LIKE '%' + @camp1 + '%' AND TIPO <> 'A' AND TIPO <> 'V' AND APTO <> '0000') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        ElseIf nameform = "NOVEDAD" Or nameform = "ASIGNNOV" Then
            ' SUBSTRING(DOCUMENT,6,…) returns the code without its five-character company prefix,
            ' which is the form typed into TB_1.
            Sql.CommandText = "Select DOCUMENT, DESCR FROM (Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row FROM cr_table5 Where COMPANY = @camp2 AND DESCR LIKE '%' + @camp1 + '%') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        ElseIf nameform = "CUENTA" Or nameform = "PRESUP" Then
            Sql.CommandText = "Select DOCUMENT, DESCR FROM (Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row FROM cr_table11 Where COMPANY = @camp2 AND DESCR LIKE '%' + @camp1 + '%') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        ElseIf nameform = "BANCO" Then
            Sql.CommandText = "Select DOCUMENT, DESCR FROM (Select SUBSTRING(DOCUMENT,6,10) AS DOCUMENT, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) as row FROM cr_table15 Where COMPANY = @camp2 AND DESCR LIKE '%' + @camp1 + '%') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        ElseIf nameform = "PROVEEDOR" Then
            ' Supplier codes are cut to 15 characters here, where the other tables use 10.
            Sql.CommandText = "Select DOCUMENT, NAME FROM (Select SUBSTRING(DOCUMENT,6,15) AS DOCUMENT, NAME, ROW_NUMBER() OVER (ORDER BY NAME) as row FROM cr_table12 Where COMPANY = @camp2 AND NAME LIKE '%' + @camp1 + '%') as alias Where row > " & filaini.ToString & " and row <=" & (filaini + 5).ToString
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TB_14.Text
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa

        End If
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then

            rrLbx_3.Items.Clear()

            ' Third and fourth columns are added only when the popup has more than two columns,
            ' which needs a query that returns that many fields.
            While recSet.Read()
                Dim lista_prov As New ListViewItem(recSet(0).ToString)
                lista_prov.SubItems.Add(recSet(1))
                If rrLbx_3.Columns.Count > 2 Then
                    lista_prov.SubItems.Add(recSet(2))
                    lista_prov.SubItems.Add(recSet(3))
                End If
                rrLbx_3.Items.Add(lista_prov)
            End While

        Else
            ' An empty page clears the popup, so stale matches from an earlier search are not left
            ' showing.
            rrLbx_3.Items.Clear()
        End If

        recSet.Close()
        datConnection.Close()
    End Sub

End Class
