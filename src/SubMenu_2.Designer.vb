<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubMenu_2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SubMenu_2))
        Me.CBTf4 = New System.Windows.Forms.Button()
        Me.CBTf21 = New System.Windows.Forms.Button()
        Me.CBTf5 = New System.Windows.Forms.Button()
        Me.CBTf6 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Lb_T = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.CBTf7 = New System.Windows.Forms.Button()
        Me.CBTf8 = New System.Windows.Forms.Button()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CBTf4
        '
        Me.CBTf4.BackColor = System.Drawing.Color.Transparent
        Me.CBTf4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf4.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf4.FlatAppearance.BorderSize = 0
        Me.CBTf4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf4.ForeColor = System.Drawing.Color.Black
        Me.CBTf4.Location = New System.Drawing.Point(198, 193)
        Me.CBTf4.Name = "CBTf4"
        Me.CBTf4.Size = New System.Drawing.Size(238, 32)
        Me.CBTf4.TabIndex = 2
        Me.CBTf4.Text = "4 FACTURACIÓN"
        Me.CBTf4.UseVisualStyleBackColor = False
        '
        'CBTf21
        '
        Me.CBTf21.BackColor = System.Drawing.Color.Transparent
        Me.CBTf21.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf21.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf21.FlatAppearance.BorderSize = 0
        Me.CBTf21.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf21.ForeColor = System.Drawing.Color.Black
        Me.CBTf21.Location = New System.Drawing.Point(198, 154)
        Me.CBTf21.Name = "CBTf21"
        Me.CBTf21.Size = New System.Drawing.Size(238, 32)
        Me.CBTf21.TabIndex = 1
        Me.CBTf21.Text = "O PEDIDOS"
        Me.CBTf21.UseVisualStyleBackColor = False
        '
        'CBTf5
        '
        Me.CBTf5.BackColor = System.Drawing.Color.Transparent
        Me.CBTf5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf5.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf5.FlatAppearance.BorderSize = 0
        Me.CBTf5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf5.ForeColor = System.Drawing.Color.Black
        Me.CBTf5.Location = New System.Drawing.Point(198, 231)
        Me.CBTf5.Name = "CBTf5"
        Me.CBTf5.Size = New System.Drawing.Size(238, 32)
        Me.CBTf5.TabIndex = 3
        Me.CBTf5.Text = "5 NOTAS CRÉDITO"
        Me.CBTf5.UseVisualStyleBackColor = False
        '
        'CBTf6
        '
        Me.CBTf6.BackColor = System.Drawing.Color.Transparent
        Me.CBTf6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf6.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf6.FlatAppearance.BorderSize = 0
        Me.CBTf6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf6.ForeColor = System.Drawing.Color.Black
        Me.CBTf6.Location = New System.Drawing.Point(198, 269)
        Me.CBTf6.Name = "CBTf6"
        Me.CBTf6.Size = New System.Drawing.Size(238, 32)
        Me.CBTf6.TabIndex = 4
        Me.CBTf6.Text = "5 Cruce Anticipo de Cliente"
        Me.CBTf6.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.Color.Black
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(575, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(34, 31)
        Me.Button2.TabIndex = 26
        Me.Button2.Text = "_"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.DarkRed
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(609, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 31)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "X"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(33, 9)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "CalvaTo"
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Black
        Me.PictureBox6.BackgroundImage = My.Resources.Resources.ic_launcher
        Me.PictureBox6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox6.Location = New System.Drawing.Point(10, 6)
        Me.PictureBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(18, 20)
        Me.PictureBox6.TabIndex = 23
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Black
        Me.PictureBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox5.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(643, 32)
        Me.PictureBox5.TabIndex = 22
        Me.PictureBox5.TabStop = False
        '
        'Lb_T
        '
        Me.Lb_T.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_T.AutoSize = True
        Me.Lb_T.BackColor = System.Drawing.Color.Black
        Me.Lb_T.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_T.ForeColor = System.Drawing.Color.White
        Me.Lb_T.Location = New System.Drawing.Point(291, 9)
        Me.Lb_T.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lb_T.Name = "Lb_T"
        Me.Lb_T.Size = New System.Drawing.Size(50, 15)
        Me.Lb_T.TabIndex = 29
        Me.Lb_T.Text = "Ventas"
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Image = My.Resources.Resources.CysaRioLogo
        Me.PictureBox2.Location = New System.Drawing.Point(472, 527)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(159, 34)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 108
        Me.PictureBox2.TabStop = False
        '
        'CBTf7
        '
        Me.CBTf7.BackColor = System.Drawing.Color.Transparent
        Me.CBTf7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf7.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf7.FlatAppearance.BorderSize = 0
        Me.CBTf7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf7.ForeColor = System.Drawing.Color.Black
        Me.CBTf7.Location = New System.Drawing.Point(198, 307)
        Me.CBTf7.Name = "CBTf7"
        Me.CBTf7.Size = New System.Drawing.Size(238, 32)
        Me.CBTf7.TabIndex = 4
        Me.CBTf7.Text = "6 PLACAS"
        Me.CBTf7.UseVisualStyleBackColor = False
        '
        'CBTf8
        '
        Me.CBTf8.BackColor = System.Drawing.Color.Transparent
        Me.CBTf8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf8.FlatAppearance.BorderColor = System.Drawing.Color.DarkOrange
        Me.CBTf8.FlatAppearance.BorderSize = 0
        Me.CBTf8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf8.ForeColor = System.Drawing.Color.Black
        Me.CBTf8.Location = New System.Drawing.Point(198, 345)
        Me.CBTf8.Name = "CBTf8"
        Me.CBTf8.Size = New System.Drawing.Size(238, 32)
        Me.CBTf8.TabIndex = 4
        Me.CBTf8.Text = "8 NOTAS DEBITO"
        Me.CBTf8.UseVisualStyleBackColor = False
        '
        'SubMenu_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(643, 573)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Lb_T)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.CBTf8)
        Me.Controls.Add(Me.CBTf7)
        Me.Controls.Add(Me.CBTf6)
        Me.Controls.Add(Me.CBTf5)
        Me.Controls.Add(Me.CBTf21)
        Me.Controls.Add(Me.CBTf4)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximumSize = New System.Drawing.Size(643, 573)
        Me.MinimumSize = New System.Drawing.Size(643, 573)
        Me.Name = "SubMenu_2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ventas"
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CBTf4 As System.Windows.Forms.Button
    Friend WithEvents CBTf21 As System.Windows.Forms.Button
    Friend WithEvents CBTf5 As System.Windows.Forms.Button
    Friend WithEvents CBTf6 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Lb_T As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents CBTf7 As Button
    Friend WithEvents CBTf8 As Button
End Class
