' Lets the user drill into, filter, mark, export and print the report grid on this form. A
' double-click reads fixed column positions of the current row into DETALLE's fields and reopens
' it. Key combinations on the grid open the column filter, write a text file, change delivery
' marks on order lines through the shared Sql command and datConnection, or freeze rows and
' columns. guardar_excel and pasartxt write files under a folder for each company, and imprimir
' copies the grid into a live Excel workbook. imprimirnet opens a print preview whose pages
' PrintDocument1_PrintPage draws. Because of Option Compare Text, every string comparison here
' ignores case, including the report name checks.
Option Compare Text
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each branch closes DETALLE before filling its fields and showing it again, so an open detail
	''' form is replaced instead of keeping old values. The checks run in order and each match
	''' exits. A CB_2 text equal to av_334 therefore wins over subdetalle, and subdetalle prefixes
	''' win over the receivable and payable reports. Every cell read here must hold a value, because
	''' Value.ToString is called on it.
	''' </summary>
	Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridView1.DoubleClick
		' Nothing happens when no cell is current, for example on an empty grid.
		If DataGridView1.CurrentCell Is Nothing Then Exit Sub
		If CB_2.Text = av_334 Then
            DETALLE.Close()
            DETALLE.nameKardex = av_334
            DETALLE.codigoinv = DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.nameProduct = DataGridView1.Item(5, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.imei_tracking = DataGridView1.Item(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.Show()
            Exit Sub
        End If
        ' Mid(subdetalle, 1, 12) keeps the first 12 characters, so any subdetalle that starts with
        ' KARDEXINVPTO comes here, whatever follows. A double-click on column 10 opens the
        ' KARDEXINVPTOIMEI detail keyed by column 0. A double-click on any other column sends that
        ' cell's own value as the code.
        If Mid(subdetalle, 1, 12) = "KARDEXINVPTO" Then
			If DataGridView1.CurrentCell.ColumnIndex = 10 Then
                DETALLE.Close()
                DETALLE.nameKardex = "KARDEXINVPTOIMEI"
                DETALLE.codigoinv = DataGridView1.Item(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
                DETALLE.nameProduct = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                ' FormatNumber(..., 2) rounds to two decimals with group separators. In a culture
                ' with comma groups, 1234.5 becomes 1,234.50. The cell text must convert to a
                ' number, or FormatNumber throws.
                DETALLE.inv_inicial = FormatNumber(DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                DETALLE.inv_final = FormatNumber(DataGridView1.Item(10, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                DETALLE.cfechaini = TB_3.Text
                DETALLE.cfechafin = TB_4.Text
                DETALLE.Show()
                Exit Sub
			Else
                DETALLE.Close()
                DETALLE.nameKardex = "KARDEXINVPTO"
                DETALLE.codigoinv = DataGridView1.Item(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
                DETALLE.nameProduct = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
                DETALLE.inv_inicial = FormatNumber(DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                DETALLE.inv_final = FormatNumber(DataGridView1.Item(10, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
                DETALLE.cfechaini = TB_3.Text
                DETALLE.cfechafin = TB_4.Text
                DETALLE.Show()
                Exit Sub
            End If
        End If
        ' The clicked cell's value goes to both BancoSelect and codigoinv. The initial and final
        ' amounts come from columns 2 and 12.
        If Mid(subdetalle, 1, 15) = "KARDEXFLUJOCAJA" Then
            DETALLE.Close()
            DETALLE.nameKardex = "KARDEXFLUJOCAJA"
            DETALLE.BancoSelect = DataGridView1.Item(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.codigoinv = DataGridView1.Item(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.nameProduct = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.inv_inicial = FormatNumber(DataGridView1.Item(2, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.inv_final = FormatNumber(DataGridView1.Item(12, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.cfechaini = TB_3.Text
            DETALLE.cfechafin = TB_4.Text
            DETALLE.Show()
            Exit Sub
        End If

        ' Here the choice rests on the report name itself, and a longer name that starts with
        ' either literal also matches. Receivables and payables differ in inv_final: receivables
        ' put column 5 there formatted as a number, payables put column 1 there as plain text.
        ' Both put column 3, formatted as a number, into cfechaini.
        If Mid(CB_2.Text, 1, 16) = "CUENTAS X COBRAR" Then
            DETALLE.Close()
            DETALLE.nameKardex = "CUENTAS X COBRAR"
            DETALLE.codigoinv = DataGridView1.Item(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.nameProduct = DataGridView1.Item(2, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.inv_inicial = FormatNumber(DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.inv_final = FormatNumber(DataGridView1.Item(5, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.cfechaini = FormatNumber(DataGridView1.Item(3, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.Show()
            Exit Sub
        ElseIf Mid(CB_2.Text, 1, 15) = "CUENTAS X PAGAR" Then
            DETALLE.Close()
            DETALLE.nameKardex = "CUENTAS X PAGAR"
            DETALLE.codigoinv = DataGridView1.Item(DataGridView1.CurrentCell.ColumnIndex, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.nameProduct = DataGridView1.Item(2, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.inv_inicial = FormatNumber(DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.inv_final = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
            DETALLE.cfechaini = FormatNumber(DataGridView1.Item(3, DataGridView1.CurrentCell.RowIndex).Value.ToString, 2)
            DETALLE.Show()
        End If
    End Sub

    ''' <summary>
    ''' Alt+W or F2 opens the column filter, and Alt+Y writes the text file. Alt+T and Alt+R need
    ''' grid rows and a permisos string that contains 31S in any case. Each acts only on its own
    ''' report: Alt+T marks the current order's lines as delivered and Alt+R clears that mark. Alt+N
    ''' freezes around the current cell.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyData = (Keys.W Or Keys.Alt) Or e.KeyData = Keys.F2 Then
            filtrarcol()
        ElseIf e.KeyData = (Keys.Y Or Keys.Alt) Then
            pasartxt()
        ElseIf e.KeyData = (Keys.T Or Keys.Alt) And DataGridView1.RowCount > 0 And InStr(1, permisos, "31S", CompareMethod.Text) > 0 Then
            If CB_2.Text = "PEDIDOS PENDIENTES X FACTURAR" Then
                Mensaje = av_130 & DataGridView1.Item(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString & av_131 & DataGridView1.Item(Col_04, DataGridView1.CurrentCell.RowIndex).Value.ToString & av_132 & DataGridView1.Item(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
                ' No is the default button, so pressing Enter at the prompt changes no data.
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = av_129
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    conexionppal()
                    ' The Finally clears the shared command's parameters and closes datConnection
                    ' whether the update succeeds or throws.
                    Try
                    ' CDate parses the Col_03 text with the current culture. Text that is not a
                    ' date throws inside the Try; the Finally still runs, and the error leaves the
                    ' handler without the confirmation message.
                    Dim FECHA1 = CDate(DataGridView1.Item(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    ' Only lines of this company's document whose point and delivery date match
                    ' the row get ENTREGADO = 't', the current server time and the user. The
                    ' subquery on cr_table22 has to yield a single DOCUMENT for the = comparison.
                    Sql.CommandText = "Update [cr_table22det] Set ENTREGADO = 't', [NOW_TERMINATE] = GETDATE(), [USER_TERMINA] = @usuario WHERE DOCUMENT = (Select DOCUMENT From cr_table22 where COMPANY = @empresa AND DOC_COMP = @doccomp) AND PTO = @pto AND FECHA_ENTREGA = @fecha"
                    Sql.Parameters.Clear()
                    ' Only the first two characters of usuario are stored as the finishing user.
                    Sql.Parameters.AddWithValue("@usuario", Mid(usuario, 1, 2))
                    Sql.Parameters.AddWithValue("@empresa", codempresa)
                    Sql.Parameters.AddWithValue("@doccomp", DataGridView1.Item(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    ' The point is the company code followed by the Col_02 text, so company 01
                    ' with point 5 gives 015.
                    Sql.Parameters.AddWithValue("@pto", codempresa & DataGridView1.Item(Col_02, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    ' The date goes as text in year/month/day order with zero-padded parts,
                    ' whatever culture was used to parse it.
                    Sql.Parameters.AddWithValue("@fecha", Format(FECHA1, "yyyy/MM/dd"))
                    Sql.Connection = datConnection
                    ' No rows come back, so the reader is closed straight after the update runs.
                    recSet = Sql.ExecuteReader
                    recSet.Close()
                    Finally
                        Sql.Parameters.Clear()
                        datConnection.Close()
                    End Try
                    MsgBox(av_133)
                    Exit Sub
                End If
            End If
        ElseIf e.KeyData = (Keys.R Or Keys.Alt) And DataGridView1.RowCount > 0 And InStr(1, permisos, "31S", CompareMethod.Text) > 0 Then
            If CB_2.Text = "PEDIDOS INGRESADOS" Then
                Mensaje = av_135 & DataGridView1.Item(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString & av_136 & DataGridView1.Item(Col_04, DataGridView1.CurrentCell.RowIndex).Value.ToString & av_137 & DataGridView1.Item(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString
                Estilo = vbYesNo + vbQuestion + vbDefaultButton2
                Título = av_134
                Respuesta = MsgBox(Mensaje, Estilo, Título)
                If Respuesta = vbYes Then
                    conexionppal()
                    Try
                    Dim FECHA1 = CDate(DataGridView1.Item(Col_03, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    ' Clears ENTREGADO on the same lines that Alt+T marks, but leaves
                    ' NOW_TERMINATE and USER_TERMINA as they were.
                    Sql.CommandText = "Update [cr_table22det] Set ENTREGADO = '' WHERE DOCUMENT = (Select DOCUMENT From cr_table22 where COMPANY = @empresa AND DOC_COMP = @doccomp) AND PTO = @pto AND FECHA_ENTREGA = @fecha"
                    Sql.Parameters.Clear()
                    Sql.Parameters.AddWithValue("@empresa", codempresa)
                    Sql.Parameters.AddWithValue("@doccomp", DataGridView1.Item(Col_01, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    Sql.Parameters.AddWithValue("@pto", codempresa & DataGridView1.Item(Col_02, DataGridView1.CurrentCell.RowIndex).Value.ToString)
                    Sql.Parameters.AddWithValue("@fecha", Format(FECHA1, "yyyy/MM/dd"))
                    Sql.Connection = datConnection
                    recSet = Sql.ExecuteReader
                    recSet.Close()
                    Finally
                        Sql.Parameters.Clear()
                        datConnection.Close()
                    End Try
                    MsgBox(av_138)
                    Exit Sub
                End If
            End If
        ElseIf e.KeyData = (Keys.N Or Keys.Alt) Then
            ' On row 0 or column 0 the matching step is skipped, because no row or column lies
            ' before it.
            If DataGridView1.CurrentCell.RowIndex > 0 Then
                DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex - 1).Frozen = False
            End If
            If DataGridView1.CurrentCell.ColumnIndex > 0 Then
                DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex - 1).Frozen = False
            End If

            ' A frozen grid row keeps the rows above it fixed as well, and a frozen column does
            ' the same for the columns to its left. So after this, everything above and left of
            ' the current cell stays in place while scrolling, tinted AliceBlue.
            If DataGridView1.CurrentCell.RowIndex > 0 Then
                DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex - 1).Frozen = True
                DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex - 1).DefaultCellStyle.BackColor = Color.AliceBlue
            End If
            If DataGridView1.CurrentCell.ColumnIndex > 0 Then
                DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex - 1).Frozen = True
                DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex - 1).DefaultCellStyle.BackColor = Color.AliceBlue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the grid into a DataTable, saves it with ClosedXML as an .xlsx file in the company's
    ''' Excel folder, then opens Explorer on it. Nothing is written while no report is chosen.
    ''' </summary>
    Private Sub guardar_excel()
        If CB_2.Text = "" Then
            MsgBox("YOU NEED TO CALL A DOCUMENT")
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim dt As New DataTable

        For Each column As DataGridViewColumn In DataGridView1.Columns
            ' Each DataTable column takes the grid column's header text and value type.
            ' Columns.Add throws when two headers share the same text.
            dt.Columns.Add(column.HeaderText, column.ValueType)
        Next

        For Each row As DataGridViewRow In DataGridView1.Rows
            dt.Rows.Add()

            For Each cell As DataGridViewCell In row.Cells
                ' Every cell is copied as text; an empty cell is stored as DBNull.
                dt.Rows(dt.Rows.Count - 1)(cell.ColumnIndex) = If(cell.Value Is Nothing OrElse IsDBNull(cell.Value), CObj(DBNull.Value), cell.Value.ToString())
            Next
        Next

        ' The folder is built from codempresa, so each company has its own. CreateDirectory also
        ' creates any missing parent folders.
        Dim folderPath As String = "C:\CalvaTo\" & codempresa & "\Excel\"
        Dim ArchivoExcel As String = ""

        ' Asegurarse de que el directorio exista
        If Not IO.Directory.Exists(folderPath) Then
            IO.Directory.CreateDirectory(folderPath)
        End If

        Try


            'Creamos el libro de trabajo con la data
            Using wb As New ClosedXML.Excel.XLWorkbook()
                ' The worksheet gets the header on row 1 and the data from row 2, one sheet row
                ' per DataTable row.
                wb.Worksheets.Add(dt, "CysaRio")

                ' Only columns A to C get a fill: the header is dark green, then data rows
                ' alternate by c. c=1 paints row 2 GreenYellow, c=2 paints row 3 Yellow, and so on
                ' to the last data row, c+1.
                Dim MaxREGISTRO As Integer = dt.Rows.Count
                wb.Worksheet(1).Cells("A1:C1").Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.DarkGreen
                For c = 1 To MaxREGISTRO Step 1
                    Dim Btnpersonas As String = String.Format("A{0}:C{0}", c + 1)
                    If c Mod 2 <> 0 Then
                        wb.Worksheet(1).Cells(Btnpersonas).Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.GreenYellow
                    Else
                        wb.Worksheet(1).Cells(Btnpersonas).Style.Fill.BackgroundColor = ClosedXML.Excel.XLColor.Yellow
                    End If
                Next

                wb.Worksheet(1).Columns().AdjustToContents()
                ' The name joins av_337, the report name, av_338, the start date text, av_339 and
                ' the end date text. Slashes in the dates become underscores so they are not read
                ' as folder separators.
                ArchivoExcel = av_337 & CB_2.Text & av_338 & Replace(TB_3.Text, "/", "_") & av_339 & Replace(TB_4.Text, "/", "_") & ".xlsx"


                wb.SaveAs(folderPath & ArchivoExcel)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            ' This runs even when saving failed. ArchivoExcel may then be empty, and Explorer
            ' opens with only the folder selected.
            ' Where no file explorer can be started (Mono), the saved file stays where it is.
            Try
                Process.Start("explorer.exe", "/select," & folderPath & ArchivoExcel)
            Catch ex As System.ComponentModel.Win32Exception
            End Try

        End Try
    End Sub


    ''' <summary>
    ''' Does nothing after the report check unless PasarExcel is True. When it is, Excel is started
    ''' through Interop and left visible and open with the grid copied into a new workbook.
    ''' </summary>
    Private Sub imprimir()
        If CB_2.Text = "" Then
            MsgBox("YOU NEED TO CALL A DOCUMENT")
            Exit Sub
        End If

        If PasarExcel = True Then
            Cursor.Current = Cursors.WaitCursor

            ' Creating the Excel application needs Excel installed, and this happens before the
            ' Try.
            Dim xlApp As New Excel.Application
            Dim libro As Excel.Workbook
            Dim hoja As Excel.Worksheet

            'SE LE AGREGA UN LIBRO NUEVO
            libro = xlApp.Workbooks.Add
            hoja = libro.Worksheets.Item(1)
            Try
                'SE ACTIVA VISIBLE CON EL TRUE, SE PUEDE DEJAR SIN ACTIVAR EL OBJETO EXCEL
                xlApp.Visible = True
                Dim x, j As Integer
                Dim registros As Integer = DataGridView1.RowCount
                Dim miHoja As Excel.Worksheet = hoja
                'EN ESTA OPCION SELECCIO Y ELIMINA TODO EL LIBRO DOONDE VA TRABAJAR
                miHoja.Cells.Select()
                miHoja.Cells.Delete()

                Dim totalColumnas As Int16 = DataGridView1.Columns.Count - 1

                For j = 0 To totalColumnas

                    ' Excel cells are 1-based: grid column j goes to sheet column j+1, the header
                    ' to row 1, and grid row x to row x+2, so the first data row lands on row 2.
                    miHoja.Cells(1, j + 1).Value = DataGridView1.Columns(j).HeaderText

                Next
                For x = 0 To registros - 1
                    For j = 0 To totalColumnas
                        ' Raw cell values are copied, not the grid's displayed text, so Excel
                        ' applies its own formatting to them.
                        miHoja.Cells(x + 2, j + 1).value = DataGridView1.Rows(x).Cells(j).Value
                    Next
                Next
                miHoja.Rows("1:1").Font.FontStyle = "Bold"
                miHoja.Rows("1:1").Font.Size = 12
                miHoja.Cells.Columns.AutoFit()
                miHoja.Cells.Select()
                miHoja.Cells.EntireColumn.AutoFit
                miHoja.Cells(1, 1).Select()

                ' This only drops the method's own reference; the workbook stays open in the
                ' visible Excel window for the user.
                miHoja = Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor.Current = Cursors.Default
                libro = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Margins are in hundredths of an inch, so 100 gives one inch on each side, in landscape. The
    ''' settings reach PrintDocument1 through PageSetupDialog1 without the setup dialog being shown.
    ''' The preview only opens after a printer is confirmed.
    ''' </summary>
    Private Sub imprimirnet()
        Try
            Dim pg As PageSettings = New PageSettings
            pg.Margins.Left = 100
            pg.Margins.Right = 100
            pg.Margins.Top = 100
            pg.Margins.Bottom = 100
            pg.Landscape = True
            Me.PageSetupDialog1.PageSettings = pg
            Me.PrintDocument1.DefaultPageSettings = Me.PageSetupDialog1.PageSettings
            If (PrintDialog1.ShowDialog = DialogResult.OK) Then
                PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                PrintPreviewDialog1.Document = PrintDocument1
                ' Mono's preview keeps its print button on a ToolBar whose click only writes to the
                ' console, so it is wired here to print the document (.NET's preview has none).
                For Each barra In PrintPreviewDialog1.Controls.OfType(Of ToolBar)()
                    ' Removing the handler before adding it keeps a single handler on each tool
                    ' bar when imprimirnet runs again with the same dialog, so one click prints
                    ' once.
                    RemoveHandler barra.ButtonClick, AddressOf PrintPreviewDialog1_Imprimir
                    AddHandler barra.ButtonClick, AddressOf PrintPreviewDialog1_Imprimir
                Next
                PrintPreviewDialog1.ShowDialog()
            End If

        Catch ex As Exception
            MsgBox("Printing Operation Failed" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Works only with a loaded dataset and a current cell. FILTRO receives the column's
    ''' DataPropertyName, which is the bound field, while the header text only labels it. Closing
    ''' FILTRO first drops any earlier filter window, and Show(Me) makes this form its owner.
    ''' </summary>
    Private Sub filtrarcol()
        ' Filters the report's rows by the column of the current cell; FILTRO takes the text.
        If ds.Tables.Count = 0 Or DataGridView1.CurrentCell Is Nothing Then Exit Sub
        FILTRO.Close()
        FILTRO.columna = DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).DataPropertyName
        FILTRO.rLb_1.Text = DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).HeaderText
        FILTRO.Show(Me)
    End Sub

    Private Sub pasartxt()
        ' The grid as shown, headers first, goes to a tab-separated text file in the company's
        ' folder, named like the Excel export.
        If CB_2.Text = "" Then
            MsgBox(av_246)
            Exit Sub
        End If
        Dim folderPath As String = "C:\CalvaTo\" & codempresa & "\Texto\"
        ' An existing file with the same name is overwritten, because the StreamWriter is opened
        ' with append set to False.
        If Not IO.Directory.Exists(folderPath) Then IO.Directory.CreateDirectory(folderPath)
        Dim archivo As String = folderPath & av_337 & CB_2.Text & av_338 & Replace(TB_3.Text, "/", "_") & av_339 & Replace(TB_4.Text, "/", "_") & ".txt"
        Using sw As New IO.StreamWriter(archivo, False, System.Text.Encoding.UTF8)
            sw.WriteLine(String.Join(vbTab, DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText)))
            For Each row As DataGridViewRow In DataGridView1.Rows
                ' Each cell is written as its displayed FormattedValue, unlike the Excel export,
                ' which copies Value. A tab inside a value is written as is.
                sw.WriteLine(String.Join(vbTab, row.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.FormattedValue))))
            Next
        End Using
        MsgBox(archivo)
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' The grid as shown: a title line, the column headers on every page, then as many rows as
        ' fit. The Static row and page numbers carry over between the pages of one job and are
        ' reset on its last page, so the preview and the print that follows both start at row 0.
        Static fila As Integer = 0
        Static pagina As Integer = 0
        ' Drawing is in points, a unit every printer's graphics keep (Mono's takes its default unit
        ' as points); the margins, in hundredths of an inch, are converted.
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' Multiplying by 0.72 turns hundredths of an inch into points, at 72 points per inch, so a
        ' 100 margin becomes 72 points.
        Dim margen As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
        Dim fuente As New Font("Arial", 8)
        Dim negrita As New Font("Arial", 8, FontStyle.Bold)
        ' Each line is the font's height plus 3 points of padding.
        Dim alto As Single = fuente.GetHeight(e.Graphics) + 3
        Dim y As Single = margen.Top
        ' Only visible columns are printed, in their on-screen order by DisplayIndex rather than
        ' by Index.
        Dim columnas = DataGridView1.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        ' Column widths are scaled from the grid so that all columns fill the printable width.
        Dim escala As Single = margen.Width / Math.Max(1, columnas.Sum(Function(c) c.Width))
        ' Both formats keep every cell on one line and cut overlong text with an ellipsis.
        Dim derecha As New StringFormat With {.Alignment = StringAlignment.Far, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        Dim izquierda As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        pagina = pagina + 1
        e.Graphics.DrawString(empresa & "   " & CB_2.Text & "   " & TB_3.Text & " - " & TB_4.Text & "   PAG " & pagina, negrita, Brushes.Black, margen.Left, y)
        y = y + alto * 2
        Dim x As Single = margen.Left
        For Each col In columnas
            ' With a printable width of 648 points and visible columns 100 and 200 pixels wide,
            ' escala is 2.16, giving cells 216 and 432 points wide.
            Dim celda As New RectangleF(x, y, col.Width * escala, alto)
            e.Graphics.FillRectangle(Brushes.LightGray, celda)
            e.Graphics.DrawString(col.HeaderText, negrita, Brushes.Black, celda, izquierda)
            x = x + celda.Width
        Next
        y = y + alto
        ' The title uses two line heights and the header one, so a page holds about (height −
        ' 3·alto)/alto rows. With 468 points of height and alto at 12, that is 36 rows.
        Do While fila < DataGridView1.Rows.Count AndAlso y + alto <= margen.Bottom
            x = margen.Left
            For Each col In columnas
                Dim celda As New RectangleF(x, y, col.Width * escala, alto)
                Dim alineacion = col.DefaultCellStyle.Alignment
                ' Cells are looked up by col.Index, so the text stays with its column whatever the
                ' display order.
                e.Graphics.DrawString(Convert.ToString(DataGridView1.Rows(fila).Cells(col.Index).FormattedValue), fuente, Brushes.Black, celda,
                    If(alineacion = DataGridViewContentAlignment.BottomRight Or alineacion = DataGridViewContentAlignment.TopRight Or alineacion = DataGridViewContentAlignment.MiddleRight, derecha, izquierda))
                x = x + celda.Width
            Next
            y = y + alto
            fila = fila + 1
        Loop
        ' When rows remain, PrintPage is raised again and continues from fila on a new page.
        If fila < DataGridView1.Rows.Count Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            fila = 0
            pagina = 0
        End If
    End Sub

    ''' <summary>
    ''' Clicks on any other button of the tool bar pass through without printing.
    ''' </summary>
    Private Sub PrintPreviewDialog1_Imprimir(sender As Object, e As ToolBarButtonClickEventArgs)
        ' The print button of the preview (the first one of its tool bar) prints the document, with a
        ' controller of its own instead of the one the preview left on the document.
        If e.Button Is CType(sender, ToolBar).Buttons(0) Then
            ' StandardPrintController prints without a status dialog. Print raises PrintPage again
            ' from row 0, because the preview's last page reset the counters.
            PrintDocument1.PrintController = New StandardPrintController()
            PrintDocument1.Print()
        End If
    End Sub

End Class
