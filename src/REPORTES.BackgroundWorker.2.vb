' Report loading runs in two chained background workers so the form stays responsive. The first
' worker calls generarreporte2 to fill the shared dataset ds, and its completion handler binds
' ds.Tables(0) to the grid and shows the row count. Some reports finish there; any other report
' starts the second worker to run alinear_datagrid. Both workers share datConnection2 and Sql2,
' which are released when a run is cancelled. Option Compare Text makes the report-name
' comparisons below case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports TextBoxAutoExplicative.CalvaTo.textboxAutoExplicativoVB

Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------
    '   THREAD 
    '--------------------------------------------------------------------
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, _
                                         ByVal e As System.ComponentModel.DoWorkEventArgs) _
                                         Handles BackgroundWorker1.DoWork

        generarreporte2() 'CARGAR LOS DATOS EN SEGUNDO PLANO

        ' Cancellation is checked here only after generarreporte2 returns, so a pending cancel
        ' discards the loaded result rather than stopping the load.
        If BackgroundWorker1.CancellationPending Then
            'discard any results
            Sql2.Parameters.Clear()
            datConnection2.Close()
            ' Setting e.Cancel sends RunWorkerCompleted into its e.Cancelled branch, which clears
            ' ds and resets the grid.
            e.Cancel = True
            ' The "Cancelled." user state becomes the form title in ProgressChanged.
            BackgroundWorker1.ReportProgress(100, "Cancelled.")
        End If

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, _
                                ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
                                Handles BackgroundWorker1.ProgressChanged
        Me.Text = e.UserState
        Lb_8.Text = e.ProgressPercentage.ToString & "% complete."
        ' The bar takes its value from the shared field xx, not from e.ProgressPercentage.
        ProgressBar1.Value = xx
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, _
                                ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                                Handles BackgroundWorker1.RunWorkerCompleted

        ' Any exception in this handler jumps to cerrar, which clears the command parameters,
        ' closes the connection if it is open, and restores the cursor and title.
        On Error GoTo cerrar

        If Not (e.Error Is Nothing) Then
            threat_in_iuse = ""
            reportename = ""
            ProgressBar1.Visible = False  'para proceso de consulta larga
            Button4.Enabled = True
            Button1.Enabled = False
            Button1.Visible = False
            CB_1.Enabled = True
            CB_2.Enabled = True
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
            ds.Tables.Clear()
            Lb_8.Text = "Registros"
            DataGridView1.DataSource = ""
            reportename = ""
            threat_in_iuse = ""
            ProgressBar1.Visible = False
            Button4.Enabled = True
            Button1.Enabled = False
            Button1.Visible = False
            CB_1.Enabled = True
            CB_2.Enabled = True
            MessageBox.Show("Task cancelled!")
        Else
            'set the text property of the label control on the form to
            'the completion message
            DataGridView1.DataSource = ds.Tables(0)
            ' Rows are counted through the grid's binding manager for its current data source and
            ' member.
            items = Me.DataGridView1.BindingContext(DataGridView1.DataSource, Me.DataGridView1.DataMember).Count
            Lb_8.Text = items.ToString & av_68
            ' The inventory report and the four reports named by av_433, av_434, av_456 and av_459
            ' are aligned here on the UI thread with alinear_datagrid_invent and end the run.
            ' Every other report passes to BackgroundWorker2.
            If name_ofthe_report = "INVENTARIO DETALLADO" Then
                datConnection2.Close()
                threat_in_iuse = ""
                ProgressBar1.Visible = False
                Button4.Enabled = True
                Button1.Enabled = False
                Button1.Visible = False
                CB_1.Enabled = True
                CB_2.Enabled = True
                alinear_datagrid_invent()
                Me.Text = titulo
            ElseIf name_ofthe_report = av_433 Or name_ofthe_report = av_434 Or name_ofthe_report = av_456 Or name_ofthe_report = av_459 Then
                datConnection2.Close()
                threat_in_iuse = ""
                ProgressBar1.Visible = False
                Button4.Enabled = True
                Button1.Enabled = False
                Button1.Visible = False
                CB_1.Enabled = True
                CB_2.Enabled = True
                alinear_datagrid_invent()
                Me.Text = titulo
            Else
                ' Both flags are set before RunWorkerAsync, because ReportProgress and CancelAsync
                ' throw InvalidOperationException when the matching flag is False.
                BackgroundWorker2.WorkerSupportsCancellation = True
                BackgroundWorker2.WorkerReportsProgress = True
                BackgroundWorker2.RunWorkerAsync()
            End If
        End If
        ' Keeps the normal path from falling through into the cerrar cleanup.
        Exit Sub
cerrar:
        Sql2.Parameters.Clear()
        If datConnection2.State = Data.ConnectionState.Open Then
            datConnection2.Close()
        End If
        Cursor = Cursors.Default
        Me.Text = titulo
        MsgBox("error " & Err.Description)
    End Sub

#Region ""
    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, _
                                 ByVal e1 As System.ComponentModel.DoWorkEventArgs) _
                                 Handles BackgroundWorker2.DoWork
        ' Alignment is skipped when the first worker has a pending cancel request.
        If Not BackgroundWorker1.CancellationPending Then
            alinear_datagrid()
        End If

        If BackgroundWorker2.CancellationPending Then
            'discard results
            recSet2.Close()
            Sql2.Parameters.Clear()
            datConnection2.Close()
            e1.Cancel = True
            BackgroundWorker2.ReportProgress(100, "Cancelled.")
        End If

    End Sub

    ''' <summary>
    ''' The handler is empty, so progress reported by the second worker changes nothing on screen.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As Object, _
                                ByVal e1 As System.ComponentModel.ProgressChangedEventArgs) _
                                Handles BackgroundWorker2.ProgressChanged

    End Sub
#End Region

End Class
