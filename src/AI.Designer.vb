<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AI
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AI))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Lb_1 = New System.Windows.Forms.Label()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.CB_1 = New System.Windows.Forms.ComboBox()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.BTN_1 = New System.Windows.Forms.Button()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.BTN_2 = New System.Windows.Forms.Button()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Label3.Location = New System.Drawing.Point(31, 9)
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
        Me.PictureBox6.Location = New System.Drawing.Point(9, 6)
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
        'Lb_1
        '
        Me.Lb_1.BackColor = System.Drawing.Color.Transparent
        Me.Lb_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_1.Location = New System.Drawing.Point(12, 44)
        Me.Lb_1.Name = "Lb_1"
        Me.Lb_1.Size = New System.Drawing.Size(619, 28)
        Me.Lb_1.TabIndex = 27
        Me.Lb_1.Text = "ASISTENTE IA"
        Me.Lb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_1
        '
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(12, 84)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(190, 24)
        Me.rLb_1.TabIndex = 28
        Me.rLb_1.Text = "TIPO DE CONSULTA"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CB_1
        '
        Me.CB_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_1.FormattingEnabled = True
        Me.CB_1.Items.AddRange(New Object() {"CARTERA DE CLIENTES", "CUENTAS POR PAGAR", "GASTOS", "BALANCE", "UTILIDAD", "INVENTARIO DE PRODUCTOS", "ANÁLISIS DE VENTAS"})
        Me.CB_1.Location = New System.Drawing.Point(208, 82)
        Me.CB_1.Name = "CB_1"
        Me.CB_1.Size = New System.Drawing.Size(423, 26)
        Me.CB_1.TabIndex = 0
        '
        'rLb_2
        '
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(12, 118)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(190, 24)
        Me.rLb_2.TabIndex = 29
        Me.rLb_2.Text = "CONSULTA"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_1
        '
        Me.TB_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(12, 145)
        Me.TB_1.MaxLength = 1000
        Me.TB_1.Multiline = True
        Me.TB_1.Name = "TB_1"
        Me.TB_1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_1.Size = New System.Drawing.Size(619, 80)
        Me.TB_1.TabIndex = 1
        '
        'BTN_1
        '
        Me.BTN_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_1.Location = New System.Drawing.Point(431, 233)
        Me.BTN_1.Name = "BTN_1"
        Me.BTN_1.Size = New System.Drawing.Size(200, 33)
        Me.BTN_1.TabIndex = 2
        Me.BTN_1.Text = "Consultar (Alt+A)"
        Me.BTN_1.UseVisualStyleBackColor = True
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(12, 270)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(190, 24)
        Me.rLb_3.TabIndex = 30
        Me.rLb_3.Text = "RESPUESTA"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_2
        '
        Me.TB_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TB_2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_2.Location = New System.Drawing.Point(12, 297)
        Me.TB_2.Multiline = True
        Me.TB_2.Name = "TB_2"
        Me.TB_2.ReadOnly = True
        Me.TB_2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_2.Size = New System.Drawing.Size(619, 210)
        Me.TB_2.TabIndex = 4
        '
        'BTN_2
        '
        Me.BTN_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_2.Location = New System.Drawing.Point(171, 523)
        Me.BTN_2.Name = "BTN_2"
        Me.BTN_2.Size = New System.Drawing.Size(300, 33)
        Me.BTN_2.TabIndex = 3
        Me.BTN_2.Text = "CONFIGURAR CLAUDE DESKTOP"
        Me.BTN_2.UseVisualStyleBackColor = True
        '
        'AI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(643, 573)
        Me.Controls.Add(Me.BTN_2)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.BTN_1)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.CB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.Lb_1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox5)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximumSize = New System.Drawing.Size(643, 573)
        Me.MinimumSize = New System.Drawing.Size(643, 573)
        Me.Name = "AI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ASISTENTE IA"
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Lb_1 As System.Windows.Forms.Label
    Friend WithEvents rLb_1 As System.Windows.Forms.Label
    Friend WithEvents CB_1 As System.Windows.Forms.ComboBox
    Friend WithEvents rLb_2 As System.Windows.Forms.Label
    Friend WithEvents TB_1 As System.Windows.Forms.TextBox
    Friend WithEvents BTN_1 As System.Windows.Forms.Button
    Friend WithEvents rLb_3 As System.Windows.Forms.Label
    Friend WithEvents TB_2 As System.Windows.Forms.TextBox
    Friend WithEvents BTN_2 As System.Windows.Forms.Button
End Class
