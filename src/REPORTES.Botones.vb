' Drives the report form's controls. Choosing a report in CB_2 decides which date and filter
' fields show, then loads that report's definition row from cr_parametrorep. Enter in TB_5 either
' starts BackgroundWorker1 or fills the rrLbx_32 lookup list, and picking a row in that list
' copies it back into the text box and codPto. Button4 starts the report in the background and
' Button1 cancels it. The handlers share datConnection, Sql and recSet, calling conexionppal
' before each query, and share filtro2, tittle and dbtittle, which CB_2_SelectedIndexChanged sets
' for the TB_5 lookups. Option Compare Text makes every = and <> between strings here ignore case,
' so report names and the "S" flag match in any case.
Option Compare Text

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the form to its starting state: hides the chart, drops the dataset tables and the
    ''' second command's parameters, and closes datConnection2 when open. In local-only mode
    ''' (ing_solo_local = "S") it clears only the grid, report name and lookup list and stops,
    ''' leaving the combos and date fields as they are.
    ''' </summary>
    Private Sub limpiar()

        Chart1.Visible = False
        combo1 = ""
        ds.Tables.Clear()
        Sql2.Parameters.Clear()
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
            If Not recSet2.IsClosed Then
                recSet2.Close()
            End If
        End If

        If ing_solo_local = "S" Then
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = Nothing
            reportename = ""
            rrLbx_32.Items.Clear()
            rrLbx_32.Visible = False
            Exit Sub
        End If

        ' These are the reports whose selection hides the date fields, so the dates are shown
        ' again before the combos are cleared. Mid from position 1 compares only the leading
        ' characters, so any name that starts with these words matches, e.g. "CUENTAS X COBRAR
        ' DETALLADO" on its first 16.
        If Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Or Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Or CB_1.Text = "LISTADOS" Or Mid(CB_2.Text, 1, 20) = "PRESTAMOS PENDIENTES" Then
            TB_3.Visible = True
            TB_4.Visible = True
            rLb_4.Visible = True
            rLb_3.Visible = True
            Label2.Visible = True
            Label3.Visible = True
        ElseIf Mid(CB_2.Text, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(CB_2.Text, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Then
            TB_3.Visible = True
            TB_4.Visible = True
            rLb_4.Visible = True
            rLb_3.Visible = True
            Label2.Visible = True
            Label3.Visible = True
        End If


        ' With its items cleared, CB_2 offers no report until its list is filled again.
        CB_2.Items.Clear()

        CB_1.Text = ""
        CB_2.Text = ""
        TB_3.Text = ""
        TB_4.Text = ""
        TB_5.Text = ""
        TB_7.Text = ""

        Lb_8.Text = "Registros"
        DataGridView1.DataSource = Nothing
        reportename = ""

        ' Both filter boxes and their labels start hidden; CB_2_SelectedIndexChanged shows them
        ' only for reports that use them.
        rLb_5.Visible = False
        TB_5.Visible = False
        rLb_7.Visible = False
        TB_7.Visible = False
        rrLbx_32.Items.Clear()
        rrLbx_32.Visible = False
        CB_1.Focus()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ayuda()
    End Sub

    ''' <summary>
    ''' Process.Start opens the page with the system's default handler; any failure jumps to L0 and
    ''' shows a message instead of raising.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo L0
        Process.Start("http://www.ayuda-pos.example")
        Exit Sub
L0:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    ''' <summary>
    ''' Enter or Down in TB_5 acts on the current report. The two RASTREO reports run at once in
    ''' BackgroundWorker1 with TB_5 as the filter. The kardex and loan reports, and any other report
    ''' with a definition, fill rrLbx_32 with matches. For the rest, an empty box only clears the
    ''' list and moves focus to Button4.
    ''' </summary>
    Private Sub TB_5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TB_5.KeyDown
        Dim elemento As ListViewItem
        Dim itemLista As ListViewItem

        If e.KeyCode = Keys.Enter Or e.KeyCode = System.Windows.Forms.Keys.Down Then
            If CB_2.Text = "RASTREO DE SIMCARD" Or CB_2.Text = "RASTREO DE IMEI" Then
                ' A second run is refused while the worker is busy, since RunWorkerAsync throws
                ' InvalidOperationException on a busy worker.
                If BackgroundWorker1.IsBusy Then Exit Sub
                texto5 = TB_5.Text

                ' An empty filter also drops the rows left in the lookup list from an earlier
                ' search.
                If TB_5.Text = "" Then
                    texto5 = ""
                    rrLbx_32.Items.Clear()
                Else
                    texto5 = TB_5.Text
                End If

                Button4.Enabled = False
                Button1.Enabled = True
                Button1.Visible = True
                ProgressBar1.Visible = True
                ' The bar starts at 150 of 700, about 21 percent.
                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = 700
                ProgressBar1.Value = 150

                ' Empty date boxes default to today, both on screen and in fechaini and fechafin;
                ' dates the user typed are not copied into those variables here.
                If TB_3.Text = "" Then
                    TB_3.Text = Date.Today
                    fechaini = Date.Today
                End If
                If TB_4.Text = "" Then
                    TB_4.Text = Date.Today
                    fechafin = Date.Today
                End If

                Me.Text = "Procesando reporte...."
                ' Show(Me) makes PROGRESS a modeless window owned by this form, so the form, and
                ' Button1's cancel, stays usable.
                PROGRESS.tipoprogress = "S"
                PROGRESS.Show(Me)

                'Despliega para que el ciclo for continue iterrumpiendo.
                BackgroundWorker1.WorkerSupportsCancellation = True
                BackgroundWorker1.WorkerReportsProgress = True
                ' Both flags must be set before RunWorkerAsync; CancelAsync throws when
                ' WorkerSupportsCancellation is False.
                BackgroundWorker1.RunWorkerAsync()

            ElseIf Mid(CB_2.Text, 1, 19) = "KARDEX POR PRODUCTO" Or CB_2.Text = av_334 Then

                ' From here on, any error jumps to L0, which closes PROGRESS, recSet and
                ' datConnection and shows Err.Description.
                On Error GoTo L0
                rrLbx_32.Items.Clear()
                rrLbx_32.Columns.Clear()

                rrLbx_32.Visible = True
                ' The list sits just under TB_5, at the form's left edge, twice TB_5's width and
                ' 38 pixels below TB_5's top.
                rrLbx_32.Width = TB_5.Width + TB_5.Width
                rrLbx_32.Left = 0
                rrLbx_32.Top = TB_5.Top + 38

                rrLbx_32.Columns.Add("DOCUMENT ", 100)
                rrLbx_32.Columns.Add(tittle, 650)
                conexionppal()
                tabla = dbtittle

                ' SUBSTRING(DOCUMENT,6,25) drops the first five characters of the document code
                ' and keeps up to 25, e.g. "ABCDE12345" shows as "12345".
                Sql.CommandText = "Select SUBSTRING(A5.DOCUMENT,6,25), A5.DESCR From " & _
                "cr_table5 A5 Where  A5.COMPANY =  @empresa AND A5.DESCR LIKE @texto "
                Sql.Connection = datConnection
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                ' Wrapping the text in % makes LIKE match it anywhere in DESCR, e.g. "CAB" finds
                ' both "CABLE USB" and "MICABLE".
                Sql.Parameters.AddWithValue("@texto", "%" & TB_5.Text & "%")
                recSet = Sql.ExecuteReader
                ' The reader already holds its values, so the parameters are cleared at once and
                ' the next query on the shared Sql starts with none.
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    Do While recSet.Read
                        ' The code goes into the item text (SubItems(0)) and the description into
                        ' SubItems(1), the order rrLbx_32_SelectedIndexChanged reads them in.
                        elemento = New ListViewItem(recSet(0).ToString)
                        elemento.SubItems.Add(recSet(1))
                        rrLbx_32.Items.Add(elemento)
                    Loop
                End If
                rrLbx_32.Focus()

                datConnection.Close()
            ElseIf Mid(CB_2.Text, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(CB_2.Text, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Then
                On Error GoTo L0
                rrLbx_32.Items.Clear()
                rrLbx_32.Columns.Clear()

                rrLbx_32.Visible = True
                rrLbx_32.Width = TB_5.Width + TB_5.Width
                rrLbx_32.Left = 0
                rrLbx_32.Top = TB_5.Top + 38

                rrLbx_32.Columns.Add("CODIGO ", 120)
                rrLbx_32.Columns.Add("NOMBRE ", 650)

                conexionppal()
                tabla = dbtittle

                ' Employees come from cr_table2, with the support account's row left out.
                Sql.CommandText = "Select [NAME], [APTO] from cr_table2 where company = @empresa and 
                                MAIL <> 'soporte@ayuda-pos.example' and [NAME] like @texto"
                Sql.Connection = datConnection
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@texto", "%" & TB_5.Text & "%")
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    Do While recSet.Read
                        ' APTO becomes the item code and NAME the text, the reverse of their order
                        ' in the SELECT.
                        itemLista = New ListViewItem(recSet(1).ToString)
                        itemLista.SubItems.Add(recSet(0).ToString)
                        rrLbx_32.Items.Add(itemLista)
                    Loop
                End If
                rrLbx_32.Focus()

                datConnection.Close()
            ElseIf TB_5.Text <> "" Then
                On Error GoTo L0
                rrLbx_32.Items.Clear()
                rrLbx_32.Columns.Clear()
                rrLbx_32.Visible = True
                rrLbx_32.Width = TB_5.Width + TB_5.Width
                rrLbx_32.Left = 0
                rrLbx_32.Top = TB_5.Top + 38

                rrLbx_32.Columns.Add("DOCUMENT ", 100)
                rrLbx_32.Columns.Add(tittle, 650)

                conexionppal()
                tabla = dbtittle

                ' For cr_table2 under alias A2, only rows whose TIPO is D, X or empty are listed,
                ' and the company column is qualified with that alias.
                If tabla = "cr_table2 A2" Then
                    Sql.CommandText = "Select " & filtro2 & ", " & tittle & " from " & tabla & " WHERE A2.COMPANY =  @empresa AND (A2.TIPO = 'D' OR A2.TIPO = 'X' OR A2.TIPO = '') AND " & tittle & " LIKE @texto ORDER BY " & tittle & " ASC"
                Else
                    Sql.CommandText = "Select " & filtro2 & ", " & tittle & " from " & tabla & " WHERE COMPANY =  @empresa AND " & tittle & " LIKE @texto ORDER BY " & tittle & " ASC"
                End If

                Sql.Connection = datConnection
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@texto", "%" & TB_5.Text & "%")
                recSet = Sql.ExecuteReader
                Sql.Parameters.Clear()

                If recSet.HasRows Then
                    Do While recSet.Read
                        itemLista = New ListViewItem(recSet(0).ToString)
                        itemLista.SubItems.Add(recSet(1))
                        rrLbx_32.Items.Add(itemLista)
                    Loop
                End If
                recSet.Close()
                rrLbx_32.Focus()
                datConnection.Close()
            Else
                rrLbx_32.Items.Clear()
                Button4.Focus()
            End If

        End If

        Exit Sub
' Shared error exit for every lookup branch: closes what is still open, restores the cursor and
' the form title from titulo, and reports the error text.
L0:
        PROGRESS.Close()

        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default

        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub TB_7_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_7.Leave
        ' Leaving TB_7 empty drops any lookup rows left from an earlier search.
        If TB_7.Text = "" Then
            rrLbx_32.Items.Clear()
        End If
    End Sub

    Private Sub rrLbx_32_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rrLbx_32.Click
        salirlistview32()
    End Sub

    Private Sub rrLbx_32_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_32.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = System.Windows.Forms.Keys.Tab Then
            salirlistview32()
        End If
    End Sub

    Private Sub rrLbx_32_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles rrLbx_32.Leave
        salirlistview32()
    End Sub

    ''' <summary>
    ''' A click, Enter, Tab or loss of focus all end the lookup the same way. The selection has
    ''' already been copied by SelectedIndexChanged, so hiding the list and moving to Button4 is all
    ''' that remains.
    ''' </summary>
    Private Sub salirlistview32()
        rrLbx_32.Visible = False
        Button4.Focus()
    End Sub

    ''' <summary>
    ''' Each change of selection, including one made with the arrow keys, copies the chosen row.
    ''' SubItems(1) goes to TB_7 when devuelve is "TB7", otherwise to TB_5, and SubItems(0) goes to
    ''' codPto. When nothing is selected, both keep their old values.
    ''' </summary>
    Private Sub rrLbx_32_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rrLbx_32.SelectedIndexChanged

        If rrLbx_32.SelectedItems.Count > 0 Then
            If devuelve = "TB7" Then
                TB_7.Text = rrLbx_32.SelectedItems(0).SubItems(1).Text
            Else
                TB_5.Text = rrLbx_32.SelectedItems(0).SubItems(1).Text
            End If
            codPto = rrLbx_32.SelectedItems(0).SubItems(0).Text
        End If

    End Sub

    ''' <summary>
    ''' CancelAsync only sets CancellationPending, so the worker stops only when its own code checks
    ''' that flag. The combos are enabled again and tablaprincipal's columns and rows are emptied
    ''' here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Enabled = False
        Button1.Visible = False
        BackgroundWorker1.CancelAsync()
        CB_1.Enabled = True
        CB_2.Enabled = True
        Button1.Enabled = False
        Button1.Enabled = True

        tablaprincipal.Columns.Clear()
        tablaprincipal.Rows.Clear()
    End Sub


    ''' <summary>
    ''' Runs the chosen report. Local-only mode calls generarreporte_local synchronously with the
    ''' button disabled. Otherwise a report must be chosen (else av_246 is shown), and the same
    ''' preparation as the RASTREO branch of TB_5_KeyDown comes before RunWorkerAsync.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If ing_solo_local = "S" Then
            Button4.Enabled = False
            generarreporte_local()
            Button4.Enabled = True
            Exit Sub
        End If

        If CB_2.Text = "" Then
            MsgBox(av_246, vbCritical, "POS Mobile")
            Exit Sub
        End If

        If TB_5.Text = "" Then
            texto5 = ""
            rrLbx_32.Items.Clear()
        Else
            texto5 = TB_5.Text
        End If

        Button4.Enabled = False
        Button1.Enabled = True
        Button1.Visible = True
        ProgressBar1.Visible = True
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 700
        ProgressBar1.Value = 150

        If TB_3.Text = "" Then
            TB_3.Text = Date.Today
            fechaini = Date.Today
        End If
        If TB_4.Text = "" Then
            TB_4.Text = Date.Today
            fechafin = Date.Today
        End If

        Me.Text = "Procesando reporte...."
        PROGRESS.tipoprogress = "S"
        PROGRESS.Show(Me)

        'Despliega para que el ciclo for continue iterrumpiendo.
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Sets up the form for the chosen report. Fixed report names decide which date and filter
    ''' fields show, and the cr_parametrorep row then supplies the lookup columns, subtotal settings
    ''' and drill-down.
    ''' </summary>
    Private Sub CB_2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_2.SelectedIndexChanged

        On Error GoTo L0

        ' Nothing changes while threat_in_iuse holds a value.
        If threat_in_iuse <> "" Then Exit Sub

        name_ofthe_report = CB_2.Text
        ' Only a definition row gives a drill-down, so one report's does not carry over to a report
        ' without one (LISTADOS, the fixed reports), whose rows hold other columns.
        subdetalle = ""

        ' The grid and chart are cleared only when a different report is chosen. Picking the same
        ' one again keeps the shown result. Nothing unbinds the grid (Mono's grid refuses a data
        ' source that is not a list, such as "").
        If reportename <> CB_2.Text Then
            DataGridView1.DataSource = Nothing
            Chart1.Visible = False
        End If

        If CB_2.Text = "" Then
            Exit Sub
        End If

        ' Report av_334 takes only a product filter and no dates, and returns before any
        ' definition is read.
        If CB_2.Text = av_334 Then
            rLb_5.Text = "PRODUCTO"
            rLb_5.Visible = True
            TB_5.Visible = True

            TB_3.Visible = False
            TB_4.Visible = False
            rLb_4.Visible = False
            rLb_3.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Exit Sub
        End If

        ' The accounts, LISTADOS and pending-loan reports run with no dates or filter and skip the
        ' definition lookup; limpiar checks these same names to show the date fields again.
        If Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Or Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Or CB_1.Text = "LISTADOS" Or Mid(CB_2.Text, 1, 20) = "PRESTAMOS PENDIENTES" Then
            rLb_5.Visible = False
            TB_5.Visible = False
            TB_3.Visible = False
            TB_4.Visible = False
            rLb_4.Visible = False
            rLb_3.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Exit Sub
        ElseIf CB_2.Text = "KARDEX POR PRODUCTO" Then
            TB_3.Visible = False
            TB_4.Visible = False
            rLb_4.Visible = False
            rLb_3.Visible = False
            Label2.Visible = False
            Label3.Visible = False
        ElseIf Mid(CB_2.Text, 1, 20) = "PRESTAMOS REALIZADOS" Or Mid(CB_2.Text, 1, 37) = "PRESTAMOS, ABONOS Y SALDOS X EMPLEADO" Then
            TB_3.Visible = False
            TB_4.Visible = False
            rLb_4.Visible = False
            rLb_3.Visible = False
            Label2.Visible = False
            Label3.Visible = False
        Else
            TB_3.Visible = True
            TB_4.Visible = True
            rLb_4.Visible = True
            rLb_3.Visible = True
            Label2.Visible = True
            Label3.Visible = True
        End If

        conexionppal()

        ' Definition rows are keyed by the company code joined to the report name, e.g. company
        ' "01" and report "VENTAS" look up NAME "01VENTAS".
        Sql.CommandText = "Select A1.* from [cr_parametrorep] A1 WHERE A1.NAME = @nombre AND COMPANY = @empresa"
        Sql.Connection = datConnection
        Sql.Parameters.Clear()
        Sql.Parameters.AddWithValue("@nombre", codempresa & CB_2.Text)
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()

        If recSet.HasRows Then
            recSet.Read()
            ' The fields are read by position: 6, 7, 8, 9 and 11. Reordering the table's columns
            ' changes what each variable receives.
            filtro1 = recSet(6)
            filtro2 = recSet(7)
            ' filtro2 may carry subtotal settings after a *: the two characters after *1 become
            ' col_text_subtot, those after *2 become fila_subtot, and the column list is cut at
            ' the first *. E.g. "CODE*103*207" gives "03", "07" and "CODE".
            If InStr(1, filtro2, "*", vbTextCompare) > 0 Then
                col_text_subtot = Mid(filtro2, InStr(1, filtro2, "*1", vbTextCompare) + 2, 2)
                fila_subtot = Mid(filtro2, InStr(1, filtro2, "*2", vbTextCompare) + 2, 2)
                filtro2 = Mid(filtro2, 1, InStr(1, filtro2, "*", vbTextCompare) - 1)
            Else
                col_text_subtot = 0
                fila_subtot = 0
            End If
            tittle = recSet(8)
            dbtittle = recSet(9)
            subdetalle = recSet(11)

            ' The TB_5 lookup is offered only when the definition names both a heading column and
            ' a table.
            If tittle <> "" And dbtittle <> "" Then

                If subdetalle = "KARDEXINVPTO" Then
                    rLb_5.Text = "PRODUCTO"
                ElseIf subdetalle = "USUARIO" Then
                    rLb_5.Text = "USUARIO"
                ElseIf InStr(1, subdetalle, "[", vbTextCompare) > 0 Then
                    rLb_5.Text = Mid(subdetalle, 1, InStr(1, subdetalle, "[", vbTextCompare) - 1)
                    Col_01 = Mid(subdetalle, InStr(1, subdetalle, "[", vbTextCompare) + 1, 2)
                    Col_02 = Mid(subdetalle, InStr(1, subdetalle, "[", vbTextCompare) + 3, 2)
                    Col_03 = Mid(subdetalle, InStr(1, subdetalle, "[", vbTextCompare) + 5, 2)
                    Col_04 = Mid(subdetalle, InStr(1, subdetalle, "[", vbTextCompare) + 7, 2)
                Else
                    rLb_5.Text = subdetalle
                End If

                rLb_5.Visible = True
                TB_5.Visible = True

            Else
                rLb_5.Visible = False
                TB_5.Visible = False
            End If
        Else
            If CB_2.Text = av_334 Then
                rLb_5.Text = "PRODUCTO"
                rLb_5.Visible = True
                TB_5.Visible = True
            ElseIf CB_2.Text = av_456 Or CB_2.Text = av_459 Then
                rLb_5.Visible = False
                TB_5.Visible = False
                TB_3.Visible = False
                TB_4.Visible = False
                rLb_4.Visible = False
                rLb_3.Visible = False
                Label2.Visible = False
                Label3.Visible = False

                rLb_7.Text = av_457
                rLb_7.Visible = True
                TB_7.Visible = True
                TB_7.Focus()
            Else
                rLb_5.Visible = False
                TB_5.Visible = False
            End If
        End If

        recSet.Close()
        datConnection.Close()

        If CB_2.Text = "KARDEX POR PRODUCTO" Then
            TB_5.Focus()
            Exit Sub
        End If
        Exit Sub
' Besides closing the reader and connection, the error exit clears Sql's parameters, so a failure
' between adding them and executing does not leave them for the next query.
L0:
        PROGRESS.Close()

        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Me.Cursor = Cursors.Default

        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Sums the selected cells whose shown value is numeric and skips text and empty cells, e.g.
    ''' 10, "abc" and 2.5 show SUMA: 12.50 in the current culture's format. EditedFormattedValue
    ''' counts a cell being edited with its typed text.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        Dim lTotal As Double = 0
        Dim intcont As Integer

        For intcont = 0 To DataGridView1.SelectedCells.Count - 1
            'Sumatoria de selección columnas y filas datagridview.
            If IsNumeric(DataGridView1.SelectedCells(intcont).EditedFormattedValue) Then
                lTotal = lTotal + CDbl(DataGridView1.SelectedCells(intcont).EditedFormattedValue.ToString)
            Else
                lTotal = lTotal + 0
            End If
        Next
        ' When nothing is selected the loop never runs, and the label shows zero.
        Lb_9.Text = "SUMA: " & FormatNumber(lTotal, 2).ToString

    End Sub

End Class
