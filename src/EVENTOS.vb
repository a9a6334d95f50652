Option Compare Text

Public Class EVENTOS
    ''' <summary>
    ''' titulo holds the window caption saved before a long task writes progress text into Me.Text,
    ''' so error and exit paths can put the caption back.
    ''' </summary>
    Public nameform, titulo As String
    ''' <summary>
    ''' response_Code and document_radian are filled by a double-click on a grid row, changed by the
    ''' combo box, read by sav_Radian before it submits, and emptied by limpiar; an empty value
    ''' makes sav_Radian refuse to submit. descr_Resp is never set in this class.
    ''' </summary>
    Public response_Code, descr_Resp, document_radian As String
    Private Sub PEDIDO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyData holds the key plus its modifiers as one flag value, so adding Keys.Alt matches
        ' only Alt+L. Suppressing the key press keeps the L from reaching the focused control
        ' after the selection is cleared.
        If e.KeyData = Keys.L + Keys.Alt Then
            e.SuppressKeyPress = True
            limpiar()
            Exit Sub
        End If
        If e.KeyData = Keys.Q + Keys.Alt Then
            Me.Close()
            Exit Sub
        End If
    End Sub
    Private Sub EVENTOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid is unbound: rows are inserted later as string arrays by position, so each
        ' column's position follows its Columns.Add order below, not its variable number or
        ' DataPropertyName.
        Dim Column1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column2 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column3 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column4 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column5 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column6 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column7 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column8 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column9 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim Column10 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Column1.DataPropertyName = "PropertyName"
        Column1.Width = 60
        Column1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column1.Name = "colWhateverName"
        Column1.HeaderText = av_400
        Column2.DataPropertyName = "PropertyName1"
        Column2.Width = 100
        Column2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        Column2.HeaderText = av_401
        Column2.Name = "colWhateverName1"
        Column3.DataPropertyName = "PropertyName2"
        Column3.Width = 110
        Column3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column3.HeaderText = av_402
        Column3.Name = "colWhateverName2"
        Column4.DataPropertyName = "PropertyName3"
        Column4.Width = 300
        Column4.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column4.HeaderText = av_403
        Column4.Name = "colWhateverName3"
        Column5.DataPropertyName = "PropertyName4"
        Column5.Width = 150
        Column5.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column5.HeaderText = av_404
        Column5.Name = "colWhateverName4"
        Column6.DataPropertyName = "PropertyName5"
        Column6.Width = 120
        Column6.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        Column6.HeaderText = av_405
        Column6.Name = "colWhateverName5"
        Column7.DataPropertyName = "PropertyName8"
        Column7.Width = 300
        Column7.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column7.HeaderText = av_408
        Column7.Name = "colWhateverName8"
        Column8.DataPropertyName = "PropertyName9"
        Column8.Width = 90
        Column8.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column8.HeaderText = av_409
        Column8.Name = "colWhateverName9"
        Column9.DataPropertyName = "PropertyName10"
        Column9.Width = 90
        Column9.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column9.HeaderText = av_410
        Column9.Name = "colWhateverName10"
        Column10.DataPropertyName = "PropertyName11"
        Column10.Width = 300
        Column10.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column10.HeaderText = av_411
        Column10.Name = "colWhateverName11"
        Dim Column11 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Column11.DataPropertyName = "PropertyName12"
        Column11.Width = 90
        Column11.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column11.HeaderText = av_412
        Column11.Name = "colWhateverName12"
        Dim Column12 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Column12.DataPropertyName = "PropertyName13"
        Column12.Width = 90
        Column12.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column12.HeaderText = av_413
        Column12.Name = "colWhateverName13"
        Dim Column13 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Column13.DataPropertyName = "PropertyName14"
        Column13.Width = 90
        Column13.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column13.HeaderText = av_414
        Column13.Name = "colWhateverName14"
        ' This hidden column ends up at grid index 13 and carries the document value that the
        ' double-click and Enter handlers read back into document_radian.
        Dim Column14 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Column14.DataPropertyName = "PropertyName15"
        Column14.Visible = False
        Column14.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        Column14.HeaderText = "Document0_rad"
        Column14.Name = "colWhateverName15"
        ' Resulting indices: Column7=0, Column1=1, Column2=2, Column3=3, Column6=4, Column13=5,
        ' Column5=6, Column8=7, Column9=8, Column10=9, Column11=10, Column12=11, Column4=12,
        ' Column14=13. Field i of each reader row lands at index i, so reader field 5 becomes
        ' column 5, which the double-click reads as the response code.
        DataGridView1.Columns.Add(Column7)
        DataGridView1.Columns.Add(Column1)
        DataGridView1.Columns.Add(Column2)
        DataGridView1.Columns.Add(Column3)
        DataGridView1.Columns.Add(Column6)
        DataGridView1.Columns.Add(Column13)
        DataGridView1.Columns.Add(Column5)
        DataGridView1.Columns.Add(Column8)
        DataGridView1.Columns.Add(Column9)
        DataGridView1.Columns.Add(Column10)
        DataGridView1.Columns.Add(Column11)
        DataGridView1.Columns.Add(Column12)
        DataGridView1.Columns.Add(Column4)
        DataGridView1.Columns.Add(Column14)
        ' The grid is filled only after all fourteen columns exist, because each inserted row must
        ' supply exactly one value per column.
        generar_evento_consulta()
    End Sub
    Private Sub generar_evento_consulta()
        On Error GoTo error_Renamed
        ' The grid is emptied before querying, so if the procedure returns no rows the grid stays
        ' blank instead of showing stale data.
        DataGridView1.Rows.Clear()
        conexionppal2()
        Sql4.Parameters.Clear()

        Sql2.CommandText = "exec spProcedimiento199 @camp1"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        'Conexión desde donde lo ejecuto
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader
        If recSet2.HasRows Then
            Dim filas As Integer
            Dim cadvalor As String = ""
            DataGridView1.Rows.Clear()
            DataGridView1.DataSource = Nothing
            filas = 0
            Do While recSet2.Read()

                ' Option Compare Text makes this comparison case-insensitive. Code "033" is shown
                ' as readable text, so a row already at that stage no longer shows "033" and falls
                ' into the double-click's fallback branch.
                If recSet2(5) = "033" Then
                    cadvalor = "Título Valor"
                Else
                    cadvalor = recSet2(5)
                End If
                ' Inserting at filas, which counts up from 0, appends each row after the previous
                ' one, so the grid keeps the procedure's row order. FormatNumber with 0 decimals
                ' rounds field 4 to a whole number with digit grouping, e.g. 1234567.6 shows as
                ' 1,234,568.
                DataGridView1.Rows.Insert(filas, New String() {recSet2(0), recSet2(1), recSet2(2), recSet2(3), FormatNumber(recSet2(4), 0), cadvalor, recSet2(6), recSet2(7), recSet2(8), recSet2(9), recSet2(10), recSet2(11), recSet2(12), recSet2(13)})

                filas = filas + 1
            Loop
        End If
        recSet2.Close()
        Sql2.Parameters.Clear()
        datConnection2.Close()
        Exit Sub
' The error path restores the cursor and caption and releases the reader and connection only if
' they are still open, since the failure may have happened before either was opened or after they
' were closed.
error_Renamed:
        Sql2.Parameters.Clear()
        If recSet2.IsClosed = False Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        agregar_zip()
    End Sub
    Private Sub agregar_zip()
        ' The caption is saved before the progress text replaces it, and it is restored on both
        ' the normal and the error exit.
        titulo = Me.Text
        Me.Text = "POS Mobile converting.zip to BASE64..."
        On Error GoTo error_Renamed
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim fileReader As System.IO.StreamReader
            Dim Ruta As String
            Dim Archivo As String
            Dim Archivo_Ruta As String
            ' Opening and closing the file makes an unreadable or locked file raise an error here,
            ' which jumps to the handler before any encoding is tried.
            fileReader = System.IO.File.OpenText(OpenFileDialog1.FileName)
            fileReader.Close()
            Ruta = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
            Archivo = System.IO.Path.GetFileName(OpenFileDialog1.FileName)
            Archivo_Ruta = System.IO.Path.Combine(Ruta, Archivo)
            Dim filename = rutahelp & codempresa & "\Logo.zip"
            Dim data As String = SINC.ConvertFileToBase64(Archivo_Ruta)

            ' An empty Base64 result means nothing to send, so the upload is skipped and only the
            ' caption is restored.
            If data <> "" Then
                ' Mid with start Len(av_40)-7 and length 8 takes the last eight characters; for a
                ' 20-character av_40 it starts at position 13 and returns characters 13 to 20,
                ' sent with a "W_" prefix.
                enviar_zip(data, usuario, "W_" & Mid(av_40, Len(av_40) - 7, 8))
            End If

        End If
        Me.Text = titulo
        Exit Sub
error_Renamed:
        MsgBox("error " & Err.Description)
        Me.Text = titulo
    End Sub
    Private Sub enviar_zip(base64_zip As String, usuario_pos As String, version_app As String)
        On Error GoTo error_Renamed
        Me.Text = "POS Mobile Extrayendo datos del xml..."
        Dim objFact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim url_WebService As String = "http://203.0.113.10/webService_21/WebService_FE_21.asmx"
        Dim proveedor_cargado, factura_cargada, fecha_cargue_factura, mensaje As String
        proveedor_cargado = ""
        factura_cargada = ""
        fecha_cargue_factura = ""
        mensaje = ""
        ' The call returns an array of records; each loop pass overwrites the four locals, so only
        ' the last record's values are used. If the array is empty, all four stay empty and the
        ' success message below shows with blank fields.
        Dim valores() = objFact.funtion_6_fields("extrae_info_attachmentDocument", Swb, url_WebService, codempresa, base64_zip, "SIGNATURE_PASSWORD_PLACEHOLDER", usuario_pos, version_app, "", "http://203.0.113.10/webService_21/")
        For i As Integer = 0 To valores.Length - 1
            proveedor_cargado = valores(i).Camp0.ToString()
            factura_cargada = valores(i).Camp1.ToString()
            fecha_cargue_factura = valores(i).Camp2.ToString()
            mensaje = valores(i).Camp3.ToString()

        Next
        Me.Text = titulo
        ' The outcome is chosen by exact message text, compared case-insensitively under Option
        ' Compare Text. Two known rejection texts arrive in the fourth field, while the
        ' cash-invoice notice arrives in the first field, so that field is shown as the error
        ' text. Any other result counts as success.
        If mensaje = "Esta factura esta realizada a otro cliente" Then
            MessageBox.Show(mensaje, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If mensaje = "Esta factura de este proveedor ya fue cargada" Then
                MessageBox.Show(mensaje, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                If proveedor_cargado = "esta factura es de contado, no necesita radian" Then
                    MessageBox.Show(proveedor_cargado, "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("La factura " & fecha_cargue_factura & " " & factura_cargada & " del proveedor " & proveedor_cargado & " ha sido cargada correctamente ", "POS Mobile", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        End If
        ' Reloading the grid after any outcome lets a newly loaded invoice appear at once.
        generar_evento_consulta()
        Exit Sub
error_Renamed:
        MsgBox("error " & Err.Description)
        Me.Text = titulo
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sav_Radian()
    End Sub
    ''' <summary>
    ''' Reads the whole file into memory and returns its Base64 text; a missing or unreadable file
    ''' raises an exception to the caller.
    ''' </summary>
    Public Function ConvertFileToBase64(fileName As String) As String
        Return Convert.ToBase64String(System.IO.File.ReadAllBytes(fileName))
    End Function
    Private Sub sav_Radian()
        Dim aviso, aviso2 As String
        aviso = "N"
        aviso2 = "N"
        ' aviso and aviso2 start as "N" so that when the check procedure returns no row, neither
        ' warning is shown.
        On Error GoTo error_Renamed
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando Datos correctos para Radian......"
        conexionppal()
        Sql.CommandText = "EXEC [spProcedimiento200] @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            recSet.Read()

            Dim tipo_ambiente As String = recSet(0)
            aviso = recSet(1)
            aviso2 = recSet(2)

        End If
        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' Warnings from the check procedure are only informative: after they are shown, the method
        ' still goes on to the checks below.
        If aviso <> "N" Then
            MessageBox.Show(aviso)
        End If

        If aviso2 <> "N" Then
            MessageBox.Show(aviso2)
        End If
        ' Submission needs a loaded grid and a row chosen by double-click. Both response_Code and
        ' document_radian must be non-empty, and the combo box handler empties response_Code for
        ' any entry other than the two special ones.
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
        Dim item As Integer = CB_51.SelectedIndex
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"
        conexionppal()
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' vbDefaultButton2 makes No the default button, so pressing Enter on the confirmation does
        ' not submit.
        Estilo = vbDefaultButton2 + vbQuestion + vbYesNo
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Me.Text = ".......INSERTING DATA RADIAN......"
            ' The procedure records the event for the selected document with the chosen code and
            ' the combo box text, and returns one row with the new consecutive number and its
            ' prefix. These are passed to radian1 to build and send the document.
            Sql.CommandText = "Exec spProcedimiento201 @camp1, @camp2, @camp4, @camp5, @camp6, @camp7"
            Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = document_radian
            Sql.Parameters.Add("@camp2", SqlDbType.VarChar).Value = codempresa
            Sql.Parameters.Add("@camp4", SqlDbType.VarChar).Value = response_Code
            Sql.Parameters.Add("@camp5", SqlDbType.VarChar).Value = CB_51.Text
            Sql.Parameters.Add("@camp6", SqlDbType.VarChar).Value = "W_" & Mid(av_40, Len(av_40) - 7, 8)
            Sql.Parameters.Add("@camp7", SqlDbType.VarChar).Value = usuario
            Sql.Connection = datConnection
            recSet = Sql.ExecuteReader
            recSet.Read()
            Dim consecutivo_Radian As String = recSet(0).ToString
            Dim prefijo_radian As String = recSet(1).ToString
            Sql.Parameters.Clear()
            recSet.Close()
            mensajefin = aviso20 & consecutivo_Radian.ToString
            radian1(consecutivo_Radian, prefijo_radian)
            Me.Text = titulo
            consecutivo_Radian = consecutivo_Radian + 1

            ' Clearing the selection after a submission forces a new double-click before the next
            ' one, so the same row is not sent twice by accident.
            limpiar()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        ' The grid is reloaded whether the user confirmed or declined, so it shows each document's
        ' current stage.
        generar_evento_consulta()
        Exit Sub
error_Renamed:
        Me.Cursor = Cursors.Default
        Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)


    End Sub
    Private Sub radian1(ByVal consecutivo_ As String, prefix_ As String)
        On Error GoTo error_Renamed
        Me.Text = "Radian Generando xml..."
        Dim objFact As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim url_WebService As String = "http://203.0.113.20/webService_21/WebService3_NE_22.asmx"

        ' The returned text from the XML generation and sending call is shown to the user as is;
        ' its own errors are caught here, so sav_Radian goes on to clear the selection and
        ' refresh.
        MsgBox(objFact.consultar_POS_MOBILE(codempresa, prefix_, consecutivo_, "nada", "nada", "nada", "crea_firma_y _manda", "SIGNATURE_PASSWORD_PLACEHOLDER", Swb, "Radian_1", url_WebService, "tomaURLdelSW", "http://203.0.113.20/webService_21/"))

        Exit Sub
error_Renamed:
        ' This handler also closes the shared reader and connection, which sav_Radian may still
        ' hold when it calls this method.
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        MsgBox("error " & Err.Description)
    End Sub
    Private Sub limpiar()
        document_radian = ""
        response_Code = ""
        ' Setting index 0 also fires CB_51_SelectedIndexChanged, which empties response_Code as
        ' well.
        CB_51.SelectedIndex = 0
    End Sub

    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentCell Is Nothing Then Exit Sub
        ' Column 5 holds the row's current stage code and column 13 the hidden document value, by
        ' the column order set up in the Load handler.
        response_Code = DataGridView1(5, DataGridView1.CurrentCell.RowIndex).Value.ToString

        document_radian = DataGridView1(13, DataGridView1.CurrentCell.RowIndex).Value.ToString
        ' Each stage leads to the next one: "_" to "030", "030" to "032", "032" to "033".
        ' SelectedIndex is set before response_Code because changing the index fires the combo box
        ' handler, which empties response_Code for indices 0 to 3; the next line then writes the
        ' code that is kept.
        If response_Code = "_" Then
            CB_51.SelectedIndex = 1
            response_Code = "030"

        Else
            If response_Code = "030" Then
                CB_51.SelectedIndex = 2
                response_Code = "032"


            Else
                If response_Code = "032" Then
                    CB_51.SelectedIndex = 3
                    response_Code = "033"
                    CB_51.Enabled = True

                Else
                    ' Any other stage, including a row shown as "Título Valor", has no next step
                    ' from a double-click, so the selection is left empty and sav_Radian will
                    ' refuse it.
                    response_Code = ""
                    CB_51.SelectedIndex = 0

                End If
            End If
        End If
    End Sub

    Private Sub CB_51_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_51.SelectedIndexChanged
        ' Only entry 4 ("031") and entry 5 ("_") carry a code of their own. Picking any other
        ' entry by hand empties response_Code, so only a double-click can set codes "030", "032"
        ' or "033".
        If CB_51.SelectedIndex = 4 Then
            response_Code = "031"
        Else
            If CB_51.SelectedIndex = 5 Then
                response_Code = "_"
            Else
                response_Code = ""
            End If
        End If

    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        ' Enter on a selected row passes that row's hidden document value from column 13 to the
        ' REENVIO_RADIAN form before showing it, so that form has the value when it opens.
        If e.KeyCode = Keys.Enter And DataGridView1.SelectedRows.Count > 0 Then
            REENVIO_RADIAN.document_radian = DataGridView1(13, DataGridView1.CurrentCell.RowIndex).Value.ToString
            REENVIO_RADIAN.Show()
            Exit Sub
        End If
    End Sub

End Class
