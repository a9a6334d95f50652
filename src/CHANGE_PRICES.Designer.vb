<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CHANGE_PRICES
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CHANGE_PRICES))
        Me.TB_50 = New System.Windows.Forms.TextBox()
        Me.rLb_50 = New System.Windows.Forms.Label()
        Me.TB_4 = New System.Windows.Forms.TextBox()
        Me.rLb_4 = New System.Windows.Forms.Label()
        Me.TB_9 = New System.Windows.Forms.TextBox()
        Me.rLb_9 = New System.Windows.Forms.Label()
        Me.TB_14 = New System.Windows.Forms.TextBox()
        Me.rLb_14 = New System.Windows.Forms.Label()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TB_50
        '
        Me.TB_50.AccessibleDescription = ""
        Me.TB_50.AccessibleName = ""
        Me.TB_50.AllowDrop = True
        Me.TB_50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_50.Location = New System.Drawing.Point(448, 170)
        Me.TB_50.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_50.MaxLength = 20
        Me.TB_50.Name = "TB_50"
        Me.TB_50.Size = New System.Drawing.Size(169, 26)
        Me.TB_50.TabIndex = 3
        Me.TB_50.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_50
        '
        Me.rLb_50.AccessibleDescription = ""
        Me.rLb_50.AccessibleName = ""
        Me.rLb_50.BackColor = System.Drawing.Color.Transparent
        Me.rLb_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_50.Location = New System.Drawing.Point(448, 151)
        Me.rLb_50.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_50.Name = "rLb_50"
        Me.rLb_50.Size = New System.Drawing.Size(169, 19)
        Me.rLb_50.TabIndex = 159
        Me.rLb_50.Text = "precio 3"
        Me.rLb_50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_4
        '
        Me.TB_4.AccessibleDescription = ""
        Me.TB_4.AccessibleName = ""
        Me.TB_4.AllowDrop = True
        Me.TB_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_4.Location = New System.Drawing.Point(32, 170)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_4.MaxLength = 20
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(215, 26)
        Me.TB_4.TabIndex = 0
        Me.TB_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_4
        '
        Me.rLb_4.AccessibleDescription = ""
        Me.rLb_4.AccessibleName = ""
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(32, 151)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(215, 19)
        Me.rLb_4.TabIndex = 161
        Me.rLb_4.Text = "PRECIO DETAL"
        Me.rLb_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_9
        '
        Me.TB_9.AccessibleDescription = ""
        Me.TB_9.AccessibleName = ""
        Me.TB_9.AllowDrop = True
        Me.TB_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_9.Location = New System.Drawing.Point(247, 170)
        Me.TB_9.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_9.MaxLength = 20
        Me.TB_9.Name = "TB_9"
        Me.TB_9.Size = New System.Drawing.Size(201, 26)
        Me.TB_9.TabIndex = 1
        Me.TB_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_9
        '
        Me.rLb_9.AccessibleDescription = ""
        Me.rLb_9.AccessibleName = ""
        Me.rLb_9.BackColor = System.Drawing.Color.Transparent
        Me.rLb_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_9.Location = New System.Drawing.Point(247, 151)
        Me.rLb_9.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_9.Name = "rLb_9"
        Me.rLb_9.Size = New System.Drawing.Size(201, 19)
        Me.rLb_9.TabIndex = 163
        Me.rLb_9.Text = "PRECIO MAYOR"
        Me.rLb_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_14
        '
        Me.TB_14.AccessibleDescription = ""
        Me.TB_14.AccessibleName = ""
        Me.TB_14.AllowDrop = True
        Me.TB_14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_14.Enabled = False
        Me.TB_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_14.Location = New System.Drawing.Point(32, 111)
        Me.TB_14.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_14.MaxLength = 80
        Me.TB_14.Name = "TB_14"
        Me.TB_14.Size = New System.Drawing.Size(585, 26)
        Me.TB_14.TabIndex = 1
        '
        'rLb_14
        '
        Me.rLb_14.AccessibleDescription = ""
        Me.rLb_14.AccessibleName = ""
        Me.rLb_14.BackColor = System.Drawing.Color.Transparent
        Me.rLb_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_14.Location = New System.Drawing.Point(32, 92)
        Me.rLb_14.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_14.Name = "rLb_14"
        Me.rLb_14.Size = New System.Drawing.Size(585, 19)
        Me.rLb_14.TabIndex = 165
        Me.rLb_14.Text = "DESCRIPCION PPAL"
        Me.rLb_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(32, 237)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.MaxLength = 150
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(585, 63)
        Me.TB_10.TabIndex = 4
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(32, 208)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(585, 19)
        Me.rLb_10.TabIndex = 167
        Me.rLb_10.Text = "DESCRIPCION PPAL"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.BackgroundImage = My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(9, 9)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button4.TabIndex = 5
        Me.Button4.UseVisualStyleBackColor = True
        '
        'CHANGE_PRICES
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = My.Resources.Resources.fondo20
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.TB_14)
        Me.Controls.Add(Me.rLb_14)
        Me.Controls.Add(Me.TB_9)
        Me.Controls.Add(Me.rLb_9)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.TB_50)
        Me.Controls.Add(Me.rLb_50)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "CHANGE_PRICES"
        Me.Text = "CHANGE_PRICES"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TB_50 As TextBox
    Friend WithEvents rLb_50 As Label
    Friend WithEvents TB_4 As TextBox
    Friend WithEvents rLb_4 As Label
    Friend WithEvents TB_9 As TextBox
    Friend WithEvents rLb_9 As Label
    Friend WithEvents TB_14 As TextBox
    Friend WithEvents rLb_14 As Label
    Friend WithEvents TB_10 As TextBox
    Friend WithEvents rLb_10 As Label
    Friend WithEvents Button4 As Button
End Class
