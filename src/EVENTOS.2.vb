' Lists the current company's pending supplier invoices in a grid, uploads a chosen invoice
' attachment to a web service, and records a chosen event code for a selected invoice. On load the
' form builds the grid columns and fills them through generar_evento_consulta, which runs again
' after every upload and every event submission. Double-clicking a row sets the shared fields
' response_Code and document_radian and moves CB_51 to the next step, and changes to CB_51 can
' overwrite response_Code. sav_Radian needs both fields set and a confirmation from the user,
' stores the event through a stored procedure, and passes the returned pair to radian1 for the
' web-service call. Option Compare Text makes every string = comparison in this form
' case-insensitive, including the event codes and the service messages.
Option Compare Text
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Public Class EVENTOS
    Public nameform As String
    ''' <summary>
    ''' Holds the form title while Me.Text shows a progress message, so each path can put the title
    ''' back afterwards.
    ''' </summary>
    Public titulo As String
    ''' <summary>
    ''' Set by the row double-click and by CB_51, read by sav_Radian, and cleared by limpiar; an
    ''' empty value blocks submission.
    ''' </summary>
    Public response_Code As String
    Public descr_Resp As String
    Public document_radian As String
    ''' <summary>
    ''' The handler matches on KeyData, so only the exact combination counts (Alt+Shift+L does not).
    ''' For Alt+L the key press is suppressed so it never reaches the focused control.
    ''' </summary>
    Private Sub PEDIDO_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = (Keys.L Or Keys.Alt) Then
            e.SuppressKeyPress = True
            limpiar()

        End If
        If e.KeyData = (Keys.Q Or Keys.Alt) Then
            Me.Close()

        End If

    End Sub
    Private Sub EVENTOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim colWhatever As New DataGridViewTextBoxColumn
        Dim colWhatever1 As New DataGridViewTextBoxColumn
        Dim colWhatever2 As New DataGridViewTextBoxColumn
        Dim colWhatever3 As New DataGridViewTextBoxColumn
        Dim colWhatever4 As New DataGridViewTextBoxColumn
        Dim colWhatever5 As New DataGridViewTextBoxColumn
        Dim colWhatever6 As New DataGridViewTextBoxColumn
        Dim colWhatever7 As New DataGridViewTextBoxColumn
        Dim colWhatever8 As New DataGridViewTextBoxColumn
        Dim colWhatever9 As New DataGridViewTextBoxColumn
        Dim colWhatever10 As New DataGridViewTextBoxColumn
        Dim colWhatever11 As New DataGridViewTextBoxColumn
        Dim colWhatever12 As New DataGridViewTextBoxColumn
        Dim colWhatever13 As New DataGridViewTextBoxColumn
        Dim colWhatever14 As New DataGridViewTextBoxColumn
        ' The column order in the grid comes from the Add calls below, not from these variable
        ' numbers.
        colWhatever.DataPropertyName = "PropertyName"
        colWhatever.Width = 60
        colWhatever.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever.Name = "colWhateverName"
        colWhatever.HeaderText = av_400 'proveedor

        colWhatever1.DataPropertyName = "PropertyName1"
        colWhatever1.Width = 100
        colWhatever1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        colWhatever1.HeaderText = av_401
        colWhatever1.Name = "colWhateverName1"

        colWhatever2.DataPropertyName = "PropertyName2"
        colWhatever2.Width = 110
        colWhatever2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever2.HeaderText = av_402
        colWhatever2.Name = "colWhateverName2"

        colWhatever3.DataPropertyName = "PropertyName3"
        colWhatever3.Width = 300
        colWhatever3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever3.HeaderText = av_403
        colWhatever3.Name = "colWhateverName3"

        colWhatever4.DataPropertyName = "PropertyName4"
        colWhatever4.Width = 150
        colWhatever4.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever4.HeaderText = av_404
        colWhatever4.Name = "colWhateverName4"

        colWhatever5.DataPropertyName = "PropertyName5"
        colWhatever5.Width = 120
        colWhatever5.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        colWhatever5.HeaderText = av_405
        colWhatever5.Name = "colWhateverName5"
        colWhatever8.DataPropertyName = "PropertyName8"
        colWhatever8.Width = 300
        colWhatever8.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever8.HeaderText = av_408
        colWhatever8.Name = "colWhateverName8"
        colWhatever9.DataPropertyName = "PropertyName9"
        colWhatever9.Width = 90
        colWhatever9.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever9.HeaderText = av_409
        colWhatever9.Name = "colWhateverName9"

        colWhatever11.DataPropertyName = "PropertyName11"
        colWhatever11.Width = 300
        colWhatever11.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever11.HeaderText = av_411
        colWhatever11.Name = "colWhateverName11"
        colWhatever10.DataPropertyName = "PropertyName10"
        colWhatever10.Width = 90
        colWhatever10.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever10.HeaderText = av_410
        colWhatever10.Name = "colWhateverName10"

        colWhatever12.DataPropertyName = "PropertyName12"
        colWhatever12.Width = 90
        colWhatever12.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever12.HeaderText = av_412
        colWhatever12.Name = "colWhateverName12"
        colWhatever13.DataPropertyName = "PropertyName13"
        colWhatever13.Width = 90
        colWhatever13.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever13.HeaderText = av_413
        colWhatever13.Name = "colWhateverName13"
        colWhatever14.DataPropertyName = "PropertyName14"
        colWhatever14.Width = 90
        colWhatever14.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever14.HeaderText = av_414
        colWhatever14.Name = "colWhateverName14"
        Dim colWhatever15 As New DataGridViewTextBoxColumn
        colWhatever15.DataPropertyName = "PropertyName15"
        ' A zero-width column holds the document id, which the double-click and Enter handlers
        ' read as cell index 13.
        colWhatever15.Width = 0
        colWhatever15.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever15.HeaderText = "Document0_rad"
        colWhatever15.Name = "colWhateverName15"

        ' The order of these Add calls sets the column indexes: index 5 is colWhatever14 (the
        ' event code) and index 13 is colWhatever15. Rows are inserted as plain string arrays, so
        ' reader item n lands in grid column n. Reordering the calls would change what the
        ' handlers read at 5 and 13.
        DataGridView1.Columns.Add(colWhatever8)
        DataGridView1.Columns.Add(colWhatever)
        DataGridView1.Columns.Add(colWhatever1)
        DataGridView1.Columns.Add(colWhatever2)
        DataGridView1.Columns.Add(colWhatever5)
        DataGridView1.Columns.Add(colWhatever14)
        DataGridView1.Columns.Add(colWhatever4)
        DataGridView1.Columns.Add(colWhatever9)
        DataGridView1.Columns.Add(colWhatever10)
        DataGridView1.Columns.Add(colWhatever11)
        DataGridView1.Columns.Add(colWhatever12)
        DataGridView1.Columns.Add(colWhatever13)
        DataGridView1.Columns.Add(colWhatever3)
        DataGridView1.Columns.Add(colWhatever15)
        ' The grid is filled only after every column exists, because each inserted row must supply
        ' one value per column.
        generar_evento_consulta()
    End Sub
    ''' <summary>
    ''' Runs spProcedimiento199 for codempresa on the second connection and adds one grid row per
    ''' record, in reader order. The reader and the connection are closed on both the normal path
    ''' and the error path.
    ''' </summary>
    Private Sub generar_evento_consulta()
        On Error GoTo Err_cmd
        Dim i As Integer
        Dim tipo As String
        ' The grid is unbound first, because a DataGridView rejects Rows.Clear and Rows.Insert
        ' while it is data-bound.
        DataGridView1.DataSource = Nothing
        DataGridView1.Rows.Clear()
        Call conexionppal2()
        Sql4.Parameters.Clear()
        Sql2.CommandText = "exec spProcedimiento199 @camp1"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader

        ' *** Si recibimos, guardamos el resultado y salimos

        If recSet2.HasRows = True Then
            DataGridView1.DataSource = ""
            DataGridView1.DataSource = Nothing
            i = 0
            tipo = ""
            Do While recSet2.Read = True
                ' Code "033" is shown as the text "Título Valor". Because the double-click handler
                ' reads this cell back, such a row matches no step and clears the selection.
                If recSet2.Item(5) = "033" Then
                    tipo = "Título Valor"
                Else
                    tipo = recSet2.Item(5)
                End If
                ' Item(4) goes through FormatNumber with zero decimals, so 1234.6 appears as 1235
                ' with the regional group separator. Since i counts the rows already added, each
                ' insert goes at the end.
                DataGridView1.Rows.Insert(i, New String() {recSet2.Item(0), recSet2.Item(1), recSet2.Item(2), recSet2.Item(3), FormatNumber(recSet2.Item(4), 0, , , ), tipo, recSet2.Item(6), recSet2.Item(7), recSet2.Item(8), recSet2.Item(9), recSet2.Item(10), recSet2.Item(11), recSet2.Item(12), recSet2.Item(13)})
                i = i + 1
            Loop
        End If

        recSet2.Close()
        Sql2.Parameters.Clear()
        datConnection2.Close()

        Exit Sub
' Releases the reader and the connection, then restores the cursor and the title before reporting
' the error text.
Err_cmd:

        Sql2.Parameters.Clear()
        If Not recSet2.IsClosed Then
            recSet2.Close()
        End If
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        'archivo zip
        agregar_zip()
    End Sub
    ''' <summary>
    ''' Lets the user pick a file, base64-encodes it with SINC.ConvertFileToBase64 rather than this
    ''' form's own function, and sends it with the user and a "W_" tag. If the dialog is cancelled,
    ''' the title is restored and nothing is sent.
    ''' </summary>
    Private Sub agregar_zip()
        titulo = Me.Text
        Me.Text = "POS Mobile converting.zip to BASE64..."
        Dim sr As System.IO.StreamReader = Nothing
        On Error GoTo Err_Exec
        ' The reader opened on the chosen file is closed on both the success path and the error
        ' path.
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            sr = New System.IO.StreamReader(OpenFileDialog1.FileName)
            Dim strContents As String
            Dim directorio As String = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
            Dim filename As String = System.IO.Path.GetFileName(OpenFileDialog1.FileName)
            Dim pathorigen As String
            pathorigen = directorio & "\" & filename

            strContents = rutahelp & codempresa & "\Logo.zip"

            Dim datazip64 As String
            datazip64 = SINC.ConvertFileToBase64(pathorigen)


            ' An empty result skips the upload, so a zero-byte file, whose base64 text is empty,
            ' is never sent.
            If datazip64 <> "" Then
                ' Mid(av_40, Len(av_40) - 7, 8) takes the last eight characters: for a
                ' 12-character av_40 it starts at 5 and returns characters 5 to 12. If av_40 is
                ' shorter than eight characters, the start falls below 1, Mid raises an error, and
                ' control goes to Err_Exec.
                enviar_zip(datazip64, usuario, "W_" & Mid(av_40, Len(av_40) - 7, 8))
            End If
            sr.Close()
            Me.Text = titulo
        Else
            Me.Text = titulo
            Exit Sub
        End If

Salir:

        Exit Sub

Err_Exec:
        If sr IsNot Nothing Then sr.Close()
        MsgBox("error " & Err.Description)
        Me.Text = titulo
    End Sub

    ''' <summary>
    ''' Sends the base64 attachment to the web-service operation "extrae_info_attachmentDocument"
    ''' and reports the issuer, prefix and consecutive number that come back.
    ''' </summary>
    Private Sub enviar_zip(ByVal base64_zip As String, ByVal usuario_pos As String, version_app As String)
        On Error GoTo Err_Exec
        Me.Text = "POS Mobile Extrayendo datos del xml..."
        Dim GeneraXmlData As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim url_ As String = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        Dim nit_emisor_out As String = ""
        Dim prefix_out As String = ""
        Dim consecutivo_out As String = ""
        Dim msg_out As String = ""
        Dim data_fields() As Object = GeneraXmlData.funtion_6_fields("extrae_info_attachmentDocument", Swb, url_, codempresa, base64_zip, "YOUR_SERVICE_KEY", usuario_pos, version_app, "", "http://203.0.113.10/webService_21/")
        Dim n As Integer
        ' Each pass overwrites the four values, so only the last element counts. An empty array
        ' leaves them all "", which falls through to the success message with blank parts.
        For n = 0 To data_fields.Length - 1
            nit_emisor_out = data_fields(n).Camp0.ToString()
            prefix_out = data_fields(n).Camp1.ToString()
            consecutivo_out = data_fields(n).Camp2.ToString()
            msg_out = data_fields(n).Camp3.ToString()
        Next

        Me.Text = titulo
        ' The checks run in order: invoice made to another customer, invoice already loaded, then
        ' a cash-sale note that arrives in the issuer field. Anything else is treated as a
        ' successful load.
        If msg_out = "Esta factura esta realizada a otro cliente" Then
            MessageBox.Show(msg_out, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If msg_out = "Esta factura de este proveedor ya fue cargada" Then
                MessageBox.Show(msg_out, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                If nit_emisor_out = "esta factura es de contado, no necesita radian" Then
                    MessageBox.Show(nit_emisor_out, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("La factura " & consecutivo_out & " " & prefix_out & " del proveedor " & nit_emisor_out & " ha sido cargada correctamente ", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
        End If
        ' Reloads the grid so it shows whatever the list procedure now returns after the upload.
        generar_evento_consulta()
Salir:

        Exit Sub

Err_Exec:
        MsgBox("error " & Err.Description)
        Me.Text = titulo
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sav_Radian()
    End Sub
    ''' <summary>
    ''' Reads the whole file into memory before encoding it. agregar_zip calls the SINC version
    ''' instead of this one.
    ''' </summary>
    Public Function ConvertFileToBase64(ByVal fileName As String) As String
        Return Convert.ToBase64String(System.IO.File.ReadAllBytes(fileName))
    End Function
    ''' <summary>
    ''' Shows any warnings from spProcedimiento200, checks that a row has been prepared, asks the
    ''' user to confirm, stores the event through spProcedimiento201, and then calls radian1 with
    ''' the pair that the procedure returns.
    ''' </summary>
    Private Sub sav_Radian()

        Dim av_dato, av_dato1, av_dato2 As String
        ' With the "N" defaults, no warnings appear when spProcedimiento200 returns no row. Any
        ' other value is shown, but it does not stop the submission.
        av_dato1 = "N" : av_dato2 = "N"
        On Error GoTo Err_Exec

        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando Datos correctos para Radian......"
        Call conexionppal()
        Sql.CommandText = "EXEC [spProcedimiento200] @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows = True Then
            recSet.Read()
            av_dato = recSet.Item(0)
            av_dato1 = recSet.Item(1) 'fecha vencida de certificado
            av_dato2 = recSet.Item(2) 'dias de vencimiento
        End If
        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        If av_dato1 <> "N" Then
            MessageBox.Show(av_dato1)
        End If
        If av_dato2 <> "N" Then
            MessageBox.Show(av_dato2)
        End If

        ' The guards run in order: an empty grid, then no event code, then no document id. The
        ' last two are set only by double-clicking a row.
        If DataGridView1.Rows.Count < 1 Then
            MsgBox(av_105, vbCritical)
            Exit Sub
        End If
        If response_Code = "" Then
            MsgBox("Debe seleccionar la factura pendiente a enviar RADIAN con doble clic", vbCritical)
            Exit Sub
        End If
        If document_radian = "" Then
            MsgBox("Debe seleccionar la factura pendiente a enviar RADIAN con doble clic", vbCritical)
            Exit Sub
        End If

        ' Every index jumps to Salir, so the CB_51 selection does not gate submission here; its
        ' text is sent as @camp5.
        Select Case CB_51.SelectedIndex
            Case Else
                GoTo Salir
        End Select
Salir:
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        ' The connection is reopened because it was closed after the warning query.
        Call conexionppal()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        ' No is the default button, so pressing Enter cancels the submission.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 'Boton YES As No, icono pregunta, boton por defecto el No
        Mensaje = aviso14
        Título = aviso13

        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......INSERTING DATA RADIAN......"

            ' The parameter names must match the names in this command text. The procedure returns
            ' the two values read below in its first row.
            Sql.CommandText = "Exec spProcedimiento201 @camp1, @camp2, @camp4, @camp5, @camp6, @camp7"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = document_radian
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = response_Code
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_51.Text
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            ' Read's result is not checked. If no row comes back, accessing Item raises an error
            ' that is handled at Err_Exec.
            recSet.Read()
            Dim docprefix, consecutivo_T As String
            docprefix = recSet.Item(0).ToString
            consecutivo_T = recSet.Item(1).ToString
            Sql.Parameters.Clear()
            recSet.Close()
            mensajefin = aviso20 & docprefix.ToString
            ' radian1 receives the values by position: docprefix becomes its consecutivo_ and
            ' consecutivo_T becomes its prefix_.
            radian1(docprefix, consecutivo_T)
            Me.Text = titulo
            docprefix = docprefix + 1
            ' Clears the selection so that another submission needs a new double-click.
            limpiar()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        ' The connection is closed whether or not the user confirmed, and then the grid is
        ' reloaded.
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        generar_evento_consulta()
        Exit Sub

' Restores the UI, clears the shared parameters, and closes any reader and connection still open,
' so that the next query starts with empty parameters.
Err_Exec:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)


    End Sub
    ''' <summary>
    ''' Calls the service's consultar_POS_MOBILE with the mode "crea_firma_y _manda" and shows the
    ''' string it returns. The error path cleans up the shared command, reader and connection used
    ''' by sav_Radian.
    ''' </summary>
    Private Sub radian1(ByVal consecutivo_ As String, ByVal prefix_ As String)
        On Error GoTo Err_Exec
        Me.Text = "Radian Generando xml..."
        Dim GeneraXmlData As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim url_ As String = "http://203.0.113.11/webService_21/WebService3_NE_22.asmx"


        MsgBox(GeneraXmlData.consultar_POS_MOBILE(codempresa, prefix_, consecutivo_, "nada", "nada", "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Radian_1", url_, "tomaURLdelSW", "http://203.0.113.11/webService_21/"))

        Exit Sub
Salir:

        Exit Sub

Err_Exec:
        Sql.Parameters.Clear()
        If Not recSet.IsClosed Then
            recSet.Close()
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()

        MsgBox("error " & Err.Description)
    End Sub


    ''' <summary>
    ''' Resets the shared selection. Setting SelectedIndex to 0 also fires the CB_51 handler when
    ''' the index changes, and that handler clears response_Code as well.
    ''' </summary>
    Private Sub limpiar()
        document_radian = ""
        response_Code = ""
        CB_51.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Moves through a sequence of event codes based on the clicked row's current code: "_" becomes
    ''' "030", "030" becomes "032", and "032" becomes "033" and enables CB_51. Cell 5 holds the code
    ''' and cell 13 holds the document id.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentCell Is Nothing Then Exit Sub
        response_Code = DataGridView1(5, DataGridView1.CurrentCell.RowIndex).Value.ToString
        document_radian = DataGridView1(13, DataGridView1.CurrentCell.RowIndex).Value.ToString

        If response_Code = "_" Then
            ' SelectedIndex is set before response_Code because the SelectedIndexChanged handler
            ' clears response_Code for indexes 1 to 3. Doing it the other way round would leave
            ' the code empty, and sav_Radian would refuse to submit.
            CB_51.SelectedIndex = 1
            response_Code = "030"
            Exit Sub
        End If
        If response_Code = "030" Then
            CB_51.SelectedIndex = 2
            response_Code = "032"
            Exit Sub
        End If
        If response_Code = "032" Then
            CB_51.SelectedIndex = 3
            response_Code = "033"
            CB_51.Enabled = True
            Exit Sub
        End If
        ' Any other value, including "Título Valor" or an empty cell, clears the code and the
        ' combo. document_radian stays set, but the empty code still blocks submission.
        response_Code = ""
        CB_51.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Only index 4, which gives "031", and index 5, which gives "_", produce a code. Picking any
    ''' other index by hand leaves nothing to send until a row is double-clicked.
    ''' </summary>
    Private Sub CB_51_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_51.SelectedIndexChanged
        If CB_51.SelectedIndex = 4 Then
            response_Code = "031"
            Exit Sub
        End If
        If CB_51.SelectedIndex = 5 Then
            response_Code = "_"
            Exit Sub
        End If
        response_Code = ""

    End Sub
    ''' <summary>
    ''' Enter on a selected row opens the REENVIO_RADIAN default instance with the column-13
    ''' document id of the current cell's row.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyCode = Keys.Return And DataGridView1.SelectedRows.Count > 0 Then
            REENVIO_RADIAN.document_radian = DataGridView1(13, DataGridView1.CurrentCell.RowIndex).Value.ToString
            REENVIO_RADIAN.Show()
        End If

    End Sub
End Class
