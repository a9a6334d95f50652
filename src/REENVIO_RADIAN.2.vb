' Lists a company's pending documents for one document key in a grid and lets the user resend a
' chosen one through an external XML generator. Load builds nine grid columns and fills them from
' spProcedimiento207. A double-click copies the selected row's prefix, consecutive, state and
' response code into public fields. The button then runs the spProcedimiento200 checks, validates
' those fields, asks for confirmation, calls radian1 and refreshes the grid, so a row must be
' double-clicked first, and document_radian must already hold a value because nothing here assigns
' it. Option Compare Text makes the string code comparisons case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports generaxml_data.facturaDIAN.GeneraXmlData

Public Class REENVIO_RADIAN
    Public nameform As String
    Public titulo As String
    ''' <summary>
    ''' Holds column 6 of the double-clicked row only when it is one of the three recognised codes;
    ''' otherwise it is emptied, and an empty value stops sav_Radian.
    ''' </summary>
    Public response_Code As String
    Public descr_Resp As String
    ''' <summary>
    ''' prefix_1, consec_radian and estado_radian come from grid columns 0, 1 and 4 on double-click;
    ''' document_radian is only read, as a query parameter and in a required non-empty check.
    ''' </summary>
    Public document_radian As String, prefix_1 As String, consec_radian As String, estado_radian As String
    ''' <summary>
    ''' The add order fixes the column indexes that the double-click handler reads: col is 0, col1
    ''' is 1, col4 is 4 and col8 is 6.
    ''' </summary>
    Private Sub REENVIO_RADIAN_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim col As New DataGridViewTextBoxColumn
        Dim col1 As New DataGridViewTextBoxColumn
        Dim col2 As New DataGridViewTextBoxColumn
        Dim col3 As New DataGridViewTextBoxColumn
        Dim col4 As New DataGridViewTextBoxColumn
        Dim col5 As New DataGridViewTextBoxColumn
        Dim col8 As New DataGridViewTextBoxColumn
        Dim col9 As New DataGridViewTextBoxColumn
        Dim col10 As New DataGridViewTextBoxColumn

        ' Rows are inserted as string arrays, so a value's position in the array, not
        ' DataPropertyName, decides which column it lands in.
        col.DataPropertyName = "PropertyName"
        col.Width = 60
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col.Name = "colWhateverName"
        col.HeaderText = av_400

        col1.DataPropertyName = "PropertyName1"
        col1.Width = 100
        col1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        col1.HeaderText = av_401
        col1.Name = "colWhateverName1"

        col2.DataPropertyName = "PropertyName2"
        col2.Width = 110
        col2.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col2.HeaderText = av_416
        col2.Name = "colWhateverName2"

        col3.DataPropertyName = "PropertyName3"
        col3.Width = 500
        col3.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col3.HeaderText = av_417
        col3.Name = "colWhateverName3"

        col4.DataPropertyName = "PropertyName4"
        col4.Width = 100
        col4.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col4.HeaderText = av_414
        col4.Name = "colWhateverName4"

        col5.DataPropertyName = "PropertyName5"
        col5.Width = 200
        col5.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
        col5.HeaderText = av_418
        col5.Name = "colWhateverName5"

        col8.DataPropertyName = "PropertyName8"
        col8.Width = 60
        col8.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col8.HeaderText = av_419
        col8.Name = "colWhateverName8"

        col9.DataPropertyName = "PropertyName9"
        col9.Width = 300
        col9.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col9.HeaderText = av_420
        col9.Name = "colWhateverName9"
        col10.DataPropertyName = "PropertyName10"
        col10.Width = 200
        col10.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
        col10.HeaderText = av_421
        col10.Name = "colWhateverName10"
        DataGridView1.Columns.Add(col)
        DataGridView1.Columns.Add(col1)
        DataGridView1.Columns.Add(col2)
        DataGridView1.Columns.Add(col3)
        DataGridView1.Columns.Add(col4)
        DataGridView1.Columns.Add(col5)
        DataGridView1.Columns.Add(col8)
        DataGridView1.Columns.Add(col9)
        DataGridView1.Columns.Add(col10)
        ' Fills the grid as soon as the columns exist.
        generar_evento_consulta()
    End Sub
    ''' <summary>
    ''' Runs spProcedimiento207 with the company code and document_radian on the second connection
    ''' and command, then inserts each returned row into the grid.
    ''' </summary>
    Private Sub generar_evento_consulta()
        ' Esta función genera la consulta al inciar el programa para llenar el  DATA GRID con todas las fac pendientes de enviar

        On Error GoTo errk

        ' The grid must be unbound before Rows.Clear, which fails on a data-bound grid.
        DataGridView1.DataSource = Nothing
        DataGridView1.Rows.Clear()

        conexionppal2()

        Sql4.Parameters.Clear()

        Sql2.CommandText = "exec spProcedimiento207 @camp1, @camp2"
        Sql2.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql2.Parameters.Add("@camp2", SqlDbType.VarChar).Value = document_radian
        Sql2.Connection = datConnection2
        recSet2 = Sql2.ExecuteReader()

        ' If HAY DATOS A ACTUALIZAR '
        If recSet2.HasRows Then
            DataGridView1.DataSource = ""
            DataGridView1.DataSource = Nothing
            Dim putrow As Integer = 0
            Dim fila As String()
            Dim est_nombre As String = ""
            Do While recSet2.Read
                ' A field 5 value of "033" is shown as a readable label; any other value is
                ' displayed unchanged.
                If recSet2.Item(5) = "033" Then
                    est_nombre = "Título Valor"
                Else
                    est_nombre = recSet2.Item(5)
                End If
                ' Fields 0 through 8 fill the nine columns in order, with field 5 replaced by the
                ' label; field 6 therefore lands in grid column 6, which the double-click reads as
                ' the response code.
                fila = New String() {recSet2.Item(0), recSet2.Item(1), recSet2.Item(2), recSet2.Item(3), recSet2.Item(4), est_nombre, recSet2.Item(6), recSet2.Item(7), recSet2.Item(8)}
                DataGridView1.Rows.Insert(putrow, fila)
                ' Incrementing the insert index keeps reader order: the first row goes to index 0,
                ' the second to 1.
                putrow = putrow + 1
            Loop


        End If


        ' Releases the reader, parameters and connection so the next refresh or send can reuse the
        ' shared objects.
        recSet2.Close()
        Sql2.Parameters.Clear()
        datConnection2.Close()

        Exit Sub
' The error path releases the same shared objects only if they are still open, then restores the
' cursor and title that sav_Radian may have changed.
errk:

        Sql2.Parameters.Clear()

        If recSet2.IsClosed = False Then
            recSet2.Close()

        End If

        If datConnection2.State = ConnectionState.Open Then
            datConnection2.Close()
        End If

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
        Exit Sub


    End Sub

    ''' <summary>
    ''' Example: a row whose column 6 is "032" selects index 2 in CB_51; a row with any other code,
    ''' such as "031", clears response_Code and selects index 0, so the send button refuses that
    ''' row.
    ''' </summary>
    Private Sub DataGridView1_DoubleClick(sender As Object, e As EventArgs) Handles DataGridView1.DoubleClick

        If DataGridView1.CurrentCell Is Nothing Then Exit Sub

        response_Code = DataGridView1.Item(6, DataGridView1.CurrentCell.RowIndex).Value.ToString
        consec_radian = DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value.ToString
        prefix_1 = DataGridView1.Item(0, DataGridView1.CurrentCell.RowIndex).Value.ToString
        estado_radian = DataGridView1.Item(4, DataGridView1.CurrentCell.RowIndex).Value.ToString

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
        On Error GoTo errk
        ' "N" means no message; fields 1 and 2 of the first returned row replace it, and any other
        ' text is shown to the user as a warning without stopping the send.
        Dim msg451 As String = "N"
        Dim msg453 As String = "N"
        titulo = Me.Text
        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Verificando Datos correctos para Radian......"

        conexionppal()

        Sql.Parameters.Clear()
        Sql.CommandText = "EXEC [spProcedimiento200] @camp1"
        Sql.Parameters.Add("@camp1", SqlDbType.VarChar).Value = codempresa
        Sql.Connection = datConnection
        recSet = Sql.ExecuteReader()

        If recSet.HasRows Then
            recSet.Read()
            msg451 = recSet.Item(1)
            msg453 = recSet.Item(2)
        End If
        'valida que todos los datos esten correctos
        recSet.Close()
        Sql.Parameters.Clear()
        datConnection.Close()
        Me.Cursor = Cursors.Default
        Me.Text = titulo

        If msg451 <> "N" Then
            MessageBox.Show(msg451)
        End If
        If msg453 <> "N" Then
            MessageBox.Show(msg453)
        End If

        ' The checks run in order: grid not empty, a row chosen by double-click, a document key
        ' present, and the row's state neither blank nor 4.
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
        If estado_radian = "" Or estado_radian = "4" Then
            MessageBox.Show("Este documento ya está autorizado en la DIAN, no es necesario enviarlo de nuevo", "CysaRio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Me.Text = ".......Connecting......"

        ' Reopens the main connection, which is closed again below whether or not the user
        ' confirms.
        conexionppal()

        Me.Cursor = Cursors.Default
        Me.Text = titulo
        ' Pressing Enter does not resend.
        Estilo = vbYesNo + vbQuestion + vbDefaultButton2
        Mensaje = aviso14
        Título = aviso13
        Respuesta = MsgBox(Mensaje, Estilo, Título)
        ' Only a Yes answer sends; either way the grid is refreshed afterwards.
        If Respuesta = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            mensajefin = aviso20
            radian1(consec_radian, prefix_1)
            Me.Text = titulo
            ' Clearing the selection forces a new double-click before another send.
            limpiar()
            Me.Cursor = Cursors.Default
            Me.Text = titulo
        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        ' Refreshing shows the updated state of a sent document.
        generar_evento_consulta()
        Exit Sub
' Restores the cursor and title, then closes the reader and connection only when they are still
' open.
errk:

        Me.Cursor = Cursors.Default
        Me.Text = titulo

        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Does not clear prefix_1 or estado_radian; clearing response_Code alone makes sav_Radian
    ''' reject a send until the next double-click.
    ''' </summary>
    Private Sub limpiar()
        consec_radian = ""
        response_Code = ""
        CB_51.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Creates the XML generator and passes consultar_POS_MOBILE the company code, prefix and
    ''' consecutive along with fixed mode arguments and the Swb value, then shows whatever text it
    ''' returns.
    ''' </summary>
    Private Sub radian1(consecutivo_ As String, prefix_ As String)
        On Error GoTo error_catch

        Me.Text = "Radian Generando xml..."
        Dim generaxml As New generaxml_data.facturaDIAN.GeneraXmlData
        Dim url As String = "http://203.0.113.10/webService_21/WebService3_NE_22.asmx"
        MsgBox(generaxml.consultar_POS_MOBILE(codempresa, prefix_, consecutivo_, "nada", "nada", "nada", "crea_firma_y _manda", "SERVICE_KEY_PLACEHOLDER", Swb, "Radian_1", url, "tomaURLdelSW", "http://203.0.113.10/webService_21/"))

        Exit Sub
' Cleans up the main connection objects, which may still be open from sav_Radian, before reporting
' the error.
error_catch:

        Sql.Parameters.Clear()

        If recSet.IsClosed = False Then
            recSet.Close()

        End If

        If datConnection.State = ConnectionState.Open Then
            datConnection.Close()
        End If

        MsgBox("error " & Err.Description)
        Exit Sub
    End Sub
End Class
