' Prints an order or invoice from the PEDIDO form in one of three ways: as a text receipt sent
' straight to a serial ticket printer, as a PDF that is then mailed, or as a page printed through
' PrintDocument1/PrintDocument2 (a set number of copies, or a preview dialog). Each entry point
' first picks the document number into the shared dctotoprint, from TextBox52 when it has text or
' else from a stored consecutive number. Before each PrintDocument Print, text_pie_fact is set:
' the copy index plus 2 for direct copies, or 5 for the preview. Before showing the preview,
' conectar_vista_previa hooks its toolbar so printing from the preview uses PrintDocument1. Option
' Compare Text makes every string = test here, such as nameform = "FACTURA", case-insensitive.
Option Compare Text
Imports System.IO.Ports
Imports System.Drawing.Printing

Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    Private Sub imp_etiq_56()
        ' With TextBox52 empty the receipt uses the number in consec; otherwise the typed text is
        ' used as it stands, without the CInt conversion the other two methods apply.
        If TextBox52.Text = "" Then
            dctotoprint = consec
        Else
            dctotoprint = TextBox52.Text
        End If
        Try
            ' The port named by nit_puertocom is opened at 9600 baud, 8 data bits, no parity, one
            ' stop bit; Using disposes it even when a write or the query throws.
            Using sp As SerialPort = New SerialPort(nit_puertocom, 9600, Parity.None, 8, StopBits.One)
                sp.Open()
                Dim descr As String
                sp.WriteLine("PEDIDO N: " & dctotoprint)
                sp.WriteLine("FECHA: " & Lb_3.Text)
                sp.WriteLine("CLIENTE: " & TB_14.Text)
                sp.WriteLine("TOTAL : " & Lb_15.Text)
                sp.WriteLine("PRODUCTO                             CANTIDAD SUBTOTAL")
                conexionppal()
                Sql.Parameters.Clear()
                ' Parameters keep the order number and company out of the SQL text; per row,
                ' column 0 is printed as the quantity, column 0 times column 1 as the subtotal,
                ' and column 2 as the description.
                Sql.CommandText = "Select B7.VALOR7, B7.VALOR1, A5.DESCR, SUBSTRING(A5.DOCUMENT, 6,10) from cr_table7 A7, cr_table7det B7, cr_table5 A5 WHERE A7.DOC_COMP = @doc_comp AND A7.COMPANY = @company AND " _
                & "B7.PTO = A5.DOCUMENT AND A7.DOCUMENT = B7.DOCUMENT"
                Sql.Parameters.AddWithValue("@doc_comp", dctotoprint.ToString())
                ' A Nothing codempresa is sent as an empty string, so the @company parameter
                ' always has a value.
                Sql.Parameters.AddWithValue("@company", If(codempresa, ""))
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader
                ' Clearing parameters after ExecuteReader leaves the open reader untouched and the
                ' shared Sql command ready for its next use.
                Sql.Parameters.Clear()
                ' With no matching rows, only the header lines and the closing line are printed,
                ' and the raw bytes and the pause are skipped.
                If recSet.HasRows Then
                    While recSet.Read()
                        ' The description gets a leading space, is cut to 36 characters and padded
                        ' with dots to 36, so "ARROZ" becomes " ARROZ" followed by 30 dots.
                        descr = Mid(" " & recSet(2), 1, 36).PadRight(36, ".")
                        ' Quantity is formatted with two decimals padded to 6, and the subtotal
                        ' with no decimals padded to 9; for example 2 and 1500 give "  2.00" and "
                        ' 3,000" under the current culture's separators. PadLeft never truncates,
                        ' so wider values push the columns right.
                        sp.WriteLine(descr & "  " & String.Format("{0:N2}", recSet(0)).PadLeft(6) & " " & String.Format("{0:N0}", recSet(0) * recSet(1)).PadLeft(9))
                    End While
                    ' Two raw bytes go out after the last item row, followed by a 200 ms pause
                    ' before the connection is closed and the closing line is written.
                    sp.Write(New Byte() {&H1B, &H40}, 0, 2)
                    Threading.Thread.Sleep(200)
                End If
                recSet.Close()
                datConnection.Close()
                sp.WriteLine("PRESENTAR LA TIRILLA A LA SALIDA")
                ' The stream is flushed before both buffers are discarded, so pending output
                ' reaches the port rather than being dropped.
                sp.BaseStream.Flush()
                sp.DiscardInBuffer()
                sp.DiscardOutBuffer()
                sp.Close()
            End Using
        Catch ex As Exception
            ' The shared reader and connection are closed if the failure left them open, so later
            ' queries on them can still run.
            If recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            MsgBox("Printing Operation Failed" & vbCrLf & ex.Message)

        End Try
        Try
            Using sp As SerialPort = New SerialPort(nit_puertocom, 9600, Parity.None, 8, StopBits.One)
                If sp IsNot Nothing Then
                    If sp.IsOpen Then
                        sp.DiscardInBuffer()
                        sp.DiscardOutBuffer()
                        sp.Close()
                    End If
                    sp.Dispose()
                    ' nit_puertocom is reset to Nothing at the end of every label print, whether
                    ' or not the first block failed.
                    nit_puertocom = Nothing
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Sub imp_local()
        DIALOGO1.Close()
        If TextBox52.Text = "" Then
            If nameform = "FACTURA" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = consec
            End If
        Else
            ' CInt runs before any Try, so non-numeric text in TextBox52 throws to the caller.
            dctotoprint = CInt(TextBox52.Text)
        End If
        ' The PDF-and-mail path is taken only when rChB_1 is checked, c3 is not "N", rChB_2 is
        ' unchecked and rChB_1's caption is not "Imprimir Cheque"; any other combination prints on
        ' paper.
        If rChB_1.Checked = True And c3 <> "N" And rChB_2.Checked = False And rChB_1.Text <> "Imprimir Cheque" Then
            Try
                ' The form caption is saved and restored on both the success and the failure path.
                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Print_Pdf()
                enviar_Mail()
                Me.Cursor = Cursors.Default
                Me.Text = titulo
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                If recSet.IsClosed = False Then
                    recSet.Close()
                End If
                If datConnection.State = ConnectionState.Open Then
                    datConnection.Close()
                End If
                MsgBox("error" & vbCrLf & ex.Message)
            End Try
        Else
            Try
                Dim pageSetup As New Printing.PageSettings
                ' Margins are in hundredths of an inch, so 100 on each side is one inch.
                pageSetup.Margins.Left = 100
                pageSetup.Margins.Right = 100
                pageSetup.Margins.Top = 100
                pageSetup.Margins.Bottom = 100
                pageSetup.Landscape = False
                PageSetupDialog1.PageSettings = pageSetup
                Dim c As Integer = 0
                ' A new invoice (TextBox52 empty) prints copias copies on PrintDocument2 with no
                ' dialog; for copias = 2, text_pie_fact is 2 for the first copy and 3 for the
                ' second, and copias = 0 prints nothing.
                If nameform = "FACTURA" And TextBox52.Text = "" Then
                    Do While c <> copias
                        text_pie_fact = c + 2
                        PrintDocument2.Print()
                        c += 1
                    Loop
                ElseIf nameform = "FACTURA" And InStr(1, permisos, "13S") > 0 Then
                    Mensaje = av_139
                    Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                    Título = av_140
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        Do While c <> copias
                            text_pie_fact = c + 2
                            PrintDocument2.Print()
                            c += 1
                        Loop
                    Else
                        text_pie_fact = 5
                        PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
                        ' The preview opens only when the print dialog returns OK, and it uses the
                        ' printer chosen there.
                        If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                            PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                            PrintPreviewDialog1.Document = PrintDocument1
                            ' The hook is made before ShowDialog so the preview's toolbar is wired
                            ' while the dialog is open.
                            conectar_vista_previa()
                            PrintPreviewDialog1.ShowDialog()
                        End If
                    End If
                Else
                    text_pie_fact = 5
                    PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
                    If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                        PrintPreviewDialog1.Document = PrintDocument1
                        conectar_vista_previa()
                        PrintPreviewDialog1.ShowDialog()
                    End If
                End If
            Catch ex As Exception
                ' This path closes recSet3 and datConnection3 on failure, while imp closes recSet
                ' and datConnection.
                If recSet3.IsClosed = False Then
                    recSet3.Close()
                End If
                If datConnection3.State = ConnectionState.Open Then
                    datConnection3.Close()
                End If
                MsgBox("Printing Operation Failed" & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    Public Sub imp()
        DIALOGO1.Close()
        If TextBox52.Text = "" Then
            ' Here invoices, NC and NDE documents take consec_dialo1 when TextBox52 is empty,
            ' while imp_local does this only for FACTURA.
            If nameform = "FACTURA" Or nameform = "NC" Or nameform = "NDE" Then
                dctotoprint = consec_dialo1
            Else
                dctotoprint = consec
            End If
        Else
            dctotoprint = CInt(TextBox52.Text)
        End If
        If rChB_1.Checked = True And c3 <> "N" And rChB_2.Checked = False And rChB_1.Text <> "Imprimir Cheque" Then
            Try
                titulo = Me.Text
                Me.Cursor = Cursors.WaitCursor
                Print_Pdf()
                enviar_Mail()
                Me.Cursor = Cursors.Default
                Me.Text = titulo
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Me.Text = titulo
                If recSet.IsClosed = False Then
                    recSet.Close()
                End If
                If datConnection.State = ConnectionState.Open Then
                    datConnection.Close()
                End If
                MsgBox("error" & vbCrLf & ex.Message)
            End Try
        Else
            Try
                ' For more than 100 items, PrintDocument1 gets a 500 by 3000 custom size (5 by 30
                ' inches), but only if the printer lists a Custom paper kind; the loop only tests
                ' for that kind and stops at the first match.
                If items_factura > 100 Then
                    For Each ps As PaperSize In PrintDocument1.PrinterSettings.PaperSizes
                        If ps.Kind = PaperKind.Custom Then
                            Dim customSize As New PaperSize("Custom", 500, 3000)
                            PrintDocument1.DefaultPageSettings.PaperSize = customSize
                            Exit For
                        End If
                    Next
                Else
                    ' With 100 items or fewer, only the one-inch margins in PageSetupDialog1 are
                    ' set, and PrintDocument1's paper size is left as it is.
                    Dim pageSetup As New Printing.PageSettings
                    pageSetup.Margins.Left = 100
                    pageSetup.Margins.Right = 100
                    pageSetup.Margins.Top = 100
                    pageSetup.Margins.Bottom = 100
                    pageSetup.Landscape = False
                    PageSetupDialog1.PageSettings = pageSetup
                End If
                Dim c As Integer = 0
                If nameform = "FACTURA" And TextBox52.Text = "" Then
                    Do While c <> copias
                        text_pie_fact = c + 2
                        ' Unlike imp_local, direct copies here go through PrintDocument1 instead
                        ' of PrintDocument2.
                        PrintDocument1.Print()
                        c += 1
                    Loop
                ElseIf nameform = "FACTURA" And InStr(1, permisos, "13S") > 0 Then
                    Mensaje = av_139
                    Estilo = MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2
                    Título = av_140
                    Respuesta = MsgBox(Mensaje, Estilo, Título)
                    If Respuesta = vbYes Then
                        Do While c <> copias
                            text_pie_fact = c + 2
                            ' Each copy re-applies the page settings from PageSetupDialog1 and the
                            ' printer from PrintDialog1 before Print, even though PrintDialog1 is
                            ' not shown on this path.
                            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
                            PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                            PrintDocument1.Print()
                            c += 1
                        Loop
                    Else
                        text_pie_fact = 5
                        PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
                        If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                            PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                            PrintPreviewDialog1.Document = PrintDocument1
                            conectar_vista_previa()
                            PrintPreviewDialog1.ShowDialog()
                        End If
                    End If
                Else
                    text_pie_fact = 5
                    PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
                    If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                        PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings
                        PrintPreviewDialog1.Document = PrintDocument1
                        conectar_vista_previa()
                        PrintPreviewDialog1.ShowDialog()
                    End If
                End If
            Catch ex As Exception
                If recSet.IsClosed = False Then
                    recSet.Close()
                End If
                If datConnection.State = ConnectionState.Open Then
                    datConnection.Close()
                End If
                MsgBox("Printing Operation Failed" & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mono's preview keeps its print button on a ToolBar whose click only writes to the console, so
    ''' it is wired to print the document (.NET's preview has no ToolBar).
    ''' </summary>
    Private Sub conectar_vista_previa()
        ' Removing before adding keeps exactly one handler per toolbar, even when a preview is
        ' opened many times.
        For Each barra In PrintPreviewDialog1.Controls.OfType(Of ToolBar)()
            RemoveHandler barra.ButtonClick, AddressOf PrintPreviewDialog1_Imprimir
            AddHandler barra.ButtonClick, AddressOf PrintPreviewDialog1_Imprimir
        Next
    End Sub

    Private Sub PrintPreviewDialog1_Imprimir(sender As Object, e As ToolBarButtonClickEventArgs)
        ' The first button prints the document shown on the printer chosen in PrintDialog1, with a
        ' controller of its own instead of the one the preview left on the document.
        If e.Button Is CType(sender, ToolBar).Buttons(0) Then
            PrintDocument1.PrintController = New StandardPrintController()
            ' Print raises PrintDocument1's printing events again, so the pages are drawn anew
            ' with the current text_pie_fact, which is 5 on the preview paths.
            PrintDocument1.Print()
        End If
    End Sub
End Class
