' Handles the report form's buttons, keyboard shortcuts, report selection and the grid's selection
' sum. Choosing a report in CB_2 reads its row from cr_parametrorep into shared fields (filtro1,
' filtro2, subtotal positions, column codes) and shows or hides the date and detail inputs.
' Button4 (or Alt+A) then either runs the local report synchronously or fills in default dates and
' starts BackgroundWorker1. Button1 (or Escape) requests cancellation and empties tablaprincipal.
' Option Compare Text makes every "=" string test here, including the report-name checks,
' case-insensitive.
Option Compare Text

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Alt+A repeats Button4_Click and Escape repeats Button1_Click line for line, so a change to
    ''' one must be copied to the other.
    ''' </summary>
    Private Sub REPORTES_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()
            FILTRO.Close()
        ElseIf e.KeyData = (Keys.L Or Keys.Alt) Then
            limpiar()
        ElseIf e.KeyData = (Keys.I Or Keys.Alt) Then
            imprimirnet()
        ElseIf e.KeyData = (Keys.E Or Keys.Alt) Then
            ' ShowDialog blocks until PasarAExcel closes, so PasarExcel is read only after the
            ' dialog has had its chance to set it.
            PasarAExcel.ShowDialog()
            If PasarExcel = True Then
                PasarAExcel.Close()
                guardar_excel()
            End If
        ElseIf e.KeyData = (Keys.A Or Keys.Alt) Then
            ' In local mode the report runs on the UI thread, and Button4 stays disabled only for
            ' the length of that call.
            If ing_solo_local = "S" Then
                Button4.Enabled = False
                generarreporte_local()
                Button4.Enabled = True
            Else
                ' An empty report name stops here before any control or field changes; an empty
                ' TB_5 also clears texto5 and the lookup list so no earlier choice is carried
                ' over.
                If CB_2.Text = "" Then
                    MsgBox(av_246, MsgBoxStyle.Critical, "POS Mobile")
                    Exit Sub
                ElseIf TB_5.Text = "" Then
                    texto5 = ""
                    rrLbx_32.Items.Clear()
                Else
                    texto5 = TB_5.Text
                End If
                Button4.Enabled = False
                Button1.Enabled = True
                Button1.Visible = True
                ProgressBar1.Visible = True
                ' With range 0..700 and a start of 150, the bar shows about 21% done before the
                ' worker reports anything.
                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = 700
                ProgressBar1.Value = 150
                ' Only blank date boxes set fechaini and fechafin here; a typed date leaves those
                ' fields as they were.
                If TB_3.Text = "" Then
                    TB_3.Text = Date.Today
                    fechaini = Date.Today
                End If
                If TB_4.Text = "" Then
                    TB_4.Text = Date.Today
                    fechafin = Date.Today
                End If
                Me.Text = "Procesando reporte...."
                ' Both flags are set before RunWorkerAsync, because CancelAsync (used by Escape
                ' and Button1) throws InvalidOperationException when WorkerSupportsCancellation is
                ' False.
                BackgroundWorker1.WorkerSupportsCancellation = True
                BackgroundWorker1.WorkerReportsProgress = True
                BackgroundWorker1.RunWorkerAsync()
            End If
        ElseIf e.KeyData = Keys.Escape Then
            Button1.Enabled = False
            Button1.Visible = False
            ' CancelAsync only requests a stop, yet the grid is cleared at once, without waiting
            ' for the worker to finish.
            BackgroundWorker1.CancelAsync()
            CB_1.Enabled = True
            CB_2.Enabled = True
            Button1.Enabled = False
            Button1.Enabled = True
            tablaprincipal.Columns.Clear()
            tablaprincipal.Rows.Clear()
        ElseIf e.KeyData = Keys.F1 Then
            ayuda()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        limpiar()
    End Sub

    ''' <summary>
    ''' Resets the form between reports. In local mode it clears only the grid, name and lookup
    ''' list, then returns, leaving the combos and text boxes untouched.
    ''' </summary>
    Private Sub limpiar()
        Chart1.Visible = False
        combo1 = ""
        ds.Tables.Clear()
        Sql2.Parameters.Clear()
        ' recSet2 is closed only when datConnection2 was found open.
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
            If recSet2.IsClosed = False Then
                recSet2.Close()
            End If
        End If
        If ing_solo_local = "S" Then
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = ""
            reportename = ""
            rrLbx_32.Items.Clear()
            rrLbx_32.Visible = False
            Exit Sub
        ElseIf Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Or Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Or CB_1.Text = "LISTADOS" Or Mid(CB_2.Text, 1, 20) = "PRESTAMOS PENDIENTES" Then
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
        CB_2.Items.Clear()
        CB_1.Text = ""
        CB_2.Text = ""
        TB_3.Text = ""
        TB_4.Text = ""
        TB_5.Text = ""
        TB_7.Text = ""
        Lb_8.Text = "Registros"
        DataGridView1.DataSource = ""
        reportename = ""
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

    Private Sub ayuda()
        On Error GoTo ja
        ' On Error catches a failure of Process.Start to open the help address and shows a message
        ' instead of raising.
        Process.Start("http://www.ayuda-pos.example")
        Exit Sub
ja:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    Private Sub TB_7_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_7.Leave
        If TB_7.Text = "" Then
            rrLbx_32.Items.Clear()
        End If
    End Sub

    Private Sub rrLbx_32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rrLbx_32.Click
        salirlistview32()
    End Sub

    Private Sub rrLbx_32_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rrLbx_32.KeyDown
        ' Return or Tab closes the list; the chosen values were already copied by
        ' SelectedIndexChanged.
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Tab Then
            salirlistview32()
        End If
    End Sub

    Private Sub rrLbx_32_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles rrLbx_32.Leave
        salirlistview32()
    End Sub

    ''' <summary>
    ''' Hiding the list and moving focus to Button4 leaves generating the report as the next step.
    ''' </summary>
    Private Sub salirlistview32()
        rrLbx_32.Visible = False
        Button4.Focus()
    End Sub

    ''' <summary>
    ''' The item's second column goes to TB_7 when devuelve is "TB7", otherwise to TB_5, and the
    ''' first column to codPto. For example, an item ("0012","ARROZ") sets TB_5 to "ARROZ" and
    ''' codPto to "0012".
    ''' </summary>
    Private Sub rrLbx_32_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rrLbx_32.SelectedIndexChanged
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
    ''' Ends with Button1 hidden but enabled, ready for the next run.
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
    ''' Blank date boxes default to today, then the worker starts with cancellation and progress
    ''' reporting enabled.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If ing_solo_local = "S" Then
            Button4.Enabled = False
            generarreporte_local()
            Button4.Enabled = True
        Else
            If CB_2.Text = "" Then
                MsgBox(av_246, MsgBoxStyle.Critical, "POS Mobile")
                Exit Sub
            ElseIf TB_5.Text = "" Then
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
            BackgroundWorker1.WorkerSupportsCancellation = True
            BackgroundWorker1.WorkerReportsProgress = True
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' While threat_in_iuse is non-empty the selection is ignored. The grid and chart are cleared
    ''' only when the choice differs from reportename.
    ''' </summary>
    Private Sub CB_2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_2.SelectedIndexChanged
        On Error GoTo AA
        If threat_in_iuse <> "" Then
            Exit Sub
        End If
        name_ofthe_report = CB_2.Text
        If reportename <> CB_2.Text Then
            DataGridView1.DataSource = ""
            Chart1.Visible = False
        End If

        If CB_2.Text = "" Then Exit Sub

        ' av_334 and the families in the next branch are handled without a database lookup and
        ' return early; Kardex and the loan reports hide the dates but still read parameters.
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
        ElseIf Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Or Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Or CB_1.Text = "LISTADOS" Or Mid(CB_2.Text, 1, 20) = "PRESTAMOS PENDIENTES" Then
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
        Sql.Parameters.Clear()
        Sql.CommandText = "Select A1.* from [cr_parametrorep] A1 WHERE A1.NAME = @nombre AND COMPANY = @empresa"
        ' The stored NAME is the company code prefixed to the report name, e.g. codempresa "01"
        ' and report "VENTAS" give "01VENTAS".
        Sql.Parameters.AddWithValue("@nombre", codempresa & CB_2.Text)
        Sql.Parameters.AddWithValue("@empresa", codempresa)
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        Sql.Parameters.Clear()
        ' Columns are read by position: 6 and 7 are the combo filters, 8 and 9 the titles, 11 the
        ' detail field.
        If recSet.HasRows Then
            recSet.Read()
            filtro1 = recSet.Item(6) 'RECOJO EL PARAMETRO DEL 1RO COMBO
            filtro2 = recSet.Item(7) 'RECOJO EL PARAMETRO DEL 2DO COMBO
            ' The two characters after "*1" give col_text_subtot, the two after "*2" give
            ' fila_subtot, and filtro2 keeps only the text before the first "*". For example,
            ' "ABC*105*203" gives "05", "03" and "ABC". If a marker is absent, InStr returns 0 and
            ' Mid reads from position 2.
            If InStr(1, filtro2, "*", vbTextCompare) > 0 Then
                col_text_subtot = Mid(filtro2, InStr(1, filtro2, "*1", vbTextCompare) + 2, 2)
                fila_subtot = Mid(filtro2, InStr(1, filtro2, "*2", vbTextCompare) + 2, 2)
                filtro2 = Mid(filtro2, 1, InStr(1, filtro2, "*", vbTextCompare) - 1)
            Else
                col_text_subtot = 0
                fila_subtot = 0
            End If
            tittle = recSet.Item(8)
            dbtittle = recSet.Item(9)
            subdetalle = recSet.Item(11)

            ' The detail input appears only when both titles are non-empty.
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

        ElseIf CB_2.Text = av_334 Then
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
        ' Both the reader and the connection are opened on every path that reaches here, so they
        ' are closed before leaving.
        recSet.Close()
        datConnection.Close()

        If CB_2.Text = "KARDEX POR PRODUCTO" Then TB_5.Focus()
        Exit Sub
' The error path closes PROGRESS, restores the cursor and title, and closes the reader and
' connection only if they are still open.
AA:
        PROGRESS.Close()
        Sql.Parameters.Clear()
        If recSet.IsClosed = 0 Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " + Err.Description)
    End Sub

    ''' <summary>
    ''' Adds every selected cell whose shown value is numeric, converting the text to Double; other
    ''' cells add nothing. For example, "10.5", "abc" and "4" give "SUMA: 14.50", formatted to two
    ''' decimals in the current culture.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        Dim dsuma As Double = 0
        For r As Integer = 0 To DataGridView1.SelectedCells.Count - 1
            If IsNumeric(DataGridView1.SelectedCells.Item(r).EditedFormattedValue) Then
                dsuma += DataGridView1.SelectedCells.Item(r).EditedFormattedValue.ToString
            Else
                dsuma += 0
            End If
        Next
        Lb_9.Text = "SUMA: " + FormatNumber(dsuma, 2).ToString
    End Sub
End Class
