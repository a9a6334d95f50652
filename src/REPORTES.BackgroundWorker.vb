' Generates a report on BackgroundWorker1 and binds the resulting ds.Tables(0) to DataGridView1
' when it finishes. Inventory-type reports are then aligned directly on the UI thread; every other
' successful report has its grid alignment run on BackgroundWorker2. Both workers share
' datConnection2, Sql2, the ds dataset and the flags threat_in_iuse and reportename, which the
' completion handler clears. Option Compare Text makes the report-name comparisons below
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Delegate
Imports ClosedXML.Excel
Imports System.Data.OleDb
Imports System.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class REPORTES
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind; its cancel and progress flags are set
    ''' each time just before it starts.
    ''' </summary>
    Public WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker


   Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
      generarreporte2()

      ' Checked only after generarreporte2 returns, so a cancel requested during generation is
      ' acted on here afterwards.
      If BackgroundWorker1.CancellationPending Then
         Sql2.Parameters.Clear()
         datConnection2.Close()
         ' Setting e.Cancel makes RunWorkerCompleted take its e.Cancelled branch.
         e.Cancel = True

         BackgroundWorker1.ReportProgress(100, "Cancelled.")

         Exit Sub
      End If

   End Sub

   Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

      Me.Text = CType(e.UserState, String)

      Lb_8.Text = e.ProgressPercentage.ToString() & "% complete."

      ' The bar uses the shared field xx, not the reported percentage.
      ProgressBar1.Value = xx

   End Sub

   Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

      ' Any runtime error in this handler, including from starting BackgroundWorker2, jumps to
      ' oye.
      On Error GoTo oye
      PROGRESS.Close()
      ' On error the controls are re-enabled, but ds and the grid binding are left as they were.
      If Not (e.Error Is Nothing) Then
         threat_in_iuse = ""
         reportename = ""

         ProgressBar1.Visible = False
         Button4.Enabled = True
         Button1.Enabled = False
         Button1.Visible = False
         CB_1.Enabled = True
         CB_2.Enabled = True

         MessageBox.Show(e.Error.Message)
         Exit Sub
      ElseIf e.Cancelled Then
         ' On cancel the partial results are discarded and the grid is unbound.
         ds.Tables.Clear()

         Lb_8.Text = "Registros"
         DataGridView1.DataSource = Nothing

         reportename = ""
         threat_in_iuse = ""

         ProgressBar1.Visible = False
         Button4.Enabled = True
         Button1.Enabled = False
         Button1.Visible = False
         CB_1.Enabled = True
         CB_2.Enabled = True

         MessageBox.Show("Task cancelled!")

         Exit Sub
      Else

         DataGridView1.DataSource = ds.Tables(0)

         ' Rows are counted through the grid's binding manager, e.g. 250 bound rows give "250"
         ' followed by av_68.
         items = Me.DataGridView1.BindingContext(Me.DataGridView1.DataSource, Me.DataGridView1.DataMember).Count
         Lb_8.Text = items.ToString() & av_68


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

            Exit Sub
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

            Exit Sub
         End If

      End If

      ' Reached only for successful reports not matched above; RunWorkerAsync throws if
      ' BackgroundWorker2 is still busy, which lands in oye.
      BackgroundWorker2.WorkerSupportsCancellation = True
      BackgroundWorker2.WorkerReportsProgress = True
      BackgroundWorker2.RunWorkerAsync()

      Exit Sub
oye:
      Sql2.Parameters.Clear()
      If datConnection2.State = ConnectionState.Open Then datConnection2.Close()
      Cursor = Cursors.Default
      Me.Text = titulo
      MsgBox("error " & Err.Description)

   End Sub

   Private Sub BackgroundWorker2_DoWork(sender As Object, e1 As DoWorkEventArgs) Handles BackgroundWorker2.DoWork

      ' Alignment is skipped if BackgroundWorker1 has a cancel pending.
      If BackgroundWorker1.CancellationPending = True Then
      Else
         alinear_datagrid()
      End If

      If BackgroundWorker2.CancellationPending Then
         recSet2.Close()
         Sql2.Parameters.Clear()
         datConnection2.Close()
         e1.Cancel = True

         BackgroundWorker2.ReportProgress(100, "Cancelled.")

         Exit Sub
      End If

   End Sub

   ''' <summary>
   ''' Progress from BackgroundWorker2 is ignored.
   ''' </summary>
   Private Sub BackgroundWorker2_ProgressChanged(sender As Object, e1 As ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged


   End Sub

End Class
