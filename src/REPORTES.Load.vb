' Builds the report screen of a Windows form: on load it fills captions, the report choices and,
' in local-only mode, a fixed set of sixteen grid columns. alinear_datagrid runs a query for
' per-column layout rows and leaves the reader recSet2 open; the BackgroundWorker2 completion
' handler reads that reader to set headers, widths, formats and alignment, then closes the reader
' and the connection. alinear_datagrid_invent applies fixed formats for certain reports and draws
' one chart line per grid row, and the chart can be dragged with the mouse. Option Compare Text
' makes every = and <> string test here case-insensitive.
Option Compare Text

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread once BackgroundWorker2 ends, so the grid and controls can be touched
    ''' directly; it re-enables the choice controls in every outcome before deciding what to do with
    ''' the result.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e1 As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        On Error GoTo errores
        threat_in_iuse = ""
        ProgressBar1.Visible = False
        Button4.Enabled = True
        Button1.Enabled = False
        Button1.Visible = False
        CB_1.Enabled = True
        CB_2.Enabled = True
        ' An error is checked before cancellation, so a failed run never reports "Task
        ' cancelled!". Both branches empty reportename, which makes the next successful run of any
        ' report reapply its column layout.
        If Not (e1.Error Is Nothing) Then
            ds.Tables.Clear()
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = Nothing
            reportename = ""
            Me.Text = titulo
            MessageBox.Show(e1.Error.Message)
        ElseIf e1.Cancelled Then
            ds.Tables.Clear()
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = Nothing
            reportename = ""
            Me.Text = titulo
            MessageBox.Show("Task cancelled!")
        Else
            ' With no layout rows, reportename is left as it was, but the reader and connection
            ' are still closed below.
            If recSet2.HasRows Then
                ' The layout is applied only when the report differs from the last one formatted,
                ' so rerunning the same report keeps any widths the user has changed.
                If reportename <> name_ofthe_report Then
                    col_rep = 0
                    Do While recSet2.Read()
                        ' The stored position is 1-based and the grid index is 0-based: a stored
                        ' "3" gives Val 3, so index 2, which is the third column. A non-numeric
                        ' value gives Val 0 and index -1, which raises and ends in errores.
                        columnaconsul = Val(recSet2.Item(2)) - 1
                        aliasconsul = recSet2.Item(4)
                        widthrepor = recSet2.Item(5)
                        formatconsul = recSet2.Item(6)
                        alignconsul = recSet2.Item(7)
                        col_rep = col_rep + 1
                        ProgressBar1.Maximum = columns_of_report
                        DataGridView1.Columns.Item(columnaconsul).HeaderText = aliasconsul
                        ' Val turns the stored width text into a number; text that does not start
                        ' with digits gives width 0.
                        DataGridView1.Columns.Item(columnaconsul).Width = Val(widthrepor)
                        DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Format = formatconsul
                        ' These are compared without regard to case; any value other than the five
                        ' listed leaves that column's alignment as it was.
                        If alignconsul = "xlRight" Then
                            DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        ElseIf alignconsul = "xlLeft" Then
                            DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                        ElseIf alignconsul = "xlJustify" Then
                            DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                        ElseIf alignconsul = "xlDistributed" Then
                            DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        ElseIf alignconsul = "xlCenter" Then
                            DataGridView1.Columns.Item(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
                        End If
                    Loop
                End If
                ' Remembers which report now owns the grid layout, for the test above.
                reportename = name_ofthe_report
            End If
            ' The reader is closed before its connection.
            recSet2.Close()
            datConnection2.Close()
            Me.Text = titulo
        End If
        Exit Sub
' Shared cleanup for any runtime error in this handler: it drops the query parameters, closes the
' reader only if it is still open, and closes the connection only if it is open, so both can be
' used again.
errores:
        Sql2.Parameters.Clear()
        If Not recSet2.IsClosed Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the export dialog closes, so PasarExcel is read only afterwards;
    ''' when it is True the dialog form is closed and guardar_excel runs.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        PasarAExcel.ShowDialog()
        If PasarExcel = True Then
            PasarAExcel.Close()
            guardar_excel()
        End If
    End Sub

    'SE EJECUTA AUN ANTES DE FORMATEARSE EL FORMULARIO
    Private Sub REPORTES_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Every caption and tooltip comes from av_ variables rather than literal text.
        ToolTip1.SetToolTip(Button2, av_47)
        ToolTip1.SetToolTip(Button4, av_52)
        ToolTip1.SetToolTip(Button5, av_51)
        ToolTip1.SetToolTip(TB_3, av_51)
        rLb_1.Text = av_53
        rLb_2.Text = av_54
        rLb_3.Text = av_55
        rLb_4.Text = av_56
        rLb_5.Text = av_57
        Button4.Text = av_58
        Lb_9.Text = av_59
        Lb_8.Text = av_67
        Label1.Text = av_60
        ' In local-only mode each combo gets a single fixed entry and is locked, and the grid gets
        ' a predefined column set; otherwise the first combo is filled according to the permission
        ' string.
        If ing_solo_local = "S" Then
            CB_1.Items.Add(av_64)
            CB_1.Text = av_64
            CB_1.Enabled = False
            CB_2.Items.Add(av_4)
            CB_2.Text = av_4
            CB_2.Enabled = False
            ' Sixteen text columns; each DataPropertyName binds a column to the data-source field
            ' of that name, so the source must expose PropertyName through PropertyName15.
            Dim column99 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column98 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column97 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column496 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column495 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column494 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column493 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column492 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column491 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column490 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column489 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column488 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column487 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column486 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column485 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            Dim column484 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
            column99.DataPropertyName = "PropertyName"
            column99.Width = 50
            column99.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column99.Name = "colWhateverName"
            column99.Width = 50
            column99.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column99.HeaderText = av_275
            column98.DataPropertyName = "PropertyName1"
            column98.Width = 50
            column98.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column98.HeaderText = av_276
            column98.Name = "colWhateverName1"
            column97.DataPropertyName = "PropertyName2"
            column97.Width = 110
            column97.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column97.HeaderText = av_277
            column97.Name = "colWhateverName2"
            column496.DataPropertyName = "PropertyName3"
            column496.Width = 50
            column496.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column496.HeaderText = av_278
            column496.Name = "colWhateverName3"
            column495.DataPropertyName = "PropertyName4"
            column495.Width = 200
            column495.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column495.HeaderText = av_279
            column495.Name = "colWhateverName4"
            column494.DataPropertyName = "PropertyName5"
            column494.Width = 100
            column494.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column494.HeaderText = av_280
            column494.Name = "colWhateverName5"
            column493.DataPropertyName = "PropertyName6"
            column493.Width = 200
            column493.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column493.HeaderText = av_281
            column493.Name = "colWhateverName6"
            column492.DataPropertyName = "PropertyName7"
            column492.Width = 80
            ' The five columns added in eighth to twelfth place are right-aligned, and all the
            ' others are left-aligned.
            column492.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            column492.HeaderText = av_282
            column492.Name = "colWhateverName7"
            column491.DataPropertyName = "PropertyName8"
            column491.Width = 100
            column491.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            column491.HeaderText = av_283
            column491.Name = "colWhateverName8"
            column490.DataPropertyName = "PropertyName9"
            column490.Width = 80
            column490.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            column490.HeaderText = av_284
            column490.Name = "colWhateverName9"
            column489.DataPropertyName = "PropertyName10"
            column489.Width = 80
            column489.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            column489.HeaderText = av_285
            column489.Name = "colWhateverName10"
            column488.DataPropertyName = "PropertyName11"
            column488.Width = 100
            column488.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            column488.HeaderText = av_286
            column488.Name = "colWhateverName11"
            column487.DataPropertyName = "PropertyName12"
            column487.Width = 80
            column487.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column487.HeaderText = av_287
            column487.Name = "colWhateverName12"
            column486.DataPropertyName = "PropertyName13"
            column486.Width = 80
            column486.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column486.HeaderText = av_288
            column486.Name = "colWhateverName13"
            column485.DataPropertyName = "PropertyName14"
            column485.Width = 80
            column485.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column485.HeaderText = av_289
            column485.Name = "colWhateverName14"
            column484.DataPropertyName = "PropertyName15"
            column484.Width = 200
            column484.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            column484.HeaderText = av_290
            column484.Name = "colWhateverName15"
            ' Add order fixes the display order: column99 comes first and column484 last, whatever
            ' the variable numbers suggest.
            DataGridView1.Columns.Add(column99)
            DataGridView1.Columns.Add(column98)
            DataGridView1.Columns.Add(column97)
            DataGridView1.Columns.Add(column496)
            DataGridView1.Columns.Add(column495)
            DataGridView1.Columns.Add(column494)
            DataGridView1.Columns.Add(column493)
            DataGridView1.Columns.Add(column492)
            DataGridView1.Columns.Add(column491)
            DataGridView1.Columns.Add(column490)
            DataGridView1.Columns.Add(column489)
            DataGridView1.Columns.Add(column488)
            DataGridView1.Columns.Add(column487)
            DataGridView1.Columns.Add(column486)
            DataGridView1.Columns.Add(column485)
            DataGridView1.Columns.Add(column484)
            ' Both range dates default to today, and the text boxes show each date converted to
            ' text.
            fechaini = Date.Today
            TB_3.Text = fechaini
            fechafin = Date.Today
            TB_4.Text = fechafin
        Else
            ' Each permission code is a number followed by "S", found by substring search: InStr
            ' returns a position above 0 when the code text occurs anywhere in permisos. For
            ' example, a permisos value containing "70S" adds av_63.
            If InStr(1, permisos, "69S", CompareMethod.Text) > 0 Or InStr(1, permisos, "70S", CompareMethod.Text) > 0 Or InStr(1, permisos, "71S", CompareMethod.Text) > 0 Or InStr(1, permisos, "72S", CompareMethod.Text) > 0 Or InStr(1, permisos, "73S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_63)
            End If
            If InStr(1, permisos, "44S", CompareMethod.Text) > 0 Or InStr(1, permisos, "67S", CompareMethod.Text) > 0 Or InStr(1, permisos, "74S", CompareMethod.Text) > 0 Or InStr(1, permisos, "75S", CompareMethod.Text) > 0 Or InStr(1, permisos, "76S", CompareMethod.Text) > 0 Or InStr(1, permisos, "77S", CompareMethod.Text) > 0 Or InStr(1, permisos, "78S", CompareMethod.Text) > 0 Or InStr(1, permisos, "90S", CompareMethod.Text) > 0 Or InStr(1, permisos, "91S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_64)
            End If
            If InStr(1, permisos, "79S", CompareMethod.Text) > 0 Or InStr(1, permisos, "80S", CompareMethod.Text) > 0 Or InStr(1, permisos, "81S", CompareMethod.Text) > 0 Or InStr(1, permisos, "82S", CompareMethod.Text) > 0 Or InStr(1, permisos, "83S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_65)
            End If
            If InStr(1, permisos, "84S", CompareMethod.Text) > 0 Or InStr(1, permisos, "85S", CompareMethod.Text) > 0 Or InStr(1, permisos, "86S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_196)
            End If
            ' Only when tipo_vend is "A" is av_66 offered.
            If tipo_vend = "A" Then
                CB_1.Items.Add(av_66)
            End If
            ' These two entries are added whatever the permissions, and always after the
            ' permission-based ones, which sets their place in the list.
            CB_1.Items.Add(av_62)
            CB_1.Items.Add(av_61)
            If InStr(1, permisos, "93S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_432)
            End If
        End If

        ' Wrapping, together with AllCells row autosizing, lets long cell text grow a row's height
        ' instead of being cut off.
        DataGridView1.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True

        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        ' The caption is saved here and restored after every completion and error path.
        titulo = Me.Text
    End Sub

    ''' <summary>
    ''' A left press starts a drag and stores the pointer position relative to the chart.
    ''' </summary>
    Private Sub Chart1_MouseDown(sender As Object, e As MouseEventArgs) Handles Chart1.MouseDown
        If e.Button = MouseButtons.Left Then
            isDragging = True
            dragStart = e.Location
        End If
    End Sub

    ''' <summary>
    ''' e is relative to the chart, which moves with the pointer, so dragStart stays valid. For
    ''' example, with a start of (10,10) and the mouse at (15,12), the chart shifts by (5,2), and
    ''' the pointer is then at (10,10) on the chart again.
    ''' </summary>
    Private Sub Chart1_MouseMove(sender As Object, e As MouseEventArgs) Handles Chart1.MouseMove
        If isDragging Then
            Dim deltaX As Integer = e.X - dragStart.X
            Dim deltaY As Integer = e.Y - dragStart.Y
            Chart1.Location = New Point(Chart1.Left + deltaX, Chart1.Top + deltaY)
        End If
    End Sub

    ''' <summary>
    ''' Only releasing the left button ends the drag.
    ''' </summary>
    Private Sub Chart1_MouseUp(sender As Object, e As MouseEventArgs) Handles Chart1.MouseUp
        If e.Button = MouseButtons.Left Then
            isDragging = False
        End If
    End Sub

    ''' <summary>
    ''' Applies fixed layouts by report name. Each branch indexes columns directly, so a grid with
    ''' too few columns raises and ends in errores; av_433 needs at least 12 and av_434 at least 11.
    ''' </summary>
    Private Sub alinear_datagrid_invent()
        On Error GoTo errores
        If name_ofthe_report = av_433 Then
            For i = 0 To 9
                DataGridView1.Columns(i).Width = 160
                DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Next
            DataGridView1.Columns(10).Width = 160
            ' "##,##0" shows a thousands separator and no decimals; for example, 1234567.8
            ' displays as 1,234,568 where comma is the group separator.
            DataGridView1.Columns(10).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            DataGridView1.Columns(11).Width = 160
            DataGridView1.Columns(11).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Exit Sub
        End If
        ' Same pattern as above, shifted one column left: columns 0 to 8 are plain, and columns 9
        ' and 10 are counts.
        If name_ofthe_report = av_434 Then
            For i = 0 To 8
                DataGridView1.Columns(i).Width = 160
                DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Next
            DataGridView1.Columns(9).Width = 160
            DataGridView1.Columns(9).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            DataGridView1.Columns(10).Width = 160
            DataGridView1.Columns(10).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            Exit Sub
        End If
        ' These two reports format columns 1 to 13 as whole numbers and then chart each row, which
        ' assumes one row per year with the months in columns 1 to 12.
        If name_ofthe_report = av_456 Or name_ofthe_report = av_459 Then
            For i = 1 To 13
                DataGridView1.Columns(i).DefaultCellStyle.Format = "##,##0"
                DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Next
            Chart1.Width = DataGridView1.Width
            ' The chart takes half the form height plus 50 and sits at the bottom: a 600-high form
            ' gives a height of 350 and a top of 250.
            Chart1.Height = Me.Height / 2 + 50
            Chart1.Top = Me.Height - Chart1.Height
            Chart1.Left = 0

            ' Old series are removed first. Series names must be unique in a chart, so two rows
            ' with the same Year value make Add fail and jump to errores, as does an empty Year
            ' cell at ToString.
            Chart1.Series.Clear()
            Dim esPrimerAño As Boolean = True
            ' Recorremos las filas del DataGridView para crear las series
            For Each dgRow As DataGridViewRow In DataGridView1.Rows
                If Not dgRow.IsNewRow Then
                    Dim año As String = dgRow.Cells("Year").Value.ToString()
                    ' Crear una nueva serie en el Chart para esta fila (año)
                    Dim serie As System.Windows.Forms.DataVisualization.Charting.Series = Chart1.Series.Add(año)
                    serie.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
                    serie.IsValueShownAsLabel = True
                    serie.IsXValueIndexed = True
                    serie.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
                    serie.MarkerStyle = DataVisualization.Charting.MarkerStyle.None

                    ' Only the first data row gets the thick violet line and bold labels; later
                    ' rows use width 2 and the chart's default colours.
                    If esPrimerAño Then
                        serie.BorderWidth = 4 ' Línea más gruesa para el primer año
                        serie.Color = Color.BlueViolet ' Color para distinguirla
                        serie.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        esPrimerAño = False
                    Else
                        serie.BorderWidth = 2 ' Grosor normal para los siguientes años
                    End If
                    ' The axis settings are reapplied on every row with the same values, so the
                    ' result is the same as setting them once.
                    With Chart1.ChartAreas(0).AxisX
                        .Interval = 1        ' Intervalo de 1 para cada mes
                        .IsLabelAutoFit = False  ' Desactiva el auto-ajuste de etiquetas
                        .LabelStyle.Angle = -45  ' Ángulo de las etiquetas en el eje X
                        .LabelStyle.Font = New Font("Microsoft Sans Serif", 8)
                        .IsMarginVisible = False

                        .IsStartedFromZero = True  ' Iniciar desde cero

                    End With

                    Chart1.ChartAreas(0).AxisX.MajorGrid.LineWidth = 0 ' Línea más delgada

                    ' Y-axis labels are hidden because each point already shows its value through
                    ' IsValueShownAsLabel.
                    Chart1.ChartAreas(0).AxisY.LabelStyle.Enabled = False
                    ' Obtener los datos de las columnas para esta fila (cada celda es un mes)
                    For celdaIndex As Integer = 1 To 12  ' Asumiendo 12 meses
                        Dim mes_text As String = DataGridView1.Columns(celdaIndex).HeaderText
                        Dim valorNumerico As Double = 0
                        ' Verificamos que la celda no esté vacía antes de añadir el punto
                        If Not dgRow.Cells(celdaIndex).Value Is Nothing AndAlso Double.TryParse(dgRow.Cells(celdaIndex).Value.ToString(), valorNumerico) Then
                            ' The Y value is passed as the text of the number rounded to no
                            ' decimals.
                            Chart1.Series(año).Points.AddXY(mes_text, FormatNumber(valorNumerico, 0))
                        End If

                    Next
                End If

            Next
            ' Only the chart reports show the chart, and the Exit Sub keeps the axis reset below
            ' from overriding the settings made above.
            Chart1.Visible = True
            Exit Sub

        Else
            ' Any other report: column 1 is set to width 160 on each pass, and columns 2 to 16 get
            ' two-decimal formatting with right alignment, so the grid needs at least 17 columns.
            For i = 1 To 16
                DataGridView1.Columns(1).Width = 160

                If i > 1 And i < 17 Then ' Cambia esta condición si necesitas otro rango de columnas
                    DataGridView1.Columns(i).DefaultCellStyle.Format = "##,##0.00"
                    DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                End If
            Next
        End If

        ' Reached only by the last branch; it turns axis label autofit back on, undoing the
        ' fixed-label setting a chart report may have left.
        With Chart1.ChartAreas(0).AxisX
            .Interval = 1        ' Intervalo de 1 para cada mes
            .LabelStyle.Angle = -45
            .IsLabelAutoFit = True
        End With

        Exit Sub
' The same cleanup as the completion handler: it frees the shared reader, connection and
' parameters, then shows the error text.
errores:
        Sql2.Parameters.Clear()
        If Not recSet2.IsClosed Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Loads the layout rows for the current report, ordered by ORDER_REPORT. NAME is matched
    ''' against the company code followed by the report name; for example, a company "01" and a
    ''' report "Ventas" give "01Ventas". Fields 2, 4, 5, 6 and 7 of each row are read by position in
    ''' the completion handler.
    ''' </summary>
    Private Sub alinear_datagrid()
        On Error GoTo errores

        xx = 0

        Sql2.CommandText = "Select A2.* from [cr_parametrorepdet] A2 WHERE A2.[NAME] = @camp1 AND A2.COMPANY = @camp2 ORDER BY A2.ORDER_REPORT ASC"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & name_ofthe_report
        Sql2.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        ' The reader is left open on purpose; RunWorkerCompleted reads and closes it, so no other
        ' command can use it in between.
        recSet2 = Sql2.ExecuteReader()

        ' Clearing the parameters means the next query built on Sql2 starts with an empty
        ' parameter list.
        Sql2.Parameters.Clear()
        Exit Sub
errores:
        Sql2.Parameters.Clear()
        If Not recSet2.IsClosed Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

End Class
