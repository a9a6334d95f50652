<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CASH
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CASH))
        Me.Lb_1 = New System.Windows.Forms.Label()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.Lb_3 = New System.Windows.Forms.Label()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lb_1
        '
        Me.Lb_1.BackColor = System.Drawing.Color.Transparent
        Me.Lb_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_1.Font = New System.Drawing.Font("Arial", 60.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lb_1.Location = New System.Drawing.Point(9, 28)
        Me.Lb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_1.Name = "Lb_1"
        Me.Lb_1.Size = New System.Drawing.Size(487, 87)
        Me.Lb_1.TabIndex = 167
        Me.Lb_1.Text = "0"
        Me.Lb_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_1.UseCompatibleTextRendering = True
        '
        'rLb_1
        '
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(9, 9)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(487, 19)
        Me.rLb_1.TabIndex = 166
        Me.rLb_1.Text = "TOTAL"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_3
        '
        Me.Lb_3.BackColor = System.Drawing.Color.Transparent
        Me.Lb_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_3.Font = New System.Drawing.Font("Arial", 60.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lb_3.Location = New System.Drawing.Point(12, 252)
        Me.Lb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_3.Name = "Lb_3"
        Me.Lb_3.Size = New System.Drawing.Size(487, 113)
        Me.Lb_3.TabIndex = 169
        Me.Lb_3.Text = "0"
        Me.Lb_3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_3.UseCompatibleTextRendering = True
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(12, 233)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(487, 19)
        Me.rLb_3.TabIndex = 168
        Me.rLb_3.Text = "Consec"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_2
        '
        Me.TB_2.AccessibleDescription = ""
        Me.TB_2.AccessibleName = ""
        Me.TB_2.AllowDrop = True
        Me.TB_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_2.Font = New System.Drawing.Font("Arial", 60.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_2.Location = New System.Drawing.Point(12, 134)
        Me.TB_2.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_2.Name = "TB_2"
        Me.TB_2.Size = New System.Drawing.Size(487, 99)
        Me.TB_2.TabIndex = 187
        Me.TB_2.Text = "0"
        Me.TB_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_2
        '
        Me.rLb_2.AccessibleDescription = ""
        Me.rLb_2.AccessibleName = ""
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(9, 115)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(487, 19)
        Me.rLb_2.TabIndex = 188
        Me.rLb_2.Text = "DE"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CASH
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 383)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.Lb_3)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.Lb_1)
        Me.Controls.Add(Me.rLb_1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "CASH"
        Me.Text = "CASH"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lb_1 As Label
    Friend WithEvents rLb_1 As Label
    Friend WithEvents Lb_3 As Label
    Friend WithEvents rLb_3 As Label
    Friend WithEvents TB_2 As TextBox
    Friend WithEvents rLb_2 As Label
End Class
