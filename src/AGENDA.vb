' Shows one day's appointment grid, with time slots as rows and employee columns. The grid is
' filled from spProcedimiento170 for codempresa and the chosen date, and its headers come from
' spProcedimiento171. fechaini is the shared state: load, Alt+Left/Right and the date box set it,
' and generarreporte reads it on every rebuild. Each action keys on the grid position: row index
' plus one is the hour slot, and characters two and three of a column header are the employee
' code. Moving appointments takes two steps: Ctrl+X records a source range in form fields, and
' Ctrl+V checks the target slots in cr_table25, rewrites the rows, then clears that range. Option
' Compare Text makes string comparisons here case-insensitive, so "si" equals "SI".
Option Compare Text
Public Class AGENDA
    Public campos, consulta, consulta2, orderbyfin, consultaini As String
    Public widthrepor, columnaconsul As Integer
    Public formatconsul, alignconsul, aliasconsul As String
    Public filtro1, filtro2, tittle, dbtittle As String
    Public fechaini As Date
    Public cfechaini, criterian As String
    Public titulo As String
    Public activado As String
    ''' <summary>
    ''' Together with empleado_copiado, filas_copiadas and hora_copiada, this carries a cut range
    ''' from Ctrl+X to Ctrl+V. A paste is refused while the employee is empty or the count or hour
    ''' is zero, and a finished paste resets them.
    ''' </summary>
    Public fecha_copiada As Date
    Public empleado_copiado As String
    ''' <summary>
    ''' Becomes "S" once any target slot is already taken or lies past the last grid row. It is
    ''' reset to "N" before each paste check.
    ''' </summary>
    Public agenda_ocupada As String
    ''' <summary>
    ''' col_rep is a row counter reused by the header loop and the striping loop. row_ini and
    ''' row_fin bound the rows of a Ctrl+X selection.
    ''' </summary>
    Public col_rep, row_ini, row_fin As Integer
    Public filas_copiadas, hora_copiada As Integer

    Private Sub AGENDA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolTip1.SetToolTip(Button4, av_52)

        ToolTip1.SetToolTip(TB_3, av_117)
        ToolTip1.SetToolTip(rLb_3, av_117)

        rLb_3.Text = av_123
        Button4.Text = av_116


        ' The date box and fechaini both start at today, and the grid is built at once so the form
        ' opens populated.
        TB_3.Text = Date.Today
        fechaini = Date.Today
        ' Weeks start on Sunday here, so Sunday gives 1, which Dia_sema maps to dia_1, and
        ' Saturday gives 7, which maps to dia_7.
        Lb_1.Text = Dia_sema(DatePart(DateInterval.Weekday, fechaini, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
        activado = "SI"
        DataGridView1.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True

        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        generarreporte()
    End Sub


    Private Sub REPORTES_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        If e.KeyData = (Keys.Alt Or Keys.Q) Then
            Me.Close()

        ElseIf e.KeyData = (Keys.Alt Or Keys.A) Then
            generarreporte()

        ElseIf e.KeyData = Keys.F1 Then
            ayuda()

        ElseIf e.KeyData = (Keys.Left Or Keys.Alt) Then

            ' Alt+Left and Alt+Right step one day. They keep the date box and weekday label in
            ' step with fechaini before rebuilding.
            fechaini = fechaini.AddDays(-1)
            TB_3.Text = fechaini
            Lb_1.Text = Dia_sema(DatePart(DateInterval.Weekday, fechaini, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            generarreporte()

        ElseIf e.KeyData = (Keys.Right Or Keys.Alt) Then
            fechaini = fechaini.AddDays(1)
            TB_3.Text = fechaini
            Lb_1.Text = Dia_sema(DatePart(DateInterval.Weekday, fechaini, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            generarreporte()

        End If

    End Sub
    Public Sub generarreporte()
        ' Any error jumps to L0. That path closes the reader and connection if they are open,
        ' restores the cursor and title, and shows the error text.
        On Error GoTo L0

        ' The caption is saved here because the title bar is overwritten while loading, and it is
        ' put back on both the success and the error paths.
        titulo = Me.Text
        Cursor = Cursors.WaitCursor

        Me.Text = av_69
        Lb_1.Text = Dia_sema(DatePart(DateInterval.Weekday, fechaini, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
        conexionppal()
        Sql.Parameters.Clear()
        Sql.CommandText = "exec spProcedimiento170 @camp1, @camp2"
        ' Clearing ds makes Fill put this day's result at Tables(0), which is the table the grid
        ' binds to.
        ds.Tables.Clear()
        Dim Adaptador As New SqlClient.SqlDataAdapter(Sql.CommandText, datConnection)
        Adaptador.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp1", codempresa))
        ' The date goes to the procedure as a yyyy/MM/dd string, the same format the paste queries
        ' use for FECHA.
        Adaptador.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@camp2", Format(fechaini, "yyyy/MM/dd")))
        Adaptador.SelectCommand.CommandTimeout = 900
        Me.Text = av_70
        Adaptador.Fill(ds)
        Adaptador.SelectCommand.Parameters.Clear()
        Sql.Parameters.Clear()
        ' The grid's columns come from the procedure's result. The header loop below addresses
        ' columns 1 to 10, so the result needs at least eleven columns or the code falls into L0.
        DataGridView1.DataSource = ds.Tables(0)
        Sql.CommandText = "exec spProcedimiento171 @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa

        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows = True Then
            Me.Text = av_71

            col_rep = 0
            While recSet.Read()
                ' Each row from spProcedimiento171 names grid columns 1 to 10. An empty name hides
                ' that column (a width of 0 is below a column's minimum width and throws). Every
                ' row rewrites the same columns, so the last row read decides the headers.
                If recSet(0) = "" Then
                    DataGridView1.Columns(1).Visible = False
                Else
                    DataGridView1.Columns(1).HeaderText = recSet(0)
                    DataGridView1.Columns(1).Width = Val("200")
                    DataGridView1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(1) = "" Then
                    DataGridView1.Columns(2).Visible = False
                Else
                    DataGridView1.Columns(2).HeaderText = recSet(1)
                    DataGridView1.Columns(2).Width = Val("200")
                    DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(2) = "" Then
                    DataGridView1.Columns(3).Visible = False
                Else
                    DataGridView1.Columns(3).HeaderText = recSet(2)
                    DataGridView1.Columns(3).Width = Val("200")
                    DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(3) = "" Then
                    DataGridView1.Columns(4).Visible = False
                Else
                    DataGridView1.Columns(4).HeaderText = recSet(3)
                    DataGridView1.Columns(4).Width = Val("200")
                    DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(4) = "" Then
                    DataGridView1.Columns(5).Visible = False
                Else
                    DataGridView1.Columns(5).HeaderText = recSet(4)
                    DataGridView1.Columns(5).Width = Val("200")
                    DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(5) = "" Then
                    DataGridView1.Columns(6).Visible = False
                Else
                    DataGridView1.Columns(6).HeaderText = recSet(5)
                    DataGridView1.Columns(6).Width = Val("200")
                    DataGridView1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(6) = "" Then
                    DataGridView1.Columns(7).Visible = False
                Else
                    DataGridView1.Columns(7).HeaderText = recSet(6)
                    DataGridView1.Columns(7).Width = Val("200")
                    DataGridView1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(7) = "" Then
                    DataGridView1.Columns(8).Visible = False
                Else
                    DataGridView1.Columns(8).HeaderText = recSet(7)
                    DataGridView1.Columns(8).Width = Val("200")
                    DataGridView1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(8) = "" Then
                    DataGridView1.Columns(9).Visible = False
                Else
                    DataGridView1.Columns(9).HeaderText = recSet(8)
                    DataGridView1.Columns(9).Width = Val("200")
                    DataGridView1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If
                If recSet(9) = "" Then
                    DataGridView1.Columns(10).Visible = False
                Else
                    DataGridView1.Columns(10).HeaderText = recSet(9)
                    DataGridView1.Columns(10).Width = Val("200")
                    DataGridView1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End If


                col_rep = col_rep + 1

            End While
        End If
        ' Rows are striped by position, starting with LightGray and then alternating with
        ' DarkGray. The walk uses the bound table's row count to index grid rows.
        col_rep = 0
        Dim KKW As String
        KKW = "NO"
        For Each dr As DataRow In DataGridView1.DataSource.Rows
            If KKW = "NO" Then
                DataGridView1.Rows(col_rep).DefaultCellStyle.BackColor = Color.LightGray
                KKW = "SI"

            Else
                DataGridView1.Rows(col_rep).DefaultCellStyle.BackColor = Color.DarkGray
                KKW = "NO"
            End If

            col_rep = col_rep + 1

        Next
        ' Sorting is disabled because every action maps row index to hour slot (RowIndex + 1). A
        ' sorted grid would send double-click, Alt+F and paste to the wrong hour, and it would
        ' also break the striping.
        For Each dc As DataGridViewColumn In DataGridView1.Columns
            dc.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        Cursor = Cursors.Default
        Me.Text = titulo
        recSet.Close()
        ' Freezing column 1 keeps it, and any column to its left, in view while the employee
        ' columns scroll sideways.
        DataGridView1.Columns(1).Frozen = True
        DataGridView1.Focus()
        datConnection.Close()
        Exit Sub
L0:
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " + Err.Description)
        Exit Sub
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        generarreporte()
    End Sub
    Private Sub cons_empleados()

    End Sub

    ''' <summary>
    ''' An empty box leaves fechaini unchanged. A valid date is stored and written back in standard
    ''' form. The grid is not rebuilt here; Button4 or Alt+A does that.
    ''' </summary>
    Private Sub TB_3_Leave(sender As Object, e As EventArgs) Handles TB_3.Leave
        If TB_3.Text = "" Then
            Exit Sub
        End If
        If IsDate(TB_3.Text) Then
            fechaini = CDate(TB_3.Text)
            TB_3.Text = fechaini
            Exit Sub

        End If
        MessageBox.Show(aviso6)
        TB_3.Text = ""
    End Sub
    Private Sub TB_3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TB_3.KeyPress
        Dim caracterPresionado As Char

        caracterPresionado = e.KeyChar
        ' Enter is swallowed and sent as Tab, so focus leaves the box and the Leave handler
        ' validates the date.
        If caracterPresionado = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")

        End If

    End Sub
    ''' <summary>
    ''' Process.Start opens the help location through the shell. Any failure lands on the message.
    ''' </summary>
    Private Sub ayuda()
        On Error GoTo L0

        Dim psi As New System.Diagnostics.ProcessStartInfo
        Dim Process As System.Diagnostics.Process
        psi.FileName = "http://www.ayuda-pos.example"
        psi.WindowStyle = ProcessWindowStyle.Maximized
        Process = System.Diagnostics.Process.Start(psi)
        Exit Sub
L0:
        MsgBox("No se encuentra el archivo de ayuda")
    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' Closing first means the default ADD_TURNO instance is created anew on the next access,
        ' so the values below go to a fresh form.
        ADD_TURNO.Close()
        ' The hour is one-based: a double-click on the third row gives hora 3.
        ADD_TURNO.hora = DataGridView1.CurrentCell.RowIndex + 1
        ' The employee code is characters 2 and 3 of the header, so a header starting "X07" yields
        ' "07".
        ADD_TURNO.code_Empleado = Mid(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText.ToString, 2, 2)
        ADD_TURNO.fecha_sel = fechaini
        ' con_datos is set to "SI" only when the clicked cell has text; otherwise the fresh form
        ' keeps its own value.
        If DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString <> "" Then
            ADD_TURNO.con_datos = "SI"
        End If
        ADD_TURNO.Text = Me.Text + "  CITAS "
        ADD_TURNO.Show()
    End Sub
    ''' <summary>
    ''' Takes the weekday number as a string, "1" to "7", and returns the matching dia_1 to dia_7
    ''' text.
    ''' </summary>
    Private Function Dia_sema(ByVal nume3 As String) As String
        Dim mmmr As String
        mmmr = ""
        Select Case nume3 <> ""

            Case nume3 = "1"
                mmmr = dia_1
            Case nume3 = "2"
                mmmr = dia_2
            Case nume3 = "3"
                mmmr = dia_3
            Case nume3 = "4"
                mmmr = dia_4
            Case nume3 = "5"
                mmmr = dia_5
            Case nume3 = "6"
                mmmr = dia_6
            Case nume3 = "7"
                mmmr = dia_7

        End Select


        Return mmmr
    End Function


    Private Sub forms_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Text = "LIBERANDO MEMORIA"

        ClearMemory()
    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        ' Ctrl+X only records the selection and writes nothing to the database. It acts only when
        ' the current cell has text.
        If e.KeyData = (Keys.Control Or Keys.X) Then
            If DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString <> "" Then
                row_fin = 0
                row_ini = Integer.MaxValue
                For LL As Integer = 0 To DataGridView1.GetCellCount(DataGridViewElementStates.Selected) - 1
                    If DataGridView1.SelectedCells(LL).RowIndex > row_fin Then
                        row_fin = DataGridView1.SelectedCells(LL).RowIndex
                    End If
                    If DataGridView1.SelectedCells(LL).RowIndex < row_ini Then
                        row_ini = DataGridView1.SelectedCells(LL).RowIndex
                    End If
                    ' The employee comes from the current cell's column on every pass, so a
                    ' selection that spans columns is still credited to that one column.
                    empleado_copiado = Mid(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText.ToString, 2, 2)
                Next
                ' The cut must be one unbroken run of rows. Here row_fin is the highest selected row
                ' and row_ini the lowest. Selecting rows 3 to 5 gives 5 + 1 - 3 = 3, which
                ' matches 3 selected cells.
                If row_fin + 1 - row_ini <> DataGridView1.GetCellCount(DataGridViewElementStates.Selected) Then
                    MsgBox(av_118)
                    Exit Sub
                End If
                ' With rows 3 to 5 selected (indices 2 to 4), filas_copiadas is 3, hora_copiada is
                ' 3, and fecha_copiada is the day shown.
                filas_copiadas = DataGridView1.GetCellCount(DataGridViewElementStates.Selected)
                fecha_copiada = CDate(Format(fechaini, "yyyy/MM/dd"))
                hora_copiada = row_ini + 1

                Exit Sub

            End If
        End If
        If e.KeyData = (Keys.Control Or Keys.V) Then
            ' Pasting without a recorded cut shows a message and touches nothing.
            If empleado_copiado = "" Or filas_copiadas = 0 Or hora_copiada = 0 Then
                MsgBox(av_119)
                Exit Sub
            End If
            conexionppal()
            agenda_ocupada = "N"

            For kkil As Integer = 1 To filas_copiadas
                'Primera verificación
                Sql.Parameters.Clear()
                ' Target slots run from the current row's hour onward. With 10 rows and the
                ' current index at 8, kkil 3 points at slot 11, which is past the end, so the
                ' paste is refused.
                If DataGridView1.CurrentCell.RowIndex + kkil > DataGridView1.DataSource.Rows.Count Then
                    agenda_ocupada = "S"
                End If
                Sql.CommandText = "Select FECHA From [cr_table25] Where FECHA = @fecha AND HORA = @hora AND EMPLEADO = @empleado"
                Sql.Parameters.Add("@fecha", SqlDbType.VarChar).Value = Format(fechaini, "yyyy/MM/dd")
                ' HORA is stored as codempresa followed by the slot number as text, so the lookup
                ' must build it the same way.
                Sql.Parameters.Add("@hora", SqlDbType.VarChar).Value = codempresa + (DataGridView1.CurrentCell.RowIndex + kkil).ToString
                Sql.Parameters.Add("@empleado", SqlDbType.VarChar).Value = Mid(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText.ToString, 2, 2).ToString
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                recSet.Read()
                If recSet.HasRows = True Then
                    agenda_ocupada = "S"
                End If
                recSet.Close()
            Next
            ' All or nothing: if any target slot is taken or out of range, no row is moved.
            If agenda_ocupada = "S" Then
                MsgBox(av_120)
            Else
                For kkil As Integer = 1 To filas_copiadas

                    Sql.Parameters.Clear()
                    ' Each pass moves one row from the source to the target. With a cut of slots 3
                    ' to 5 pasted at row index 7, slot 3 goes to 8, 4 to 9, and 5 to 10, on the
                    ' current date and column.
                    Sql.CommandText = "update [cr_table25] set FECHA = @fecha, HORA = @hora, EMPLEADO = @empleado Where FECHA = @fechaant AND HORA = @horaant AND EMPLEADO = @empleadoant"
                    Sql.Parameters.Add("@fecha", SqlDbType.VarChar).Value = Format(fechaini, "yyyy/MM/dd")
                    Sql.Parameters.Add("@hora", SqlDbType.VarChar).Value = codempresa + (DataGridView1.CurrentCell.RowIndex + kkil).ToString
                    Sql.Parameters.Add("@empleado", SqlDbType.VarChar).Value = Mid(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText.ToString, 2, 2).ToString
                    Sql.Parameters.Add("@fechaant", SqlDbType.VarChar).Value = Format(fecha_copiada, "yyyy/MM/dd")
                    Sql.Parameters.Add("@horaant", SqlDbType.VarChar).Value = codempresa + (hora_copiada + kkil - 1).ToString
                    Sql.Parameters.Add("@empleadoant", SqlDbType.VarChar).Value = empleado_copiado
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader()
                    Sql.Parameters.Clear()
                    recSet.Close()

                Next
            End If
            ' The connection is closed before generarreporte opens its own. The cut state is
            ' cleared afterward, so a second Ctrl+V gets the av_119 message.
            datConnection.Close()
            generarreporte()

            hora_copiada = 0
            empleado_copiado = ""
            filas_copiadas = 0

            Exit Sub

        End If
        ' Alt+F opens PEDIDO in FACTURA mode for a non-empty cell. It passes the employee, slot
        ' and date the same way double-click does.
        If e.KeyData = (Keys.Alt Or Keys.F) Then
            If DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString <> "" Then
                PEDIDO.Close()
                PEDIDO.Text = SubMenu_2.CBTf4.Text + "  " + empresa
                PEDIDO.nameform = "FACTURA"
                PEDIDO.from_agenda = "S"
                PEDIDO.code_Empleado = Mid(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText.ToString, 2, 2)
                PEDIDO.hora = DataGridView1.CurrentCell.RowIndex + 1
                PEDIDO.fecha_sel = fechaini
                PEDIDO.Show()
            End If
            Exit Sub
        End If
    End Sub
End Class
