<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FILTRO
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'rLb_1
        '
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(0, 0)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(330, 22)
        Me.rLb_1.TabIndex = 1
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_1
        '
        Me.TB_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(0, 22)
        Me.TB_1.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(330, 26)
        Me.TB_1.TabIndex = 0
        '
        'FILTRO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(330, 50)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "FILTRO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FILTRO"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rLb_1 As System.Windows.Forms.Label
    Friend WithEvents TB_1 As System.Windows.Forms.TextBox
End Class
