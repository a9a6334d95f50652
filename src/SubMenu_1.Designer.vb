<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubMenu_1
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SubMenu_1))
        Me.CBTf1 = New System.Windows.Forms.Button
        Me.CBTf10 = New System.Windows.Forms.Button
        Me.CBTf2 = New System.Windows.Forms.Button
        Me.CBTf8 = New System.Windows.Forms.Button
        Me.CBTf6 = New System.Windows.Forms.Button
        Me.CBTf3 = New System.Windows.Forms.Button
        Me.CBTf17 = New System.Windows.Forms.Button
        Me.CBTf15 = New System.Windows.Forms.Button
        Me.CBTf7 = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.Lb_T = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CBTf1
        '
        Me.CBTf1.BackColor = System.Drawing.Color.Transparent
        Me.CBTf1.BackgroundImage = My.Resources.Resources.Control10100
        Me.CBTf1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf1.FlatAppearance.BorderSize = 0
        Me.CBTf1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf1.ForeColor = System.Drawing.Color.Black
        Me.CBTf1.Location = New System.Drawing.Point(198, 101)
        Me.CBTf1.Name = "CBTf1"
        Me.CBTf1.Size = New System.Drawing.Size(238, 32)
        Me.CBTf1.TabIndex = 1
        Me.CBTf1.Text = "1 CLIENTES"
        Me.CBTf1.UseVisualStyleBackColor = False
        '
        'CBTf10
        '
        Me.CBTf10.BackColor = System.Drawing.Color.Transparent
        Me.CBTf10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf10.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf10.FlatAppearance.BorderSize = 0
        Me.CBTf10.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf10.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf10.ForeColor = System.Drawing.Color.Black
        Me.CBTf10.Location = New System.Drawing.Point(198, 215)
        Me.CBTf10.Name = "CBTf10"
        Me.CBTf10.Size = New System.Drawing.Size(238, 32)
        Me.CBTf10.TabIndex = 4
        Me.CBTf10.Text = "5 PROVEEDORES"
        Me.CBTf10.UseVisualStyleBackColor = False
        '
        'CBTf2
        '
        Me.CBTf2.BackColor = System.Drawing.Color.Transparent
        Me.CBTf2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf2.FlatAppearance.BorderSize = 0
        Me.CBTf2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf2.ForeColor = System.Drawing.Color.Black
        Me.CBTf2.Location = New System.Drawing.Point(198, 139)
        Me.CBTf2.Name = "CBTf2"
        Me.CBTf2.Size = New System.Drawing.Size(238, 32)
        Me.CBTf2.TabIndex = 2
        Me.CBTf2.Text = "3 PRODUCTOS"
        Me.CBTf2.UseVisualStyleBackColor = False
        '
        'CBTf8
        '
        Me.CBTf8.BackColor = System.Drawing.Color.Transparent
        Me.CBTf8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf8.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf8.FlatAppearance.BorderSize = 0
        Me.CBTf8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf8.ForeColor = System.Drawing.Color.Black
        Me.CBTf8.Location = New System.Drawing.Point(198, 292)
        Me.CBTf8.Name = "CBTf8"
        Me.CBTf8.Size = New System.Drawing.Size(238, 32)
        Me.CBTf8.TabIndex = 6
        Me.CBTf8.Text = "7 CUENTAS PARA GASTOS"
        Me.CBTf8.UseVisualStyleBackColor = False
        '
        'CBTf6
        '
        Me.CBTf6.BackColor = System.Drawing.Color.Transparent
        Me.CBTf6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf6.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf6.FlatAppearance.BorderSize = 0
        Me.CBTf6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf6.ForeColor = System.Drawing.Color.Black
        Me.CBTf6.Location = New System.Drawing.Point(198, 330)
        Me.CBTf6.Name = "CBTf6"
        Me.CBTf6.Size = New System.Drawing.Size(238, 32)
        Me.CBTf6.TabIndex = 7
        Me.CBTf6.Text = "8 Usuarios" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CBTf6.UseVisualStyleBackColor = False
        '
        'CBTf3
        '
        Me.CBTf3.BackColor = System.Drawing.Color.Transparent
        Me.CBTf3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf3.FlatAppearance.BorderSize = 0
        Me.CBTf3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf3.ForeColor = System.Drawing.Color.Black
        Me.CBTf3.Location = New System.Drawing.Point(198, 177)
        Me.CBTf3.Name = "CBTf3"
        Me.CBTf3.Size = New System.Drawing.Size(238, 32)
        Me.CBTf3.TabIndex = 3
        Me.CBTf3.Text = "4 Conformación de Productos"
        Me.CBTf3.UseVisualStyleBackColor = False
        '
        'CBTf17
        '
        Me.CBTf17.BackColor = System.Drawing.Color.Transparent
        Me.CBTf17.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf17.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf17.FlatAppearance.BorderSize = 0
        Me.CBTf17.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf17.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf17.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf17.ForeColor = System.Drawing.Color.Black
        Me.CBTf17.Location = New System.Drawing.Point(198, 253)
        Me.CBTf17.Name = "CBTf17"
        Me.CBTf17.Size = New System.Drawing.Size(238, 32)
        Me.CBTf17.TabIndex = 5
        Me.CBTf17.Text = "6 BANCOS"
        Me.CBTf17.UseVisualStyleBackColor = False
        '
        'CBTf15
        '
        Me.CBTf15.BackColor = System.Drawing.Color.Transparent
        Me.CBTf15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf15.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf15.FlatAppearance.BorderSize = 0
        Me.CBTf15.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf15.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf15.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf15.ForeColor = System.Drawing.Color.Black
        Me.CBTf15.Location = New System.Drawing.Point(198, 404)
        Me.CBTf15.Name = "CBTf15"
        Me.CBTf15.Size = New System.Drawing.Size(238, 32)
        Me.CBTf15.TabIndex = 8
        Me.CBTf15.Text = "P PARAMETROS"
        Me.CBTf15.UseVisualStyleBackColor = False
        '
        'CBTf7
        '
        Me.CBTf7.BackColor = System.Drawing.Color.Transparent
        Me.CBTf7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf7.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf7.FlatAppearance.BorderSize = 0
        Me.CBTf7.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf7.ForeColor = System.Drawing.Color.Black
        Me.CBTf7.Location = New System.Drawing.Point(198, 368)
        Me.CBTf7.Name = "CBTf7"
        Me.CBTf7.Size = New System.Drawing.Size(238, 32)
        Me.CBTf7.TabIndex = 27
        Me.CBTf7.Text = "CONSECUTIVOS FACTURA"
        Me.CBTf7.UseVisualStyleBackColor = False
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
        Me.Label3.Location = New System.Drawing.Point(31, 8)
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
        Me.PictureBox6.Location = New System.Drawing.Point(8, 6)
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
        Me.Lb_T.Location = New System.Drawing.Point(261, 8)
        Me.Lb_T.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Lb_T.Name = "Lb_T"
        Me.Lb_T.Size = New System.Drawing.Size(124, 15)
        Me.Lb_T.TabIndex = 28
        Me.Lb_T.Text = "Listados Maestros"
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Image = My.Resources.Resources.CysaRioLogo
        Me.PictureBox2.Location = New System.Drawing.Point(472, 506)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(159, 34)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 107
        Me.PictureBox2.TabStop = False
        '
        'SubMenu_1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(643, 573)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Lb_T)
        Me.Controls.Add(Me.CBTf7)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.CBTf15)
        Me.Controls.Add(Me.CBTf17)
        Me.Controls.Add(Me.CBTf3)
        Me.Controls.Add(Me.CBTf6)
        Me.Controls.Add(Me.CBTf8)
        Me.Controls.Add(Me.CBTf2)
        Me.Controls.Add(Me.CBTf10)
        Me.Controls.Add(Me.CBTf1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximumSize = New System.Drawing.Size(643, 573)
        Me.MinimumSize = New System.Drawing.Size(643, 573)
        Me.Name = "SubMenu_1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Listados Maestros"
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CBTf1 As System.Windows.Forms.Button
    Friend WithEvents CBTf10 As System.Windows.Forms.Button
    Friend WithEvents CBTf2 As System.Windows.Forms.Button
    Friend WithEvents CBTf8 As System.Windows.Forms.Button
    Friend WithEvents CBTf6 As System.Windows.Forms.Button
    Friend WithEvents CBTf3 As System.Windows.Forms.Button
    Friend WithEvents CBTf17 As System.Windows.Forms.Button
    Friend WithEvents CBTf15 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents CBTf7 As System.Windows.Forms.Button
    Friend WithEvents Lb_T As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
End Class
