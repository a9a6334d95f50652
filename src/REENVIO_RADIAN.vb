' Lists the documents returned for the company code and document_radian in a grid, and resends one
' of them. Load builds the columns and fills the grid through spProcedimiento207. A double-click
' copies the row's prefix, consecutive, state and response code into the public fields. Button1
' then runs the spProcedimiento200 check, validates that selection, asks for confirmation and
' hands the prefix and consecutive to GeneraXmlData. It then clears the selection and reloads the
' grid. The double-click has to come before the button, since sav_Radian refuses to send while
' response_Code is empty.
Option Compare Text
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Public Class REENVIO_RADIAN
    ''' <summary>
    ''' document_radian is read by the query at Load and checked again before sending; response_Code
    ''' is set by the double-click and reset by limpiar.
    ''' </summary>
    Public nameform, titulo, response_Code, descr_Resp, document_radian As String
    ''' <summary>
    ''' Filled from the double-clicked row and read by sav_Radian.
    ''' </summary>
    Public prefix_1, consec_radian, estado_radian As String
    ''' <summary>
    ''' Builds nine text columns and then fills them.
    ''' </summary>
    Private Sub REENVIO_RADIAN_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim colWhatever As New DataGridViewTextBoxColumn()
        Dim colWhatever1 As New DataGridViewTextBoxColumn()
        Dim colWhatever2 As New DataGridViewTextBoxColumn()
        Dim colWhatever3 As New DataGridViewTextBoxColumn()
        Dim colWhatever4 As New DataGridViewTextBoxColumn()
        Dim colWhatever5 As New DataGridViewTextBoxColumn()
        Dim colWhatever6 As New DataGridViewTextBoxColumn()
        Dim colWhatever7 As New DataGridViewTextBoxColumn
        Dim colWhatever8 As New DataGridViewTextBoxColumn
        ' The grid is filled with Rows.Insert while DataSource is Nothing, so these property names
        ' bind no data; only column position matters.
        colWhatever.DataPropertyName = "PropertyName"
        colWhatever.Width = 60
        colWhatever.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever.Name = "colWhateverName"
        colWhatever.HeaderText = av_400
        colWhatever1.DataPropertyName = "PropertyName1"
        colWhatever1.Width = 100
        colWhatever1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        colWhatever1.HeaderText = av_401
        colWhatever1.Name = "colWhateverName1"

        colWhatever2.DataPropertyName = "PropertyName2"
        colWhatever2.Width = 110
        colWhatever2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever2.HeaderText = av_416
        colWhatever2.Name = "colWhateverName2"
        colWhatever3.DataPropertyName = "PropertyName3"
        colWhatever3.Width = 500
        colWhatever3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever3.HeaderText = av_417
        colWhatever3.Name = "colWhateverName3"
        colWhatever4.DataPropertyName = "PropertyName4"
        colWhatever4.Width = 100
        colWhatever4.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever4.HeaderText = av_414
        colWhatever4.Name = "colWhateverName4"
        colWhatever5.DataPropertyName = "PropertyName5"
        colWhatever5.Width = 200
        colWhatever5.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        colWhatever5.HeaderText = av_418
        colWhatever5.Name = "colWhateverName5"
        colWhatever7.DataPropertyName = "PropertyName8"
        colWhatever7.Width = 60
        colWhatever7.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever7.HeaderText = av_419
        colWhatever7.Name = "colWhateverName8"
        colWhatever8.DataPropertyName = "PropertyName9"
        colWhatever8.Width = 300
        colWhatever8.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever8.HeaderText = av_420
        colWhatever8.Name = "colWhateverName9"
        colWhatever6.DataPropertyName = "PropertyName10"
        colWhatever6.Width = 200
        colWhatever6.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        colWhatever6.HeaderText = av_421
        colWhatever6.Name = "colWhateverName10"
        DataGridView1.Columns.Add(colWhatever)
        DataGridView1.Columns.Add(colWhatever1)
        DataGridView1.Columns.Add(colWhatever2)
        DataGridView1.Columns.Add(colWhatever3)
        DataGridView1.Columns.Add(colWhatever4)
        DataGridView1.Columns.Add(colWhatever5)
        ' colWhatever7 and colWhatever8 are added before colWhatever6, so grid index 6 is
        ' colWhatever7, which the double-click reads as the response code.
        DataGridView1.Columns.Add(colWhatever7)
        DataGridView1.Columns.Add(colWhatever8)
        DataGridView1.Columns.Add(colWhatever6)

        generar_evento_consulta()
    End Sub
    ''' <summary>
    ''' Uses the second connection set (Sql2, recSet2, datConnection2), kept apart from the Sql,
    ''' recSet and datConnection used by sav_Radian.
    ''' </summary>
    Private Sub generar_evento_consulta()
        On Error GoTo err_

        ' The grid is cleared, then filled row by row.
        DataGridView1.Rows.Clear()
        conexionppal2()
        Dim row_num As Integer
        Dim tipo_doc As String
        Sql4.Parameters.Clear()

        ' Filters by company code and the document held in document_radian.
        Sql2.CommandText = "exec spProcedimiento207 @camp1, @camp2"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql2.Parameters.Add("@camp2", SqlDbType.VarChar).Value = document_radian
        Sql2.Connection = datConnection2


        recSet2 = Sql2.ExecuteReader
        ' With no rows the grid stays empty, because it was already cleared above.
        If recSet2.HasRows Then
            DataGridView1.Rows.Clear()
            DataGridView1.DataSource = Nothing
            Do While recSet2.Read
                row_num = DataGridView1.Rows.Count
                ' Under Option Compare Text, reader field 5 equal to "033" is shown as "Título
                ' Valor"; any other value is shown as it comes.
                If recSet2(5) = "033" Then
                    tipo_doc = "Título Valor"
                Else
                    tipo_doc = recSet2(5)
                End If
                ' Inserting at the current row count appends, and the nine values fill grid
                ' columns 0 to 8 in reader order.
                DataGridView1.Rows.Insert(row_num, recSet2(0), recSet2(1), recSet2(2), recSet2(3), recSet2(4), tipo_doc,
                    recSet2(6), recSet2(7), recSet2(8))
                row_num = row_num + 1
            Loop
        End If
        recSet2.Close()
        Sql2.Parameters.Clear()
        datConnection2.Close()
        Exit Sub
' Clears the parameters, closes the reader and connection if still open, restores the cursor and
' title, and reports the error.
err_:
        Sql2.Parameters.Clear()
        If recSet2.IsClosed = False Then recSet2.Close()
        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If
        Me.Cursor = Cursors.Default : Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

    ''' <summary>
    ''' Ignores the double-click when no cell is current; otherwise reads grid columns 6, 1, 0 and 4
    ''' of that row.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick
        If DataGridView1.CurrentCell Is Nothing Then Exit Sub
        response_Code = DataGridView1.Item(6, DataGridView1.CurrentCell.RowIndex).Value.ToString
        consec_radian = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
        prefix_1 = DataGridView1.Item(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
        estado_radian = DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString
        ' Maps codes "030", "032" and "033" to combo items 1 to 3. Any other code empties
        ' response_Code, so sav_Radian will refuse to send that row.
        If response_Code = "030" Then
            CB_51.SelectedIndex = 1
        ElseIf response_Code = "032" Then
            CB_51.SelectedIndex = 2
        ElseIf response_Code = "033" Then
            CB_51.SelectedIndex = 3
        Else
            response_Code = ""
            CB_51.SelectedIndex = 0
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        sav_Radian()
    End Sub
    Private Sub sav_Radian()
        ' Both default to "N", so a check that returns no rows shows no messages.
        Dim consistencias, consistencias2 As String
        consistencias = "N" : consistencias2 = "N"
        On Error GoTo err_
        titulo = Text : Me.Cursor = Cursors.WaitCursor : Me.Text = ".......Verificando Datos correctos para Radian......"

        conexionppal()
        Dim row_num As Integer
        Dim nit_act As String
        True_conection = True
        Sql.Parameters.Clear()
        Sql.CommandText = "EXEC [spProcedimiento200] @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        ' Reads only the first row; its columns 1 and 2 are the two check messages.
        recSet = Sql.ExecuteReader
        If recSet.HasRows Then
            recSet.Read()

            nit_act = recSet.Item(0)
            consistencias = recSet.Item(1)
            consistencias2 = recSet.Item(2)
        End If
        recSet.Close()
        Sql.Parameters.Clear()

        datConnection.Close()
        Me.Cursor = Cursors.Default : Me.Text = titulo
        ' These messages are only shown and do not stop the send; the checks below decide that.
        If consistencias <> "N" Then
            MessageBox.Show(consistencias)
        End If
        If consistencias2 <> "N" Then
            MessageBox.Show(consistencias2)
        End If
        ' Stops the send when the grid is empty, when no row has been picked by double-click, or
        ' when document_radian is empty.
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
        ' An empty state or state "4" ends the send with an information message.
        If estado_radian = "" Or estado_radian = "4" Then
            MessageBox.Show("Este documento ya está autorizado en la DIAN, no es necesario enviarlo de nuevo", "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor : Me.Text = ".......Connecting......"

        True_conection = True
        ' Opens a fresh main connection. If it is still open after the confirmation, it is closed
        ' before the reload.
        conexionppal()

        Me.Cursor = Cursors.Default : Me.Text = titulo

        ' The Yes/No question uses the second button as default, so pressing Enter answers No.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2 : Mensaje = aviso14 : Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)

        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            mensajefin = aviso20
            ' Sends using the consecutive and prefix taken from the double-clicked row.
            radian1(consec_radian, prefix_1)
            Me.Text = titulo
            ' Clearing the selection means a further send needs a new double-click.
            limpiar()
            Me.Cursor = Cursors.Default : Me.Text = titulo
        End If
        If datConnection.State = ConnectionState.Open Then datConnection.Close()
        ' Reloads the grid whether or not the user confirmed, so it shows the states after the
        ' attempt.
        generar_evento_consulta()
        Exit Sub
' Restores the cursor and title, clears parameters, closes the reader and connection if open, and
' shows the error text.
err_:
        Me.Cursor = Cursors.Default : Me.Text = titulo
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub
    ''' <summary>
    ''' Only consec_radian and response_Code are reset; prefix_1 and estado_radian keep the last
    ''' row's values until the next double-click.
    ''' </summary>
    Private Sub limpiar()
        consec_radian = ""
        response_Code = ""
        CB_51.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Passes the company code, prefix and consecutive, plus fixed arguments and the service
    ''' address, to consultar_POS_MOBILE and shows the string it returns.
    ''' </summary>
    Private Sub radian1(ByVal consecutivo_ As String, ByVal prefix_ As String)
        On Error GoTo err_

        Me.Text = "Radian Generando xml..."
        ' This local mensajefin hides the one set in sav_Radian, so the message box shows the
        ' service's reply.
        Dim mensajefin, url As String
        url = "http://203.0.113.10/webService_21/WebService3_NE_22.asmx"
        Dim generaxml As New generaxml_data.facturaDIAN.GeneraXmlData

        mensajefin = generaxml.consultar_POS_MOBILE(codempresa, prefix_, consecutivo_, "nada", "nada",
                     "nada", "crea_firma_y _manda", "YOUR_SERVICE_KEY", Swb, "Radian_1", url, "tomaURLdelSW", "http://203.0.113.10/webService_21/")
        MsgBox(mensajefin)

        Exit Sub
' On failure, closes the main reader and connection if open and shows the error text.
err_:
        Sql.Parameters.Clear()
        If recSet.IsClosed = False Then recSet.Close()
        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If
        MsgBox("error " & Err.Description)
    End Sub

End Class
