' Saves or modifies a loan payment entered on the PEDIDO form, and prints documents according to
' the form type. sav_PagoPrestamo validates the visible fields and checks whether the typed
' document number already exists. After the user confirms, it packs the rows of rLbx_2 into one
' delimited string and sends it with the header fields to a stored procedure. Every database step
' here shares the form-level Sql, recSet and datConnection objects. Button10_Click routes printing
' by nameform to BARCODE, DIALOGO1, imp, imp_local or imp_et2; imp_et2 writes a ticket straight to
' a serial printer through PrinterManager. Option Compare Text makes string comparisons in the
' file case-insensitive.
Option Compare Text

#Region "Option e imports"
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.Json
Imports System.Linq
Imports ClosedXML.Excel
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Drawing.Drawing2D
Imports System.Net.Http

#End Region


Partial Public Class PEDIDO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every check before the confirmation exits at the first failure, so the user sees one message
    ''' at a time, and the focus moves to the offending control where there is one.
    ''' </summary>
    Private Sub sav_PagoPrestamo()

        ' Any runtime error, including a CDate failure on TB_4 or a database exception, jumps to
        ' errores, which restores the cursor and title and closes the reader and connection.
        On Error GoTo errores
        ' verduplicado sets the form-level duplicado flag that is tested just below.
        verduplicado()

        'PRIMERO VERIFICA SI EXISTEN ARTICULOS
        If rLbx_2.Items.Count < 1 Then
            MsgBox(av_105, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If duplicado = "SI" Then
            MsgBox(av_106, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Each required-field check applies only while its control is visible, so hidden fields
        ' may stay empty.
        If Lb_15.Text = "" And Lb_15.Visible = True Then
            MsgBox(aviso9 + " " + rLb_15.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If CB_30.Text = "" And CB_30.Visible = True Then
            MsgBox(aviso9 + " " + rLb_30.Text + " " + aviso10, MsgBoxStyle.Critical)
            CB_30.Focus()
            Exit Sub
        End If

        If TB_4.Text = "" And TB_4.Visible = True Then
            MsgBox(aviso9 + " " + rLb_4.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_4.Focus()
            Exit Sub
        End If

        If TB_14.Text = "" And TB_14.Visible = True Then
            MsgBox(aviso9 + " " + rLb_14.Text + " " + aviso10, MsgBoxStyle.Critical)
            TB_14.Focus()
            Exit Sub
        End If

        If Lb_13.Text = "" And Lb_13.Visible = True Then
            MsgBox(aviso9 + " " + rLb_13.Text + " " + aviso10, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' validacionSQL returns True when the text is rejected; TB_10 is trimmed here, as it is
        ' later when sent as @camp6.
        If validacionSQL(Trim(TB_10.Text), av_154) = True Then
            TB_10.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_14.Text, av_154) = True Then
            TB_14.Focus()
            Exit Sub
        End If
        If validacionSQL(TB_1.Text, av_154) = True Then
            TB_1.Focus()
            Exit Sub
        End If
        If validacionSQL(CB_30.Text, av_154) = True Then
            CB_30.Focus()
            Exit Sub
        End If

        ' Rejects payment dates earlier than the fixed cutoff and returns the user to the date box
        ' TB_4.
        If fecha_pago < "2015-01-01" Then
            MsgBox(av_188, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CalvaTo")
            TB_4.Focus()
            Exit Sub
        End If

        ' Lb_13 is overwritten with valtotal after its emptiness check, so the stored procedure
        ' receives valtotal as @camp5, not what the label showed.
        Lb_13.Text = valtotal

        conexionppal()
        ' Looks up TextBox52 as an existing document number for this company; any row found marks
        ' the save as a modification (modific = "SI") rather than a new payment.
        Sql.CommandText = "Select DOCUMENT from [cr_table33] Where DOC_COMP = @camp1 AND COMPANY = @camp2"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = TextBox52.Text
        Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()
        Sql.Parameters.Clear()
        If recSet.HasRows Then
            modific = "SI"
            MsgBox(aviso15, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CalvaTo")

        Else
            modific = "NO"
        End If

        ' When Lb_34 is hidden, the withholding value rte_iva is forced to zero.
        If Lb_34.Visible = False Then
            rte_iva = 0
        End If
        ' The reader must be closed before the next ExecuteReader on the same connection, which
        ' the save branches below reuse.
        recSet.Close()


        ' Pressing Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then

            ' A new document is saved without any permission check; the ElseIf chain applies
            ' permissions and the modificando flag only to existing documents.
            If modific = "NO" Then

                ' Packs each row's SubItems 1 to 4 plus a fixed 0, separated by ¬, and ends each
                ' row with the next row number and ~. Only the first row is preceded by its own
                ' number. Two rows A,10,20,30 and B,5,6,7 give "1~A¬10¬20¬30¬0¬2~B¬5¬6¬7¬0¬3~¤¤2",
                ' where the number after ¤¤ is the row count.
                Dim numItems As Integer = rLbx_2.Items.Count
                For x = 1 To numItems
                    c1 = rLbx_2.Items.Item(x - 1).SubItems(1).Text
                    val1 = rLbx_2.Items.Item(x - 1).SubItems(2).Text
                    val2 = rLbx_2.Items.Item(x - 1).SubItems(3).Text
                    val3 = rLbx_2.Items.Item(x - 1).SubItems(4).Text
                    val4 = 0
                    If x = 1 Then
                        CampFinal = x.ToString + "~" + c1.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + val4.ToString + "¬" + (x + 1).ToString + "~"
                    Else
                        CampFinal = CampFinal + c1.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + val4.ToString + "¬" + (x + 1).ToString + "~"
                    End If

                Next
                CampFinal = CampFinal & "¤¤" + rLbx_2.Items.Count.ToString

                ' The new-payment call passes "0" as @camp8 and an empty literal as the last
                ' argument. The procedure's return value comes back as a single-row result, which
                ' is shown to the user.
                Sql.CommandText = "DECLARE	@return_value int EXEC @return_value = [dbo].[spProcedimiento98] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@campFinal,@camp8,'' SELECT  'Return Value' = @return_value"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                ' @camp3 joins the company code and Lb_15 with an underscore, while @camp4 joins
                ' the company code and CB_30 directly.
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = codempresa + "_" + Lb_15.Text
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_13.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                ' CDate raises an error on text that is not a date, which sends control to
                ' errores; the value is reformatted as yyyy/MM/dd before it is sent.
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Format(CDate(TB_4.Text), "yyyy/MM/dd").ToString
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = CampFinal
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = "0"
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    MsgBox("GRABADO CORRECTAMENTE EL PAGO DEL PRESTAMO: " + recSet.Item(0).ToString, MsgBoxStyle.Information, "CalvaTo")
                Else
                    MsgBox("PAGO DEL PRESTAMO NO SE GRABO", MsgBoxStyle.Critical, "CalvaTo")
                End If
                recSet.Close()
            ElseIf InStr(1, permisos, "33S") = 0 Then
                mensajefin = av_100
            ElseIf modific = "SI" And modificando = "" Then
                mensajefin = av_335
            ElseIf modific = "SI" And modificando = "S" Then
                ' The modification builds the same row string as the new-payment branch, but
                ' passes an empty @camp3, sets @camp8 to "1" and passes the existing document
                ' number as @camp9.
                Dim numItems As Integer = rLbx_2.Items.Count
                For x = 1 To numItems
                    c1 = rLbx_2.Items.Item(x - 1).SubItems(1).Text
                    val1 = rLbx_2.Items.Item(x - 1).SubItems(2).Text
                    val2 = rLbx_2.Items.Item(x - 1).SubItems(3).Text
                    val3 = rLbx_2.Items.Item(x - 1).SubItems(4).Text
                    val4 = 0
                    If x = 1 Then
                        CampFinal = x.ToString + "~" + c1.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + val4.ToString + "¬" + (x + 1).ToString + "~"
                    Else
                        CampFinal = CampFinal + c1.ToString + "¬" + val1.ToString + "¬" + val2.ToString + "¬" + val3.ToString + "¬" + val4.ToString + "¬" + (x + 1).ToString + "~"
                    End If

                Next
                CampFinal = CampFinal & "¤¤" + rLbx_2.Items.Count.ToString

                Sql.CommandText = "DECLARE	@return_value int EXEC @return_value = [dbo].[spProcedimiento98] @camp1,@camp2,@camp3,@camp4,@camp5,@camp6,@camp7,@campFinal,@camp8,@camp9 SELECT  'Return Value' = @return_value"
                Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = usuario
                Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
                Sql.Parameters.Add("@camp3", SqlDbType.VarChar).Value = ""
                Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = codempresa + CB_30.Text
                Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = Lb_13.Text
                Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = Trim(TB_10.Text)
                Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = Format(CDate(TB_4.Text), "yyyy/MM/dd").ToString
                Sql.Parameters.Add("@campFinal", SqlDbType.VarChar).Value = CampFinal
                Sql.Parameters.Add("@camp8", SqlDbType.VarChar).Value = "1"
                Sql.Parameters.Add("@camp9", SqlDbType.VarChar).Value = TextBox52.Text
                Sql.Connection = datConnection
                recSet = Sql.ExecuteReader()
                Sql.Parameters.Clear()
                If recSet.HasRows Then
                    recSet.Read()
                    MsgBox("MODIFICADO CORRECTAMENTE EL PAGO DEL PRESTAMO: " + recSet.Item(0).ToString, MsgBoxStyle.Information, "CalvaTo")
                Else
                    MsgBox("MODIFICACION DEL PAGO DE PRESTAMO NO SE GRABO", MsgBoxStyle.Critical, "CalvaTo")
                End If
                recSet.Close()
            End If
            ' mensajefin is assigned only in the two refusal branches; after a save, the message
            ' shown is whatever mensajefin already held.
            Respuesta = MsgBox(mensajefin, MsgBoxStyle.OkOnly)
            ' The form is cleared and the progress bar, cursor and title are reset after every Yes
            ' answer, whichever branch ran.
            limpiar()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Me.Text = Me.titulo
        End If
        ' This is reached on both Yes and No answers; the connection is closed only if it is still
        ' open.
        If datConnection.State <> ConnectionState.Open Then
            Exit Sub
        End If
        datConnection.Close()
        Exit Sub
' The handler clears parameters so the next command on the shared Sql object does not inherit
' them, then closes whatever is still open before showing the error text.
errores:

        Me.Cursor = Cursors.Default
        Me.Text = Me.titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " + Err.Description)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ayuda()
    End Sub

    ''' <summary>
    ''' Branches are tested in order and the first match wins. For example, a FACTURA with
    ''' hab_Pos_m_fe "S" always goes to DIALOGO1 before CB_31 is examined, and the NC, NDE and
    ''' NUEVO_GASTO names in the last list are reached only when their earlier conditions fail.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        ' The print routines and DIALOGO1 take the typed document number as a whole number.
        If TextBox52.Text <> "" And Not IsNumeric(TextBox52.Text) Then MsgBox(aviso17, MsgBoxStyle.Critical, "CysaRio") : Exit Sub
        If Me.nameform = "COMPRA" And Me.TextBox52.Text <> "" And codempresa = "CR024" Then
            BARCODE.Show()
            Exit Sub
        ElseIf Me.nameform = "FACTURA" And Me.TextBox52.Text <> "" And Me.hab_Pos_m_fe = "S" Then
            mensajefin = ""
            DIALOGO1.tip_doc = "1"
            DIALOGO1.hab_Pos_m_fe = Me.hab_Pos_m_fe
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf Me.nameform = "FACTURA" And Me.TextBox52.Text <> "" Then
            ' CB_31.Text is converted to a number with Val for this comparison, so empty text
            ' counts as 0. Option Compare Text makes the "COM" prefix test
            ' case-insensitive.
            If Val(CB_31.Text) = 0 And Mid(nit_puertocom, 1, 3) <> "COM" Then
                ' This is reached when CB_31 is zero and nit_puertocom does not start with "COM";
                ' ing_solo_local chooses between imp_local and imp.
                If ing_solo_local = "S" Then
                    imp_local()
                Else
                    imp()
                End If

                Exit Sub
            End If
            ' The nameform test is always true inside this branch. imp_et2 therefore runs only
            ' when CB_31 is zero and nit_puertocom starts with "COM", the value imp_et2 passes to
            ' PrinterManager.Connect.
            If Val(CB_31.Text) = 0 And Me.nameform = "FACTURA" Then
                imp_et2()
            Else
                mensajefin = ""
                DIALOGO1.tip_doc = "1"
                DIALOGO1.hab_Pos_m_fe = Me.hab_Pos_m_fe
                DIALOGO1.doc_a_imp = Me.TextBox52.Text
                DIALOGO1.Show()
                Exit Sub
            End If

        ElseIf Me.nameform = "NC" And Me.TextBox52.Text <> "" And Me.rLbx_2.Items.Count > 0 Then
            ' NC and NDE copy column 7 of the first row into CB_39 before opening DIALOGO1; only
            ' tip_doc differs, "3" for NC and "2" for NDE.
            CB_39.Text = Me.rLbx_2.Items(0).SubItems(7).Text
            mensajefin = ""
            DIALOGO1.tip_doc = "3"
            DIALOGO1.hab_Pos_m_fe = Me.hab_Pos_m_fe
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf Me.nameform = "NDE" And Me.TextBox52.Text <> "" And Me.rLbx_2.Items.Count > 0 Then
            CB_39.Text = Me.rLbx_2.Items(0).SubItems(7).Text
            mensajefin = ""
            DIALOGO1.tip_doc = "2"
            DIALOGO1.hab_Pos_m_fe = Me.hab_Pos_m_fe
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf Me.nameform = "NUEVO_GASTO" And Me.TextBox52.Text <> "" And Me.rrLbx_5.Items.Count > 0 Then
            mensajefin = ""
            DIALOGO1.tip_doc = "5"
            DIALOGO1.hab_Pos_m_fe = "S"
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf Me.nameform = "AJUSTE_ANE" And Me.TextBox52.Text <> "" And Me.rrLbx_5.Items.Count > 0 Then
            mensajefin = ""
            DIALOGO1.tip_doc = "6"
            DIALOGO1.hab_Pos_m_fe = "S"
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf Me.nameform = "NUEVO_GASTO" And Me.CB_39.Text <> "" And Me.TextBox52.Text <> "" And Me.rLbx_2.Items.Count > 0 Then
            mensajefin = ""
            DIALOGO1.tip_doc = "7"
            Me.tip_doc = "7"
            DIALOGO1.hab_Pos_m_fe = "S"
            DIALOGO1.doc_a_imp = Me.TextBox52.Text
            DIALOGO1.Show()
            Exit Sub
        ElseIf (Me.nameform = "COBRO" Or Me.nameform = "ANTICIPO_CL" Or Me.nameform = "PEDIDO" Or Me.nameform = "NC" Or Me.nameform = "NDE" Or Me.nameform = "NUEVO_GASTO" Or Me.nameform = "GASTO" Or Me.nameform = "PAGO" Or Me.nameform = "PAGO2" Or Me.nameform = "COMPRA" Or Me.nameform = "O_COMPRA" Or Me.nameform = "TRASLADO" Or Me.nameform = "ND") And Me.TextBox52.Text <> "" Then

            imp()
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Prints an order ticket line by line on the serial port from PrinterManager, with the header
    ''' taken from form controls and the detail rows read from the database.
    ''' </summary>
    Private Sub imp_et2()
        If Me.TextBox52.Text = "" Then
            dctotoprint = consec
        Else
            dctotoprint = Me.TextBox52.Text
        End If

        Try
            ' 1. Nos aseguramos de estar conectados a la impresora
            PrinterManager.Connect(nit_puertocom)

            Dim printerPort = PrinterManager.PrinterPort
            ' A missing or closed port ends the print before anything is sent or any query runs.
            If printerPort Is Nothing OrElse printerPort.IsOpen = False Then
                MsgBox("Printer not connected", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' 2. Reiniciamos la impresora para tener un "estado" limpio
            '    Esto permite que margen izquierdo y centrado no se "acumulen"
            Dim initCommand() As Byte = New Byte() {27, &H40} ' ESC @
            printerPort.Write(initCommand, 0, initCommand.Length)
            printerPort.BaseStream.Flush()
            ' The pause gives the printer time to finish the ESC @ reset before text arrives.
            System.Threading.Thread.Sleep(200)

            ' 3. Enviamos la información
            printerPort.WriteLine("PEDIDO N: " & dctotoprint)
            printerPort.Write(vbCrLf)
            printerPort.WriteLine("FECHA: " & Lb_3.Text)
            printerPort.WriteLine("CLIENTE: " & TB_14.Text)
            printerPort.WriteLine("TOTAL : " & Lb_15.Text)
            printerPort.Write(vbCrLf)
            ' The header matches the row layout below: 36 characters for the product, two spaces,
            ' 6 for the quantity, one space and 9 for the subtotal.
            printerPort.WriteLine("PRODUCTO                             CANTIDAD SUBTOTAL")
            conexionppal()
            ' Joins the order header, its detail rows and the product table for the document
            ' number; columns 0 and 1 feed the quantity and the subtotal.
            Sql.CommandText = "Select B7.VALOR7, B7.VALOR1, A5.DESCR, SUBSTRING(A5.DOCUMENT, 6,10) from cr_table7 A7, cr_table7det B7, cr_table5 A5 WHERE A7.DOC_COMP = @camp1 AND A7.COMPANY = @camp2 AND B7.PTO = A5.DOCUMENT AND A7.DOCUMENT = B7.DOCUMENT"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = dctotoprint.ToString
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            Sql.Parameters.Clear()
            If recSet.HasRows Then
                Do While recSet.Read
                    ' The description gets a leading space, is cut to 36 characters and is padded
                    ' with dots. Column 0 is printed with two decimals, and the subtotal is column
                    ' 0 times column 1 with no decimals. For "ARROZ", 2 and 1500, this gives "
                    ' ARROZ" plus dots, "  2.00" and a 9-wide "3,000" (separators follow the
                    ' current culture).
                    printerPort.WriteLine(Mid(" " & recSet(2), 1, 36).PadRight(36, "."c) + "  " + String.Format("{0:N2}", recSet(0)).PadLeft(6) + " " + String.Format("{0:N0}", recSet(0) * recSet(1)).PadLeft(9))
                Loop
            End If
            recSet.Close()
            ' The connection is closed as soon as the rows are read, before the slower trailer and
            ' port shutdown.
            datConnection.Close()

            ' 4. Salto extra final, para que se vea "abajo"
            printerPort.Write(vbCrLf)
            printerPort.WriteLine("PRESENTAR LA TIRILLA A LA SALIDA")
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            printerPort.Write(vbCrLf)
            ' ESC d 5 is the ESC/POS print-and-feed command, here feeding 5 more lines.
            printerPort.Write(Chr(27) + Chr(100) + Chr(5))

            ' 5. Para evitar repetición, reiniciamos de nuevo
            printerPort.Write(New Byte() {27, &H40}, 0, 2) ' ESC @
            System.Threading.Thread.Sleep(200)
            ' The buffers are discarded and the port is closed and disposed after each ticket, so
            ' the next print must connect again through PrinterManager.
            If Not printerPort Is Nothing Then
                If printerPort.IsOpen Then
                    printerPort.DiscardInBuffer()
                    printerPort.DiscardOutBuffer()
                    printerPort.Close()
                End If

                printerPort.Dispose()
                printerPort = Nothing
            End If

        Catch ex As Exception
            Sql.Parameters.Clear()
            If recSet IsNot Nothing AndAlso recSet.IsClosed = False Then
                recSet.Close()
            End If
            If datConnection.State = ConnectionState.Open Then
                datConnection.Close()
            End If
            If PrinterManager.PrinterPort IsNot Nothing AndAlso PrinterManager.PrinterPort.IsOpen Then
                PrinterManager.PrinterPort.Close()
            End If
            MsgBox("Printing error: " & ex.Message)
        End Try
    End Sub

End Class
