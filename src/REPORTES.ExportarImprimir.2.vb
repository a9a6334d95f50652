' Handles the report grid's interactions and its output. A double-click copies values from the
' selected row into DETALLE's fields and shows that form; which columns are copied depends on the
' report in CB_2 or on the prefix of subdetalle. Keyboard shortcuts filter the grid, copy it to
' text, freeze panes, or mark and unmark order deliveries in the database. Three routines send the
' grid elsewhere: an .xlsx file written with ClosedXML, a live Excel session through Interop, or a
' print preview. Option Compare Text makes every string comparison below case-insensitive,
' including the report-name checks.
Option Compare Text
Imports System.Drawing.Printing

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Branches are tested in order: CB_2 equal to av_334 first, then subdetalle prefixes, then
    ''' CB_2 prefixes. If nothing matches, nothing happens. Each branch closes DETALLE, sets its
    ''' public fields and then shows it again.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If CB_2.Text = av_334 Then
            DETALLE.Close()
            DETALLE.nameKardex = av_334
            DETALLE.codigoinv = DataGridView1(4, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.nameProduct = DataGridView1(5, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.imei_tracking = DataGridView1(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.Show()
        Else
            ' Mid is 1-based, so Mid(subdetalle, 1, 12) is the first 12 characters. Any subdetalle
            ' that begins with KARDEXINVPTO, whatever follows, takes this branch.
            If Mid(subdetalle, 1, 12) = "KARDEXINVPTO" Then
                ' Column 10 is the same cell that is read as inv_final below. Double-clicking it
                ' opens the IMEI-level kardex keyed by the code in column 0. Double-clicking any
                ' other column uses the clicked cell's own value as the code.
                If DataGridView1.CurrentCell.ColumnIndex = 10 Then
                    DETALLE.Close()
                    DETALLE.nameKardex = "KARDEXINVPTOIMEI"
                    DETALLE.codigoinv = DataGridView1(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.nameProduct = DataGridView1(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    ' FormatNumber with 2 decimals turns a cell text such as 1234.5 into 1,234.50
                    ' under a culture that groups with commas.
                    DETALLE.inv_inicial = FormatNumber(DataGridView1(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.inv_final = FormatNumber(DataGridView1(10, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.cfechaini = TB_3.Text
                    DETALLE.cfechafin = TB_4.Text
                    DETALLE.Show()
                Else
                    DETALLE.Close()
                    DETALLE.nameKardex = "KARDEXINVPTO"
                    DETALLE.codigoinv = DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.nameProduct = DataGridView1(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.inv_inicial = FormatNumber(DataGridView1(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.inv_final = FormatNumber(DataGridView1(10, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.cfechaini = TB_3.Text
                    DETALLE.cfechafin = TB_4.Text
                    DETALLE.Show()
                End If
            Else
                If Mid(subdetalle, 1, 15) = "KARDEXFLUJOCAJA" Then
                    DETALLE.Close()
                    DETALLE.nameKardex = "KARDEXFLUJOCAJA"
                    ' BancoSelect and codigoinv both take the clicked cell's value, so the column
                    ' the user double-clicks decides what is detailed. The opening figure comes
                    ' from column 2 and the closing figure from column 12.
                    DETALLE.BancoSelect = DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.codigoinv = DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.nameProduct = DataGridView1(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                    DETALLE.inv_inicial = FormatNumber(DataGridView1(2, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.inv_final = FormatNumber(DataGridView1(12, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                    DETALLE.cfechaini = TB_3.Text
                    DETALLE.cfechafin = TB_4.Text
                    DETALLE.Show()
                Else
                    ' This branch and the next test CB_2 instead of subdetalle, and 16 is the
                    ' exact length of CUENTAS X COBRAR. Here cfechaini receives a formatted number
                    ' from column 3, not a date from TB_3.
                    If Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Then
                        DETALLE.Close()
                        DETALLE.nameKardex = "CUENTAS X COBRAR"
                        DETALLE.codigoinv = DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                        DETALLE.nameProduct = DataGridView1(2, DataGridView1.CurrentCell.RowIndex).Value.ToString
                        DETALLE.inv_inicial = FormatNumber(DataGridView1(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                        DETALLE.inv_final = FormatNumber(DataGridView1(5, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                        DETALLE.cfechaini = FormatNumber(DataGridView1(3, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                        DETALLE.Show()
                    Else
                        If Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Then
                            DETALLE.Close()
                            DETALLE.nameKardex = "CUENTAS X PAGAR"
                            DETALLE.codigoinv = DataGridView1(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                            DETALLE.nameProduct = DataGridView1(2, DataGridView1.CurrentCell.RowIndex).Value.ToString
                            DETALLE.inv_inicial = FormatNumber(DataGridView1(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                            ' Unlike the receivables branch, inv_final is taken unformatted from
                            ' column 1.
                            DETALLE.inv_final = DataGridView1(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                            DETALLE.cfechaini = FormatNumber(DataGridView1(3, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                            DETALLE.Show()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Alt+W or F2 filters the grid, Alt+Y copies it to text, Alt+T and Alt+R mark and unmark
    ''' delivery, and Alt+N freezes panes. The delivery shortcuts need at least one row, the 31S
    ''' token somewhere in permisos, and the matching report in CB_2. Anywhere else the same keys do
    ''' nothing.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object,
      ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyData = Keys.Alt + Keys.W Or e.KeyData = Keys.F2 Then
            filtrarcol()
        ElseIf e.KeyData = Keys.Alt + Keys.Y Then
            pasartxt()
        ElseIf (e.KeyData = Keys.Alt + Keys.T) And DataGridView1.RowCount > 0 And InStr(1, permisos, "31S", CompareMethod.Text) > 0 And CB_2.Text = "PEDIDOS PENDIENTES X FACTURAR" Then
            ' The confirmation text joins the av_ prompts with the values in Col_01, Col_04 and
            ' Col_03. DefaultButton2 makes No the default button, so pressing Enter alone does not
            ' run the update.
            Mensaje = av_130 & DataGridView1(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString _
            & av_131 & DataGridView1(Col_04, DataGridView1.CurrentCell.RowIndex).Value.ToString _
            & av_132 & DataGridView1(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
            Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question
            Título = av_129
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = MsgBoxResult.Yes Then
                conexionppal()
                Dim fecha As Date
                Dim fechasql As String
                ' The cell text is converted to Date using the current culture, then rewritten as
                ' yyyy/MM/dd for the FECHA_ENTREGA match.
                fecha = DataGridView1(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
                fechasql = Format(fecha, "yyyy/MM/dd")

                ' Sets ENTREGADO to 't' and stamps the server time and the user on the matching
                ' detail lines. The subquery finds the header DOCUMENT from the company and
                ' DOC_COMP.
                Sql.CommandText = "Update [cr_table22det] Set ENTREGADO = 't', [NOW_TERMINATE] = GETDATE(), [USER_TERMINA] = @usuario WHERE DOCUMENT = (Select DOCUMENT From cr_table22 where COMPANY = @empresa AND DOC_COMP = @doccomp) AND PTO = @pto AND FECHA_ENTREGA = @fecha"
                Sql.Parameters.Clear()
                ' Only the first two characters of usuario are stored as USER_TERMINA.
                Sql.Parameters.AddWithValue("@usuario", Mid(usuario, 1, 2))
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@doccomp", DataGridView1(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                ' PTO is matched as the company code followed by the Col_02 value; for example,
                ' company 01 and point 3 give 013.
                Sql.Parameters.AddWithValue("@pto", codempresa & DataGridView1(Col_02, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                Sql.Parameters.AddWithValue("@fecha", fechasql)

                Try
                    Sql.Connection = datConnection
                    ' ExecuteReader runs the UPDATE. The reader is closed at once because it
                    ' returns no rows, and an open reader would keep the connection busy.
                    recSet = Sql.ExecuteReader()
                    recSet.Close()
                    MsgBox(av_133)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    ' Finally clears the parameters and closes the shared connection whether or
                    ' not the update succeeded, because Sql and datConnection are reused by other
                    ' calls.
                    Sql.Parameters.Clear()
                    datConnection.Close()
                End Try
            End If
        ElseIf (e.KeyData = Keys.Alt + Keys.R) And DataGridView1.RowCount > 0 And InStr(1, permisos, "31S", CompareMethod.Text) > 0 And CB_2.Text = "PEDIDOS INGRESADOS" Then
            Mensaje = av_135 & DataGridView1(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString _
            & av_136 & DataGridView1(Col_04, DataGridView1.CurrentCell.RowIndex).Value.ToString _
            & av_137 & DataGridView1(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
            Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question
            Título = av_134
            Respuesta = MsgBox(Mensaje, Estilo, Título)
            If Respuesta = MsgBoxResult.Yes Then
                conexionppal()
                Dim fecha As Date
                Dim fechasql As String
                fecha = DataGridView1(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
                fechasql = Format(fecha, "yyyy/MM/dd")

                ' Reverses Alt+T for the same lines by blanking ENTREGADO. NOW_TERMINATE and
                ' USER_TERMINA keep whatever they already held.
                Sql.CommandText = "Update [cr_table22det] Set ENTREGADO = '' WHERE DOCUMENT = (Select DOCUMENT From cr_table22 where COMPANY = @empresa AND DOC_COMP = @doccomp) AND PTO = @pto AND FECHA_ENTREGA = @fecha"
                Sql.Parameters.Clear()
                Sql.Parameters.AddWithValue("@empresa", codempresa)
                Sql.Parameters.AddWithValue("@doccomp", DataGridView1(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                Sql.Parameters.AddWithValue("@pto", codempresa & DataGridView1(Col_02, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                Sql.Parameters.AddWithValue("@fecha", fechasql)

                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                recSet.Close()
                Sql.Parameters.Clear()
                datConnection.Close()
                MsgBox(av_138)
            End If
        ElseIf e.KeyData = Keys.Alt + Keys.N AndAlso Me.DataGridView1.CurrentCell IsNot Nothing Then
            ' The row and column just before the current cell are first unfrozen, then frozen
            ' again and tinted AliceBlue. In a DataGridView, freezing a row or column also freezes
            ' every one before it, so the current cell becomes the first scrolling cell. On row 0
            ' or column 0, that direction is left unchanged.
            If Me.DataGridView1.CurrentCell.RowIndex > 0 Then
                Me.DataGridView1.Rows(Me.DataGridView1.CurrentCell.RowIndex - 1).Frozen = False
            End If

            If Me.DataGridView1.CurrentCell.ColumnIndex > 0 Then
                Me.DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex - 1).Frozen = False
            End If

            If Me.DataGridView1.CurrentCell.RowIndex > 0 Then
                Me.DataGridView1.Rows(Me.DataGridView1.CurrentCell.RowIndex - 1).Frozen = True
                Me.DataGridView1.Rows(Me.DataGridView1.CurrentCell.RowIndex - 1).DefaultCellStyle.BackColor = Color.AliceBlue
            End If

            If Me.DataGridView1.CurrentCell.ColumnIndex > 0 Then
                Me.DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex - 1).Frozen = True
                Me.DataGridView1.Columns(Me.DataGridView1.CurrentCell.ColumnIndex - 1).DefaultCellStyle.BackColor = Color.AliceBlue
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the grid into a DataTable, writes it with ClosedXML into a per-company Excel folder,
    ''' colours bands on columns A to C, saves the file and opens Explorer on it.
    ''' </summary>
    Private Sub guardar_excel()

        If CB_2.Text = "" Then
            MsgBox("YOU NEED TO CALL A DOCUMENT")
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        'FILL DATA TABLE
        Dim dt As New DataTable
        'Add Header to Datatable
        For Each column As DataGridViewColumn In Me.DataGridView1.Columns
            ' Columns are added in grid order, so cell.ColumnIndex below addresses the same
            ' DataTable column. HeaderText becomes the column name and ValueType becomes its type.
            dt.Columns.Add(column.HeaderText, column.ValueType)
        Next
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' The new-row placeholder holds no data, so it is not exported.
            If row.IsNewRow Then Continue For
            dt.Rows.Add()
            'Loop through the row cells            
            For Each cell As DataGridViewCell In row.Cells
                ' Empty or null cells are written as DBNull. The
                ' target is the row added just above.
                dt.Rows(dt.Rows.Count - 1)(cell.ColumnIndex) = If(cell.Value Is Nothing OrElse IsDBNull(cell.Value), CObj(DBNull.Value), cell.Value.ToString())
            Next
        Next

        Dim ruta As String = "C:\CalvaTo\" & codempresa & "\Excel\"
        Dim Filename As String = ""
        If Not IO.Directory.Exists(ruta) Then
            IO.Directory.CreateDirectory(ruta)
        End If
        Try
            Using wb As New ClosedXML.Excel.XLWorkbook()
                wb.Worksheets.Add(dt, "CysaRio")
                ' Row 1 holds the headers and is filled dark green. Data begins on sheet row 2, so
                ' counter 1 colours row 2 GreenYellow and counter 2 colours row 3 Yellow. Only
                ' columns A to C are banded.
                wb.Worksheet(1).Cells("A1:C1").Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.DarkGreen

                For row As Integer = 1 To dt.Rows.Count
                    Dim filters = String.Format("A{0}:C{0}", row + 1)
                    If row Mod 2 <> 0 Then
                        wb.Worksheet(1).Cells(filters).Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.GreenYellow
                    Else
                        wb.Worksheet(1).Cells(filters).Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.Yellow
                    End If
                Next
                wb.Worksheet(1).Columns().AdjustToContents()

                ' The name joins the av_ pieces with the report name and both date boxes. Slashes
                ' become underscores because / cannot appear in a Windows file name.
                Filename = av_337 & CB_2.Text & av_338 & Replace(TB_3.Text, "/", "_") & av_339 & Replace(TB_4.Text, "/", "_") & ".xlsx"
                wb.SaveAs(ruta & Filename)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            ' The /select, switch opens the folder in Explorer with the file highlighted. This
            ' runs after the wait cursor is restored.
            Process.Start("explorer.exe", "/select," & ruta & Filename)
        End Try

    End Sub
    ''' <summary>
    ''' Runs only when PasarExcel is True. It starts a visible Excel instance through Interop,
    ''' writes the headers to row 1 and each grid row j to sheet row j + 2, then bolds the header
    ''' row and autofits the columns.
    ''' </summary>
    Private Sub imprimir()
        If CB_2.Text = "" Then
            MsgBox("YOU NEED TO CALL A DOCUMENT")
            Exit Sub
        End If
        If PasarExcel = True Then
            ' These counters are Short, so the loops are limited to 32,767; a larger RowCount
            ' cannot be assigned to S.
            Dim S, U, k, j, i As Short
            Dim xlApp As Microsoft.Office.Interop.Excel.Application
            Dim xlBook As Microsoft.Office.Interop.Excel.Workbook

            Cursor.Current = Cursors.WaitCursor
            xlApp = New Microsoft.Office.Interop.Excel.Application
            xlBook = xlApp.Workbooks.Add
            Dim XlHoja As Microsoft.Office.Interop.Excel.Worksheet = xlBook.Worksheets(1)
            Try
                xlApp.Visible = True
                S = DataGridView1.RowCount
                U = DataGridView1.Columns.Count - 1
                With XlHoja
                    ' Selecting and deleting every cell clears the sheet before writing.
                    .Cells.Select()
                    .Cells.Delete()
                    ''''escribir cabecera
                    For i = 0 To U Step 1
                        .Cells(1, i + 1).Value() = DataGridView1.Columns(i).HeaderText
                    Next
                    '''''''escribir data 
                    For j = 0 To S - 1 Step 1
                        For k = 0 To U Step 1
                            .Cells(j + 2, k + 1).value = DataGridView1.Rows(j).Cells(k).Value
                        Next k
                    Next j
                    .Rows("1:1").Font.FontStyle = "Bold"
                    .Rows("1:1").Font.Size = 12
                    .Cells.Columns.AutoFit()
                    .Cells.Select()
                    .Cells.EntireColumn.AutoFit()
                    .Cells(1, 1).Select()
                End With
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor.Current = Cursors.Default
                ' Only the reference is released. Excel stays open and visible so the user can
                ' work with the sheet.
                xlBook = Nothing
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Sets landscape with margins of 100 in each direction, which is one inch since PageSettings
    ''' margins are in hundredths of an inch. The pages themselves are produced by PrintDocument1's
    ''' PrintPage event, which the preview raises.
    ''' </summary>
    Private Sub imprimirnet()
        Try

            Dim ps As New PageSettings()
            ps.Margins.Left = 100
            ps.Margins.Right = 100
            ps.Margins.Top = 100
            ps.Margins.Bottom = 100
            ps.Landscape = True
            PageSetupDialog1.PageSettings = ps
            ' Passing the settings through PageSetupDialog1 keeps that dialog and the document in
            ' step.
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings

            ' If the printer dialog is cancelled, no preview is shown.
            If (PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                PrintPreviewDialog1.Document = PrintDocument1
                PrintPreviewDialog1.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Printing Operation Failed" & vbNewLine + ex.Message)
        End Try
    End Sub

End Class
