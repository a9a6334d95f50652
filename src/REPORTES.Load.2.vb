' Drives a report window: on load it labels the controls and fills the report-type list from
' permission codes, or, in local-only mode, builds a fixed 16-column grid and sets today's dates.
' When BackgroundWorker2 finishes, the completion handler reads layout rows from the shared reader
' recSet2, which alinear_datagrid opens on the shared command Sql2, and applies header, width,
' format and alignment to each grid column. It then closes both recSet2 and datConnection2, so
' recSet2 must already be open when the worker completes. alinear_datagrid_invent applies fixed
' formats for a few named reports and, for two of them, draws one chart line per grid row; the
' chart can be dragged with the mouse. State such as reportename, name_ofthe_report and titulo is
' shared between these handlers, and Option Compare Text makes every string comparison here
' case-insensitive.
Option Compare Text

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread after the worker ends. It re-enables the controls for every outcome,
    ''' then takes one of three paths: error, cancel, or success, where the layout is applied.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e1 As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted

        ' Any runtime error here, such as a layout row pointing at a grid column that does not
        ' exist, jumps to merr. That block clears the command parameters and closes the reader and
        ' connection only if they are still open.
        On Error GoTo merr
        ' Cleared on every completion, whatever the outcome.
        threat_in_iuse = ""
        ProgressBar1.Visible = False
        Button4.Enabled = True
        Button1.Enabled = False
        Button1.Visible = False
        CB_1.Enabled = True
        CB_2.Enabled = True
        ' Error and cancel paths do the same reset. Emptying reportename makes the name check
        ' below differ on the next successful run, so the layout is applied again instead of being
        ' skipped.
        If Not e1.Error Is Nothing Then
            ds.Tables.Clear()
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = ""
            reportename = ""
            Me.Text = titulo
            MessageBox.Show(e1.Error.Message)
        ElseIf e1.Cancelled Then
            ds.Tables.Clear()
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = ""
            reportename = ""
            Me.Text = titulo
            MessageBox.Show("Task cancelled!")
        Else
            ' With no layout rows, the grid keeps its current headers and widths, and reportename
            ' is not updated.
            If recSet2.HasRows = True Then
                ' reportename holds the last report whose layout was applied, so rerunning the
                ' same report skips re-reading the layout rows. Because of Option Compare Text,
                ' names differing only in case count as equal.
                If reportename <> name_ofthe_report Then
                    col_rep = 0
                    While recSet2.Read = True
                        ' Field 2 holds a 1-based column number, so "3" gives grid index 2. A
                        ' non-numeric value gives Val = 0, then index -1, which raises an error
                        ' and ends in merr.
                        columnaconsul = Val(recSet2(2)) - 1
                        aliasconsul = recSet2(4)
                        widthrepor = recSet2(5)
                        formatconsul = recSet2(6)
                        alignconsul = recSet2(7)
                        ' Counts the layout rows processed.
                        col_rep = col_rep + 1
                        ProgressBar1.Maximum = columns_of_report
                        DataGridView1.Columns(columnaconsul).HeaderText = aliasconsul
                        ' Val turns the stored width text into a number, so "120" gives 120
                        ' pixels, and text with no leading digits gives 0.
                        DataGridView1.Columns(columnaconsul).Width = Val(widthrepor)
                        DataGridView1.Columns(columnaconsul).DefaultCellStyle.Format = formatconsul

                        ' Maps Excel-style alignment names onto grid alignments: xlJustify becomes
                        ' TopLeft and xlDistributed becomes TopRight. Matching ignores case, and
                        ' an unrecognised name leaves the column's alignment as it was.
                        If alignconsul = "xlRight" Then
                            DataGridView1.Columns(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        ElseIf alignconsul = "xlLeft" Then
                            DataGridView1.Columns(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                        ElseIf alignconsul = "xlJustify" Then
                            DataGridView1.Columns(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                        ElseIf alignconsul = "xlDistributed" Then
                            DataGridView1.Columns(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                        ElseIf alignconsul = "xlCenter" Then
                            DataGridView1.Columns(columnaconsul).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
                        End If
                    End While
                End If
                ' Set even when the loop was skipped, so the next run of the same report does not
                ' re-read the layout rows.
                reportename = name_ofthe_report
            End If
        End If

        ' Success, error and cancel all reach here, so the reader from alinear_datagrid and its
        ' connection are closed after every completed run.
        recSet2.Close()
        datConnection2.Close()
        ' Restores the caption saved at the end of REPORTES_Load.
        Me.Text = titulo
        Exit Sub
merr:

        ' Same cleanup as the other handlers: the shared command's parameters are cleared so the
        ' next query can add @camp1/@camp2 again without duplicates.
        Sql2.Parameters.Clear()
        If recSet2.IsClosed = False Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Shows the export dialog modally. guardar_excel runs only if the shared flag PasarExcel is
    ''' True once the dialog returns.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        PasarAExcel.ShowDialog()
        If PasarExcel = True Then
            PasarAExcel.Close()
            guardar_excel()
        End If
    End Sub

    ''' <summary>
    ''' Sets tooltips and captions from the av_ text variables, then prepares the controls in one of
    ''' two modes chosen by ing_solo_local.
    ''' </summary>
    Private Sub REPORTES_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ToolTip1.SetToolTip(Me.Button2, av_47)
        Me.ToolTip1.SetToolTip(Me.Button4, av_52)
        Me.ToolTip1.SetToolTip(Button5, av_51)
        Me.ToolTip1.SetToolTip(TB_3, av_51)
        rLb_1.Text = av_53
        rLb_2.Text = av_54
        rLb_3.Text = av_55
        rLb_4.Text = av_56
        rLb_5.Text = av_57
        Button4.Text = av_58
        Lb_9.Text = av_59
        Lb_8.Text = av_67
        Label1.Text = av_60

        ' Local-only mode: each combo gets a single fixed entry and is disabled, so the user
        ' cannot pick another report type.
        If ing_solo_local = "S" Then
            CB_1.Items.Add(av_64)
            CB_1.Text = av_64
            CB_1.Enabled = False

            CB_2.Items.Add(av_4)
            CB_2.Text = av_4
            CB_2.Enabled = False

            'Columna
            Dim Column1 As New DataGridViewTextBoxColumn
            Dim Column2 As New DataGridViewTextBoxColumn
            Dim Column3 As New DataGridViewTextBoxColumn
            Dim Column4 As New DataGridViewTextBoxColumn
            Dim Column5 As New DataGridViewTextBoxColumn
            Dim Column6 As New DataGridViewTextBoxColumn
            Dim Column7 As New DataGridViewTextBoxColumn
            Dim Column8 As New DataGridViewTextBoxColumn
            Dim Column9 As New DataGridViewTextBoxColumn
            Dim Column10 As New DataGridViewTextBoxColumn
            Dim Column11 As New DataGridViewTextBoxColumn
            Dim Column12 As New DataGridViewTextBoxColumn
            Dim Column13 As New DataGridViewTextBoxColumn
            Dim Column14 As New DataGridViewTextBoxColumn
            Dim Column15 As New DataGridViewTextBoxColumn
            Dim Column16 As New DataGridViewTextBoxColumn



            ' Each DataPropertyName must match a column name in whatever data source is later
            ' bound to DataGridView1; otherwise the column stays empty.
            Column1.DataPropertyName = "PropertyName"
            Column1.Width = 50
            Column1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column1.Name = "colWhateverName"
            Column1.Width = 50
            Column1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column1.HeaderText = av_275

            Column2.DataPropertyName = "PropertyName1"
            Column2.Width = 50
            Column2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column2.HeaderText = av_276
            Column2.Name = "colWhateverName1"

            Column3.DataPropertyName = "PropertyName2"
            Column3.Width = 110
            Column3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column3.HeaderText = av_277
            Column3.Name = "colWhateverName2"


            Column4.DataPropertyName = "PropertyName3"
            Column4.Width = 50
            Column4.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column4.HeaderText = av_278
            Column4.Name = "colWhateverName3"


            Column5.DataPropertyName = "PropertyName4"
            Column5.Width = 200
            Column5.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column5.HeaderText = av_279
            Column5.Name = "colWhateverName4"


            Column6.DataPropertyName = "PropertyName5"
            Column6.Width = 100
            Column6.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column6.HeaderText = av_280
            Column6.Name = "colWhateverName5"


            Column7.DataPropertyName = "PropertyName6"
            Column7.Width = 200
            Column7.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column7.HeaderText = av_281
            Column7.Name = "colWhateverName6"

            Column8.DataPropertyName = "PropertyName7"
            Column8.Width = 80
            ' Columns 8 to 12 are right-aligned; all the other predefined columns are
            ' left-aligned.
            Column8.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Column8.HeaderText = av_282
            Column8.Name = "colWhateverName7"


            Column9.DataPropertyName = "PropertyName8"
            Column9.Width = 100
            Column9.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Column9.HeaderText = av_283
            Column9.Name = "colWhateverName8"

            Column10.DataPropertyName = "PropertyName9"
            Column10.Width = 80
            Column10.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Column10.HeaderText = av_284
            Column10.Name = "colWhateverName9"

            Column11.DataPropertyName = "PropertyName10"
            Column11.Width = 80
            Column11.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Column11.HeaderText = av_285
            Column11.Name = "colWhateverName10"

            Column12.DataPropertyName = "PropertyName11"
            Column12.Width = 100
            Column12.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Column12.HeaderText = av_286
            Column12.Name = "colWhateverName11"

            Column13.DataPropertyName = "PropertyName12"
            Column13.Width = 80
            Column13.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column13.HeaderText = av_287
            Column13.Name = "colWhateverName12"

            Column14.DataPropertyName = "PropertyName13"
            Column14.Width = 80
            Column14.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column14.HeaderText = av_288
            Column14.Name = "colWhateverName13"

            Column15.DataPropertyName = "PropertyName14"
            Column15.Width = 80
            Column15.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column15.HeaderText = av_289
            Column15.Name = "colWhateverName14"

            Column16.DataPropertyName = "PropertyName15"
            Column16.Width = 200
            Column16.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            Column16.HeaderText = av_290
            Column16.Name = "colWhateverName15"


            ' Columns are added in this order, so Column1 is grid index 0 and Column16 is index
            ' 15.
            DataGridView1.Columns.Add(Column1)
            DataGridView1.Columns.Add(Column2)
            DataGridView1.Columns.Add(Column3)
            DataGridView1.Columns.Add(Column4)
            DataGridView1.Columns.Add(Column5)
            DataGridView1.Columns.Add(Column6)
            DataGridView1.Columns.Add(Column7)
            DataGridView1.Columns.Add(Column8)
            DataGridView1.Columns.Add(Column9)
            DataGridView1.Columns.Add(Column10)
            DataGridView1.Columns.Add(Column11)
            DataGridView1.Columns.Add(Column12)
            DataGridView1.Columns.Add(Column13)
            DataGridView1.Columns.Add(Column14)
            DataGridView1.Columns.Add(Column15)
            DataGridView1.Columns.Add(Column16)

            ' Both range dates start at today. The Date is implicitly converted to text in the
            ' current culture's short date format for the text boxes.
            fechaini = Date.Today
            TB_3.Text = fechaini
            fechafin = Date.Today
            TB_4.Text = fechafin
        Else

            ' InStr returns a 1-based position, or 0 when the code is absent, so > 0 means the
            ' code appears somewhere in permisos. It is a substring match: "169S" also matches
            ' "69S", and matching ignores case.
            If InStr(1, permisos, "69S", CompareMethod.Text) > 0 Or InStr(1, permisos, "70S", CompareMethod.Text) > 0 Or InStr(1, permisos, "71S", CompareMethod.Text) > 0 Or InStr(1, permisos,
                  "72S", CompareMethod.Text) > 0 Or InStr(1, permisos, "73S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_63)
            End If
            If InStr(1, permisos, "44S", CompareMethod.Text) > 0 Or InStr(1, permisos, "67S", CompareMethod.Text) > 0 Or
                InStr(1, permisos, "74S", CompareMethod.Text) > 0 Or InStr(1, permisos, "75S", CompareMethod.Text) > 0 Or InStr(1, permisos, "76S", CompareMethod.Text) > 0 Or
                InStr(1, permisos, "77S", CompareMethod.Text) > 0 Or InStr(1, permisos, "78S", CompareMethod.Text) > 0 Or InStr(1, permisos, "90S", CompareMethod.Text) > 0 Or
                InStr(1, permisos, "91S", CompareMethod.Text) > 0 Then
                CB_1.Items.Add(av_64)
            End If
            If InStr(1, permisos, "79S", CompareMethod.Text) > 0 Or InStr(1, permisos, "80S", CompareMethod.Text) > 0 Or InStr(1, permisos, "81S", CompareMethod.Text) > 0 Or
                InStr(1, permisos, "82S", CompareMethod.Text) > 0 Or InStr(1, permisos, "83S", CompareMethod.Text) > 0 Then CB_1.Items.Add(av_65)
            If InStr(1, permisos, "84S", CompareMethod.Text) > 0 Or InStr(1, permisos, "85S", CompareMethod.Text) > 0 Or InStr(1, permisos, "86S", CompareMethod.Text) > 0 Then _
                CB_1.Items.Add(av_196)
            ' This extra report type is offered only when tipo_vend is "A".
            If tipo_vend = "A" Then CB_1.Items.Add(av_66)
            ' These two entries are added for every user in this mode, whatever their permissions.
            CB_1.Items.Add(av_62)
            CB_1.Items.Add(av_61)

            If InStr(1, permisos, "93S", CompareMethod.Text) > 0 Then CB_1.Items.Add(av_432)
        End If
        ' Cells wrap their text and rows auto-size to all cells, so long values make rows taller
        ' instead of being cut off.
        DataGridView1.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        ' Captured after loading; other handlers reset Me.Text to this value after a run or an
        ' error.
        titulo = Me.Text
    End Sub
    ''' <summary>
    ''' Records where the chart was grabbed, in chart-relative coordinates, for the move handler.
    ''' </summary>
    Private Sub Chart1_MouseDown(sender As Object, e As MouseEventArgs) Handles Chart1.MouseDown
        If e.Button = MouseButtons.Left Then
            isDragging = True
            dragStart = e.Location
        End If
    End Sub

    Private Sub Chart1_MouseMove(sender As Object, e As MouseEventArgs) Handles Chart1.MouseMove
        If isDragging Then
            ' e is relative to the chart, so the chart moves by the offset from the grab point.
            ' Example: Left = 100, grabbed at X = 20, mouse now at X = 35 gives Left = 115, which
            ' puts the cursor back at X = 20 inside the chart.
            Dim newLocation As New Point(Chart1.Left + e.X - dragStart.X, Chart1.Top + e.Y - dragStart.Y)
            Chart1.Location = newLocation
        End If
    End Sub
    Private Sub Chart1_MouseUp(sender As Object, e As MouseEventArgs) Handles Chart1.MouseUp
        If e.Button = MouseButtons.Left Then
            isDragging = False
        End If
    End Sub
    ''' <summary>
    ''' Applies fixed column formats by report name. The grid must already have at least as many
    ''' columns as the chosen branch touches; otherwise an error jumps to merr.
    ''' </summary>
    Private Sub alinear_datagrid_invent()
        On Error GoTo merr
        Dim i As Integer, fila As DataGridViewRow
        If name_ofthe_report = av_433 Then

            ' Columns 0 to 9 get width 160 and right alignment. Columns 10 and 11 also get
            ' "##,##0", which means a thousands separator and no decimals, so 1234.6 shows as
            ' "1,235".
            For i = 0 To 9
                DataGridView1.Columns(i).Width = 160
                DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Next
            DataGridView1.Columns(10).Width = 160
            DataGridView1.Columns(10).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            DataGridView1.Columns(11).Width = 160
            DataGridView1.Columns(11).DefaultCellStyle.Format = "##,##0"
            DataGridView1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        ElseIf name_ofthe_report = av_434 Then
            ' Same layout shifted by one: columns 0 to 8 are plain, and 9 and 10 get the integer
            ' format.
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
        ElseIf name_ofthe_report = av_456 Or name_ofthe_report = av_459 Then
            For i = 1 To 13
                DataGridView1.Columns(i).DefaultCellStyle.Format = "##,##0"
                DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            Next
            Chart1.Width = DataGridView1.Width
            ' The chart fills the lower part of the form. With Height = 800, its height is 450 and
            ' its Top is 350.
            Chart1.Height = CInt(Me.Height / 2 + 50)
            Chart1.Top = CInt(Me.Height - Chart1.Height)
            Chart1.Left = 0
            ' Existing series are removed first, because Series.Add throws when a series with the
            ' same name already exists.
            Chart1.Series.Clear()
            Dim first As Boolean = True
            For Each row As DataGridViewRow In DataGridView1.Rows
                If Not row.IsNewRow Then
                    ' One series per data row, named by its Year value. Two rows with the same
                    ' year would make Series.Add throw, ending in merr.
                    Dim seriesName As String = row.Cells("Year").Value.ToString()
                    Dim series As DataVisualization.Charting.Series = Chart1.Series.Add(seriesName)
                    series.ChartType = DataVisualization.Charting.SeriesChartType.Line
                    series.IsValueShownAsLabel = True
                    series.IsXValueIndexed = True
                    series.ChartType = DataVisualization.Charting.SeriesChartType.Line
                    series.MarkerStyle = DataVisualization.Charting.MarkerStyle.None
                    ' Only the first row's line is drawn thicker, in BlueViolet with bold labels;
                    ' the other lines are width 2.
                    If first Then
                        series.BorderWidth = 4
                        series.Color = Color.BlueViolet
                        series.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        first = False
                    Else
                        series.BorderWidth = 2
                    End If
                    ' These axis settings are the same for every row; setting them again inside
                    ' the loop only overwrites them with equal values.
                    Dim xAxis As DataVisualization.Charting.Axis = Chart1.ChartAreas(0).AxisX

                    ' Configurar el intervalo de las marcas en el eje X (cada mes)
                    xAxis.Interval = 1 ' Configura el intervalo en 1 mes

                    ' Habilitar la visualización de meses completos en el eje X
                    xAxis.IsLabelAutoFit = False

                    ' Establecer el ángulo y el estilo de la etiqueta del eje X (opcional)
                    xAxis.LabelStyle.Angle = -45 ' Inclinación de las etiquetas de 45 grados
                    xAxis.LabelStyle.Font = New Font("Microsoft Sans Serif", 8) ' Fuente de las etiquetas

                    ' Otras configuraciones del eje X (opcional)
                    xAxis.IsMarginVisible = False
                    xAxis.IsStartedFromZero = True
                    ' Ocultar líneas divisorias del eje X
                    Chart1.ChartAreas(0).AxisX.MajorGrid.LineWidth = 0


                    ' Ocultar las marcas de valor del eje Y
                    Chart1.ChartAreas(0).AxisY.LabelStyle.Enabled = False


                    ' The X labels come from the headers of columns 1 to 12. Empty or non-numeric
                    ' cells are skipped, leaving a gap for that month.
                    For j As Integer = 1 To 12
                        Dim xValue As String = DataGridView1.Columns(j).HeaderText
                        Dim yValue As Double
                        If row.Cells(j).Value IsNot Nothing AndAlso Double.TryParse(row.Cells(j).Value.ToString(), yValue) Then
                            ' FormatNumber rounds to no decimals, so 1234.56 is plotted with the
                            ' label "1,235".
                            Chart1.Series(seriesName).Points.AddXY(xValue, FormatNumber(yValue, 0))
                        End If
                    Next
                End If
            Next
            Chart1.Visible = True
        Else
            ' Default layout for other reports: every pass sets column 1's width, and only i = 2
            ' to 16 gets the "##,##0.00" format, so 1234.5 shows as "1,234.50". The grid needs at
            ' least 17 columns.
            For i = 1 To 16
                DataGridView1.Columns(1).Width = 160
                If i > 1 And i < 17 Then
                    DataGridView1.Columns(i).DefaultCellStyle.Format = "##,##0.00"
                    DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                End If
            Next
            ' Only the axis settings are changed here; the chart is not made visible in this
            ' branch.
            With Chart1.ChartAreas(0).AxisX
                .Interval = 1
                .LabelStyle.Angle = -45  ' Inclinación de las etiquetas
                .IsLabelAutoFit = True  ' Ajuste automático de etiquetas
            End With

        End If

        Exit Sub
merr:

        ' Same cleanup and message as the other error handlers, sharing the same command, reader
        ' and connection.
        Sql2.Parameters.Clear()
        If recSet2.IsClosed = False Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)

    End Sub
    ''' <summary>
    ''' Opens recSet2 with the layout rows for the current report and leaves it open; the completion
    ''' handler reads and then closes it.
    ''' </summary>
    Private Sub alinear_datagrid()
        On Error GoTo merr
        xx = 0
        ' Rows come back ordered by ORDER_REPORT, which is the order the completion handler
        ' applies them to the grid.
        Sql2.CommandText = "Select A2.* from [cr_parametrorepdet] A2 WHERE A2.[NAME] = @camp1 AND A2.COMPANY = @camp2 ORDER BY A2.ORDER_REPORT ASC"
        ' The stored report name carries the company code as a prefix: codempresa "01" and report
        ' "VENTAS" give "01VENTAS".
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa & name_ofthe_report
        Sql2.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        recSet2 = Sql2.ExecuteReader
        ' The parameters are cleared right after executing, so the next use of the shared Sql2
        ' does not fail on duplicate parameter names.
        Sql2.Parameters.Clear()
        Exit Sub
merr:

        Sql2.Parameters.Clear()
        If recSet2.IsClosed = False Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

End Class
