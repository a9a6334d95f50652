Partial Class REPORTES
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(REPORTES))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.rrLbx_32 = New System.Windows.Forms.ListView()
        Me.TB_4 = New System.Windows.Forms.TextBox()
        Me.Lb_9 = New System.Windows.Forms.Label()
        Me.Lb_8 = New System.Windows.Forms.Label()
        Me.TB_7 = New System.Windows.Forms.TextBox()
        Me.TB_5 = New System.Windows.Forms.TextBox()
        Me.TB_3 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.rLb_7 = New System.Windows.Forms.Label()
        Me.rLb_5 = New System.Windows.Forms.Label()
        Me.CB_2 = New System.Windows.Forms.ComboBox()
        Me.CB_1 = New System.Windows.Forms.ComboBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rLb_4 = New System.Windows.Forms.Label()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Lb_2 = New System.Windows.Forms.Label()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PageSetupDialog1
        '
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDocument1
        '
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.DarkOrange
        Me.Button4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(937, 105)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(192, 49)
        Me.Button4.TabIndex = 97
        Me.Button4.Text = "GENERAR REPORTE"
        Me.Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button4.UseVisualStyleBackColor = False
        '
        'rrLbx_32
        '
        Me.rrLbx_32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_32.FullRowSelect = True
        Me.rrLbx_32.HideSelection = False
        Me.rrLbx_32.Location = New System.Drawing.Point(0, 156)
        Me.rrLbx_32.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rrLbx_32.MultiSelect = False
        Me.rrLbx_32.Name = "rrLbx_32"
        Me.rrLbx_32.ShowItemToolTips = True
        Me.rrLbx_32.Size = New System.Drawing.Size(82, 286)
        Me.rrLbx_32.TabIndex = 96
        Me.rrLbx_32.UseCompatibleStateImageBehavior = False
        Me.rrLbx_32.View = System.Windows.Forms.View.Details
        Me.rrLbx_32.Visible = False
        '
        'TB_4
        '
        Me.TB_4.AccessibleDescription = ""
        Me.TB_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_4.Location = New System.Drawing.Point(996, 22)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(155, 26)
        Me.TB_4.TabIndex = 83
        Me.TB_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lb_9
        '
        Me.Lb_9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_9.BackColor = System.Drawing.Color.Transparent
        Me.Lb_9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_9.ForeColor = System.Drawing.Color.Black
        Me.Lb_9.Location = New System.Drawing.Point(1328, 69)
        Me.Lb_9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lb_9.Name = "Lb_9"
        Me.Lb_9.Size = New System.Drawing.Size(275, 22)
        Me.Lb_9.TabIndex = 93
        Me.Lb_9.Text = "SUMA"
        Me.Lb_9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_8
        '
        Me.Lb_8.BackColor = System.Drawing.Color.Transparent
        Me.Lb_8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_8.Location = New System.Drawing.Point(933, 74)
        Me.Lb_8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lb_8.Name = "Lb_8"
        Me.Lb_8.Size = New System.Drawing.Size(229, 22)
        Me.Lb_8.TabIndex = 94
        Me.Lb_8.Text = "Registros"
        Me.Lb_8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TB_7
        '
        Me.TB_7.AccessibleDescription = ""
        Me.TB_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_7.Location = New System.Drawing.Point(0, 130)
        Me.TB_7.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_7.Name = "TB_7"
        Me.TB_7.Size = New System.Drawing.Size(929, 26)
        Me.TB_7.TabIndex = 84
        Me.TB_7.Visible = False
        '
        'TB_5
        '
        Me.TB_5.AccessibleDescription = ""
        Me.TB_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_5.Location = New System.Drawing.Point(0, 74)
        Me.TB_5.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_5.Name = "TB_5"
        Me.TB_5.Size = New System.Drawing.Size(601, 26)
        Me.TB_5.TabIndex = 85
        Me.TB_5.Visible = False
        '
        'TB_3
        '
        Me.TB_3.AccessibleDescription = ""
        Me.TB_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_3.Location = New System.Drawing.Point(832, 22)
        Me.TB_3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TB_3.Name = "TB_3"
        Me.TB_3.Size = New System.Drawing.Size(155, 26)
        Me.TB_3.TabIndex = 82
        Me.TB_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button2
        '
        Me.Button2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button2.BackgroundImage = My.Resources.Resources.limpiar
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Font = New System.Drawing.Font("Algerian", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.Blue
        Me.Button2.Location = New System.Drawing.Point(0, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(53, 49)
        Me.Button2.TabIndex = 91
        Me.Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button2.UseVisualStyleBackColor = True
        '
        'rLb_7
        '
        Me.rLb_7.BackColor = System.Drawing.Color.Transparent
        Me.rLb_7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_7.Location = New System.Drawing.Point(0, 110)
        Me.rLb_7.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_7.Name = "rLb_7"
        Me.rLb_7.Size = New System.Drawing.Size(929, 22)
        Me.rLb_7.TabIndex = 88
        Me.rLb_7.Text = "PRODUCTO"
        Me.rLb_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_7.Visible = False
        '
        'rLb_5
        '
        Me.rLb_5.BackColor = System.Drawing.Color.Transparent
        Me.rLb_5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_5.Location = New System.Drawing.Point(0, 53)
        Me.rLb_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_5.Name = "rLb_5"
        Me.rLb_5.Size = New System.Drawing.Size(601, 22)
        Me.rLb_5.TabIndex = 89
        Me.rLb_5.Text = "CLIENTE"
        Me.rLb_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_5.Visible = False
        '
        'CB_2
        '
        Me.CB_2.CausesValidation = False
        Me.CB_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_2.FormattingEnabled = True
        Me.CB_2.Location = New System.Drawing.Point(383, 22)
        Me.CB_2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CB_2.Name = "CB_2"
        Me.CB_2.Size = New System.Drawing.Size(440, 26)
        Me.CB_2.TabIndex = 81
        '
        'CB_1
        '
        Me.CB_1.CausesValidation = False
        Me.CB_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_1.FormattingEnabled = True
        Me.CB_1.Location = New System.Drawing.Point(111, 22)
        Me.CB_1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CB_1.Name = "CB_1"
        Me.CB_1.Size = New System.Drawing.Size(263, 26)
        Me.CB_1.TabIndex = 80
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.Location = New System.Drawing.Point(0, 156)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView1.RowHeadersWidth = 51
        Me.DataGridView1.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.Size = New System.Drawing.Size(1603, 535)
        Me.DataGridView1.TabIndex = 87
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(1179, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(349, 69)
        Me.Label1.TabIndex = 95
        Me.Label1.Text = "INMOVILIZAR PANELES ALT + N"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rLb_4
        '
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(996, 0)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(156, 22)
        Me.rLb_4.TabIndex = 101
        Me.rLb_4.Text = "FECHA FINAL"
        Me.rLb_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(835, 0)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(153, 22)
        Me.rLb_3.TabIndex = 102
        Me.rLb_3.Text = "FECHA INICIAL"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_2
        '
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(383, 0)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(441, 22)
        Me.rLb_2.TabIndex = 99
        Me.rLb_2.Text = "NOMBRE DEL REPORTE"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_1
        '
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(111, 0)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(264, 22)
        Me.rLb_1.TabIndex = 100
        Me.rLb_1.Text = "REPORTE CLASE"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button5
        '
        Me.Button5.BackgroundImage = My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(53, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(53, 49)
        Me.Button5.TabIndex = 92
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'Lb_2
        '
        Me.Lb_2.BackColor = System.Drawing.Color.White
        Me.Lb_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_2.Location = New System.Drawing.Point(0, 48)
        Me.Lb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_2.Name = "Lb_2"
        Me.Lb_2.Size = New System.Drawing.Size(106, 25)
        Me.Lb_2.TabIndex = 103
        Me.Lb_2.Text = "24:24:21 PM"
        Me.Lb_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintDocument2
        '
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(861, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 14)
        Me.Label2.TabIndex = 104
        Me.Label2.Text = "DD/MM/AAAA"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(1027, 52)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 14)
        Me.Label3.TabIndex = 104
        Me.Label3.Text = "DD/MM/AAAA"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.Icon_Microsoft_Excel
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(1167, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(72, 65)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 105
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Image = My.Resources.Resources.CysaRioLogo
        Me.PictureBox2.Location = New System.Drawing.Point(1385, 110)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(212, 42)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 106
        Me.PictureBox2.TabStop = False
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 156)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1593, 4)
        Me.ProgressBar1.TabIndex = 107
        Me.ProgressBar1.UseWaitCursor = True
        Me.ProgressBar1.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gray
        Me.Button1.Enabled = False
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(1137, 105)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(117, 49)
        Me.Button1.TabIndex = 97
        Me.Button1.Text = "CANCELAR"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        Me.BackgroundWorker2.WorkerSupportsCancellation = True
        '
        'Chart1
        '
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(383, 163)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(300, 300)
        Me.Chart1.TabIndex = 108
        Me.Chart1.Text = "Chart1"
        Me.Chart1.Visible = False
        '
        'REPORTES
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1603, 692)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Lb_2)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.rrLbx_32)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.Lb_9)
        Me.Controls.Add(Me.Lb_8)
        Me.Controls.Add(Me.TB_7)
        Me.Controls.Add(Me.TB_5)
        Me.Controls.Add(Me.TB_3)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.rLb_7)
        Me.Controls.Add(Me.rLb_5)
        Me.Controls.Add(Me.CB_2)
        Me.Controls.Add(Me.CB_1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "REPORTES"
        Me.Text = "REPORTES"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
