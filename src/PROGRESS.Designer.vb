<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PROGRESS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PROGRESS))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.rLb_11 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.rLb_12 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 24)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(399, 23)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.UseWaitCursor = True
        '
        'rLb_11
        '
        Me.rLb_11.BackColor = System.Drawing.Color.Transparent
        Me.rLb_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_11.Location = New System.Drawing.Point(12, 2)
        Me.rLb_11.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_11.Name = "rLb_11"
        Me.rLb_11.Size = New System.Drawing.Size(399, 19)
        Me.rLb_11.TabIndex = 165
        Me.rLb_11.Text = "CalvaTo"
        Me.rLb_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_11.UseWaitCursor = True
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(12, 68)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(399, 23)
        Me.ProgressBar2.TabIndex = 0
        Me.ProgressBar2.UseWaitCursor = True
        '
        'rLb_12
        '
        Me.rLb_12.BackColor = System.Drawing.Color.Transparent
        Me.rLb_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_12.Location = New System.Drawing.Point(12, 50)
        Me.rLb_12.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_12.Name = "rLb_12"
        Me.rLb_12.Size = New System.Drawing.Size(399, 19)
        Me.rLb_12.TabIndex = 165
        Me.rLb_12.Text = "CalvaTo"
        Me.rLb_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_12.UseWaitCursor = True
        '
        'PROGRESS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(423, 103)
        Me.Controls.Add(Me.rLb_12)
        Me.Controls.Add(Me.rLb_11)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "PROGRESS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalvaTo App"
        Me.UseWaitCursor = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents rLb_11 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents rLb_12 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
