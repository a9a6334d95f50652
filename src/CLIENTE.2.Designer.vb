Partial Class CLIENTE
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CLIENTE))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rLb_43 = New System.Windows.Forms.Label()
        Me.TB_43 = New System.Windows.Forms.TextBox()
        Me.rLb_44 = New System.Windows.Forms.Label()
        Me.TB_44 = New System.Windows.Forms.TextBox()
        Me.rLb_45 = New System.Windows.Forms.Label()
        Me.TB_45 = New System.Windows.Forms.TextBox()
        Me.Lb_3 = New System.Windows.Forms.Label()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.rrLbx_3 = New System.Windows.Forms.ListView()
        Me.TB_14 = New System.Windows.Forms.TextBox()
        Me.rLb_14 = New System.Windows.Forms.Label()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.rLb_4 = New System.Windows.Forms.Label()
        Me.TB_4 = New System.Windows.Forms.TextBox()
        Me.rLb_5 = New System.Windows.Forms.Label()
        Me.TB_5 = New System.Windows.Forms.TextBox()
        Me.rLb_6 = New System.Windows.Forms.Label()
        Me.TB_6 = New System.Windows.Forms.TextBox()
        Me.rLb_7 = New System.Windows.Forms.Label()
        Me.TB_7 = New System.Windows.Forms.TextBox()
        Me.rLb_8 = New System.Windows.Forms.Label()
        Me.TB_8 = New System.Windows.Forms.TextBox()
        Me.rLb_9 = New System.Windows.Forms.Label()
        Me.TB_9 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CB_30 = New System.Windows.Forms.ComboBox()
        Me.rLb_30 = New System.Windows.Forms.Label()
        Me.rLb_11 = New System.Windows.Forms.Label()
        Me.TB_11 = New System.Windows.Forms.TextBox()
        Me.rLb_21 = New System.Windows.Forms.Label()
        Me.Lb_21 = New System.Windows.Forms.Label()
        Me.rLb_31 = New System.Windows.Forms.Label()
        Me.CB_31 = New System.Windows.Forms.ComboBox()
        Me.rChB_1 = New System.Windows.Forms.CheckBox()
        Me.rLb_12 = New System.Windows.Forms.Label()
        Me.TB_12 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.rLb_15 = New System.Windows.Forms.Label()
        Me.TB_15 = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.rLb_16 = New System.Windows.Forms.Label()
        Me.TB_16 = New System.Windows.Forms.TextBox()
        Me.rLb_17 = New System.Windows.Forms.Label()
        Me.TB_17 = New System.Windows.Forms.TextBox()
        Me.rLb_18 = New System.Windows.Forms.Label()
        Me.TB_18 = New System.Windows.Forms.TextBox()
        Me.rLb_19 = New System.Windows.Forms.Label()
        Me.TB_19 = New System.Windows.Forms.TextBox()
        Me.TB_20 = New System.Windows.Forms.TextBox()
        Me.rLb_20 = New System.Windows.Forms.Label()
        Me.rLb_22 = New System.Windows.Forms.Label()
        Me.TB_22 = New System.Windows.Forms.TextBox()
        Me.rLb_23 = New System.Windows.Forms.Label()
        Me.TB_23 = New System.Windows.Forms.TextBox()
        Me.rLb_24 = New System.Windows.Forms.Label()
        Me.TB_24 = New System.Windows.Forms.TextBox()
        Me.rLb_33 = New System.Windows.Forms.Label()
        Me.CB_32 = New System.Windows.Forms.ComboBox()
        Me.rLb_32 = New System.Windows.Forms.Label()
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.CB_33 = New System.Windows.Forms.ComboBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.rLb_25 = New System.Windows.Forms.Label()
        Me.TB_25 = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TB_34 = New System.Windows.Forms.TextBox()
        Me.rLb_34 = New System.Windows.Forms.Label()
        Me.rLb_35 = New System.Windows.Forms.Label()
        Me.TB_35 = New System.Windows.Forms.TextBox()
        Me.rLb_36 = New System.Windows.Forms.Label()
        Me.TB_36 = New System.Windows.Forms.TextBox()
        Me.rLb_37 = New System.Windows.Forms.Label()
        Me.TB_37 = New System.Windows.Forms.TextBox()
        Me.rLb_38 = New System.Windows.Forms.Label()
        Me.TB_38 = New System.Windows.Forms.TextBox()
        Me.rLb_39 = New System.Windows.Forms.Label()
        Me.TB_39 = New System.Windows.Forms.TextBox()
        Me.rLb_40 = New System.Windows.Forms.Label()
        Me.TB_40 = New System.Windows.Forms.TextBox()
        Me.rLb_41 = New System.Windows.Forms.Label()
        Me.TB_41 = New System.Windows.Forms.TextBox()
        Me.rLb_42 = New System.Windows.Forms.Label()
        Me.CB_42 = New System.Windows.Forms.ComboBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.rLb_46 = New System.Windows.Forms.Label()
        Me.CB_46 = New System.Windows.Forms.ComboBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.rLb_47 = New System.Windows.Forms.Label()
        Me.CB_47 = New System.Windows.Forms.ComboBox()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.TB_48 = New System.Windows.Forms.TextBox()
        Me.rLb_48 = New System.Windows.Forms.Label()
        Me.rLb_49 = New System.Windows.Forms.Label()
        Me.TB_49 = New System.Windows.Forms.TextBox()
        Me.rLb_50 = New System.Windows.Forms.Label()
        Me.TB_50 = New System.Windows.Forms.TextBox()
        Me.rLb_51 = New System.Windows.Forms.Label()
        Me.TB_51 = New System.Windows.Forms.TextBox()
        Me.Lb_52 = New System.Windows.Forms.Label()
        Me.rLb_52 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 300
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'rLb_43
        '
        Me.rLb_43.AccessibleDescription = ""
        Me.rLb_43.AccessibleName = ""
        Me.rLb_43.BackColor = System.Drawing.Color.Transparent
        Me.rLb_43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_43.Location = New System.Drawing.Point(803, 89)
        Me.rLb_43.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_43.Name = "rLb_43"
        Me.rLb_43.Size = New System.Drawing.Size(55, 19)
        Me.rLb_43.TabIndex = 157
        Me.rLb_43.Text = "%Rte Fuente"
        Me.rLb_43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.rLb_43, "Porcentaje de retención en la fuente que se aplicará en el momento de llamar el c" &
        "liente en la factura.")
        Me.rLb_43.Visible = False
        '
        'TB_43
        '
        Me.TB_43.AccessibleDescription = ""
        Me.TB_43.AccessibleName = ""
        Me.TB_43.AllowDrop = True
        Me.TB_43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_43.Location = New System.Drawing.Point(803, 109)
        Me.TB_43.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_43.Name = "TB_43"
        Me.TB_43.Size = New System.Drawing.Size(55, 26)
        Me.TB_43.TabIndex = 156
        Me.TB_43.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TB_43, "Porcentaje de retención en la fuente que se aplicará en el momento de llamar el c" &
        "liente en la factura.")
        Me.TB_43.Visible = False
        '
        'rLb_44
        '
        Me.rLb_44.AccessibleDescription = ""
        Me.rLb_44.AccessibleName = ""
        Me.rLb_44.BackColor = System.Drawing.Color.Transparent
        Me.rLb_44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_44.Location = New System.Drawing.Point(807, 140)
        Me.rLb_44.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_44.Name = "rLb_44"
        Me.rLb_44.Size = New System.Drawing.Size(68, 19)
        Me.rLb_44.TabIndex = 157
        Me.rLb_44.Text = "%Rte IVA"
        Me.rLb_44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.rLb_44, "Porcentaje de retención del IVA que se aplicará en el momento de llamar el client" &
        "e en la factura.")
        Me.rLb_44.Visible = False
        '
        'TB_44
        '
        Me.TB_44.AccessibleDescription = ""
        Me.TB_44.AccessibleName = ""
        Me.TB_44.AllowDrop = True
        Me.TB_44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_44.Location = New System.Drawing.Point(807, 160)
        Me.TB_44.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_44.Name = "TB_44"
        Me.TB_44.Size = New System.Drawing.Size(68, 26)
        Me.TB_44.TabIndex = 156
        Me.TB_44.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TB_44, "Porcentaje de retención del IVA que se aplicará en el momento de llamar el client" &
        "e en la factura.")
        Me.TB_44.Visible = False
        '
        'rLb_45
        '
        Me.rLb_45.AccessibleDescription = ""
        Me.rLb_45.AccessibleName = ""
        Me.rLb_45.BackColor = System.Drawing.Color.Transparent
        Me.rLb_45.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_45.Location = New System.Drawing.Point(811, 196)
        Me.rLb_45.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_45.Name = "rLb_45"
        Me.rLb_45.Size = New System.Drawing.Size(64, 19)
        Me.rLb_45.TabIndex = 157
        Me.rLb_45.Text = "%Rte ICA"
        Me.rLb_45.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.rLb_45, "valor por mil de retención del ICA que se aplicará en el momento de llamar el cli" &
        "ente en la factura.")
        Me.rLb_45.Visible = False
        '
        'TB_45
        '
        Me.TB_45.AccessibleDescription = ""
        Me.TB_45.AccessibleName = ""
        Me.TB_45.AllowDrop = True
        Me.TB_45.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_45.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_45.Location = New System.Drawing.Point(811, 216)
        Me.TB_45.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_45.Name = "TB_45"
        Me.TB_45.Size = New System.Drawing.Size(64, 26)
        Me.TB_45.TabIndex = 156
        Me.TB_45.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TB_45, "valor por mil de retención del ICA que se aplicará en el momento de llamar el cli" &
        "ente en la factura.")
        Me.TB_45.Visible = False
        '
        'Lb_3
        '
        Me.Lb_3.BackColor = System.Drawing.Color.Transparent
        Me.Lb_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_3.Location = New System.Drawing.Point(345, 30)
        Me.Lb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_3.Name = "Lb_3"
        Me.Lb_3.Size = New System.Drawing.Size(188, 25)
        Me.Lb_3.TabIndex = 154
        Me.Lb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_3.Visible = False
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(345, 11)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(188, 19)
        Me.rLb_3.TabIndex = 153
        Me.rLb_3.Text = "FECHA"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_3.Visible = False
        '
        'rrLbx_3
        '
        Me.rrLbx_3.BackColor = System.Drawing.Color.Wheat
        Me.rrLbx_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_3.FullRowSelect = True
        Me.rrLbx_3.HideSelection = False
        Me.rrLbx_3.Location = New System.Drawing.Point(200, 257)
        Me.rrLbx_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_3.MultiSelect = False
        Me.rrLbx_3.Name = "rrLbx_3"
        Me.rrLbx_3.ShowItemToolTips = True
        Me.rrLbx_3.Size = New System.Drawing.Size(211, 155)
        Me.rrLbx_3.TabIndex = 155
        Me.rrLbx_3.UseCompatibleStateImageBehavior = False
        Me.rrLbx_3.View = System.Windows.Forms.View.Details
        Me.rrLbx_3.Visible = False
        '
        'TB_14
        '
        Me.TB_14.AccessibleDescription = ""
        Me.TB_14.AccessibleName = ""
        Me.TB_14.AllowDrop = True
        Me.TB_14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_14.Location = New System.Drawing.Point(87, 160)
        Me.TB_14.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_14.Name = "TB_14"
        Me.TB_14.Size = New System.Drawing.Size(304, 26)
        Me.TB_14.TabIndex = 156
        Me.TB_14.Visible = False
        '
        'rLb_14
        '
        Me.rLb_14.AccessibleDescription = ""
        Me.rLb_14.AccessibleName = ""
        Me.rLb_14.BackColor = System.Drawing.Color.Transparent
        Me.rLb_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_14.Location = New System.Drawing.Point(87, 141)
        Me.rLb_14.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_14.Name = "rLb_14"
        Me.rLb_14.Size = New System.Drawing.Size(304, 19)
        Me.rLb_14.TabIndex = 157
        Me.rLb_14.Text = "DESCRIPCION PPAL"
        Me.rLb_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_14.Visible = False
        '
        'rLb_1
        '
        Me.rLb_1.AccessibleDescription = ""
        Me.rLb_1.AccessibleName = ""
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(9, 96)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(89, 19)
        Me.rLb_1.TabIndex = 157
        Me.rLb_1.Text = "DE"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_1.Visible = False
        '
        'TB_1
        '
        Me.TB_1.AccessibleDescription = ""
        Me.TB_1.AccessibleName = ""
        Me.TB_1.AllowDrop = True
        Me.TB_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(9, 115)
        Me.TB_1.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(89, 26)
        Me.TB_1.TabIndex = 156
        Me.TB_1.Visible = False
        '
        'rLb_2
        '
        Me.rLb_2.AccessibleDescription = ""
        Me.rLb_2.AccessibleName = ""
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(105, 96)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(55, 19)
        Me.rLb_2.TabIndex = 157
        Me.rLb_2.Text = "DE"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_2.Visible = False
        '
        'TB_2
        '
        Me.TB_2.AccessibleDescription = ""
        Me.TB_2.AccessibleName = ""
        Me.TB_2.AllowDrop = True
        Me.TB_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_2.Location = New System.Drawing.Point(105, 115)
        Me.TB_2.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_2.Name = "TB_2"
        Me.TB_2.Size = New System.Drawing.Size(55, 26)
        Me.TB_2.TabIndex = 156
        Me.TB_2.Visible = False
        '
        'rLb_4
        '
        Me.rLb_4.AccessibleDescription = ""
        Me.rLb_4.AccessibleName = ""
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(171, 96)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(55, 19)
        Me.rLb_4.TabIndex = 157
        Me.rLb_4.Text = "DE"
        Me.rLb_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_4.Visible = False
        '
        'TB_4
        '
        Me.TB_4.AccessibleDescription = ""
        Me.TB_4.AccessibleName = ""
        Me.TB_4.AllowDrop = True
        Me.TB_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_4.Location = New System.Drawing.Point(171, 115)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(55, 26)
        Me.TB_4.TabIndex = 156
        Me.TB_4.Visible = False
        '
        'rLb_5
        '
        Me.rLb_5.AccessibleDescription = ""
        Me.rLb_5.AccessibleName = ""
        Me.rLb_5.BackColor = System.Drawing.Color.Transparent
        Me.rLb_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_5.Location = New System.Drawing.Point(235, 96)
        Me.rLb_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_5.Name = "rLb_5"
        Me.rLb_5.Size = New System.Drawing.Size(55, 19)
        Me.rLb_5.TabIndex = 157
        Me.rLb_5.Text = "DE"
        Me.rLb_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_5.Visible = False
        '
        'TB_5
        '
        Me.TB_5.AccessibleDescription = ""
        Me.TB_5.AccessibleName = ""
        Me.TB_5.AllowDrop = True
        Me.TB_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_5.Location = New System.Drawing.Point(235, 115)
        Me.TB_5.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_5.Name = "TB_5"
        Me.TB_5.Size = New System.Drawing.Size(55, 26)
        Me.TB_5.TabIndex = 156
        Me.TB_5.Visible = False
        '
        'rLb_6
        '
        Me.rLb_6.AccessibleDescription = ""
        Me.rLb_6.AccessibleName = ""
        Me.rLb_6.BackColor = System.Drawing.Color.Transparent
        Me.rLb_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_6.Location = New System.Drawing.Point(301, 96)
        Me.rLb_6.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_6.Name = "rLb_6"
        Me.rLb_6.Size = New System.Drawing.Size(55, 19)
        Me.rLb_6.TabIndex = 157
        Me.rLb_6.Text = "DE"
        Me.rLb_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_6.Visible = False
        '
        'TB_6
        '
        Me.TB_6.AccessibleDescription = ""
        Me.TB_6.AccessibleName = ""
        Me.TB_6.AllowDrop = True
        Me.TB_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_6.Location = New System.Drawing.Point(301, 115)
        Me.TB_6.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_6.Name = "TB_6"
        Me.TB_6.Size = New System.Drawing.Size(55, 26)
        Me.TB_6.TabIndex = 156
        Me.TB_6.Visible = False
        '
        'rLb_7
        '
        Me.rLb_7.AccessibleDescription = ""
        Me.rLb_7.AccessibleName = ""
        Me.rLb_7.BackColor = System.Drawing.Color.Transparent
        Me.rLb_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_7.Location = New System.Drawing.Point(370, 96)
        Me.rLb_7.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_7.Name = "rLb_7"
        Me.rLb_7.Size = New System.Drawing.Size(55, 19)
        Me.rLb_7.TabIndex = 157
        Me.rLb_7.Text = "DE"
        Me.rLb_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_7.Visible = False
        '
        'TB_7
        '
        Me.TB_7.AccessibleDescription = ""
        Me.TB_7.AccessibleName = ""
        Me.TB_7.AllowDrop = True
        Me.TB_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_7.Location = New System.Drawing.Point(370, 115)
        Me.TB_7.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_7.Name = "TB_7"
        Me.TB_7.Size = New System.Drawing.Size(55, 26)
        Me.TB_7.TabIndex = 156
        Me.TB_7.Visible = False
        '
        'rLb_8
        '
        Me.rLb_8.AccessibleDescription = ""
        Me.rLb_8.AccessibleName = ""
        Me.rLb_8.BackColor = System.Drawing.Color.Transparent
        Me.rLb_8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_8.Location = New System.Drawing.Point(439, 142)
        Me.rLb_8.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_8.Name = "rLb_8"
        Me.rLb_8.Size = New System.Drawing.Size(160, 19)
        Me.rLb_8.TabIndex = 157
        Me.rLb_8.Text = "TB_8 REFERENCIA"
        Me.rLb_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_8.Visible = False
        '
        'TB_8
        '
        Me.TB_8.AccessibleDescription = ""
        Me.TB_8.AccessibleName = ""
        Me.TB_8.AllowDrop = True
        Me.TB_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_8.Location = New System.Drawing.Point(439, 161)
        Me.TB_8.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_8.Name = "TB_8"
        Me.TB_8.Size = New System.Drawing.Size(160, 26)
        Me.TB_8.TabIndex = 156
        Me.TB_8.Visible = False
        '
        'rLb_9
        '
        Me.rLb_9.AccessibleDescription = ""
        Me.rLb_9.AccessibleName = ""
        Me.rLb_9.BackColor = System.Drawing.Color.Transparent
        Me.rLb_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_9.Location = New System.Drawing.Point(500, 96)
        Me.rLb_9.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_9.Name = "rLb_9"
        Me.rLb_9.Size = New System.Drawing.Size(55, 19)
        Me.rLb_9.TabIndex = 157
        Me.rLb_9.Text = "DE"
        Me.rLb_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_9.Visible = False
        '
        'TB_9
        '
        Me.TB_9.AccessibleDescription = ""
        Me.TB_9.AccessibleName = ""
        Me.TB_9.AllowDrop = True
        Me.TB_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_9.Location = New System.Drawing.Point(500, 115)
        Me.TB_9.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_9.Name = "TB_9"
        Me.TB_9.Size = New System.Drawing.Size(55, 26)
        Me.TB_9.TabIndex = 156
        Me.TB_9.Visible = False
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(87, 206)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(304, 19)
        Me.rLb_10.TabIndex = 157
        Me.rLb_10.Text = "DESCRIPCION PPAL"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_10.Visible = False
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(87, 235)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(304, 20)
        Me.TB_10.TabIndex = 156
        Me.TB_10.Visible = False
        '
        'Button10
        '
        Me.Button10.BackgroundImage = My.Resources.Resources.imprimir
        Me.Button10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button10.Location = New System.Drawing.Point(160, 0)
        Me.Button10.Margin = New System.Windows.Forms.Padding(0)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(40, 40)
        Me.Button10.TabIndex = 152
        Me.Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackgroundImage = My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(200, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 40)
        Me.Button5.TabIndex = 151
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImage = My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(120, 0)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button4.TabIndex = 147
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackgroundImage = My.Resources.Resources.anular
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(80, 0)
        Me.Button3.Margin = New System.Windows.Forms.Padding(0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 40)
        Me.Button3.TabIndex = 148
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackgroundImage = My.Resources.Resources.limpiar
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Location = New System.Drawing.Point(40, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 40)
        Me.Button2.TabIndex = 149
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button1.BackgroundImage = My.Resources.Resources.recuperar
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Green
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 40)
        Me.Button1.TabIndex = 150
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CB_30
        '
        Me.CB_30.CausesValidation = False
        Me.CB_30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_30.FormattingEnabled = True
        Me.CB_30.Location = New System.Drawing.Point(425, 279)
        Me.CB_30.MaxLength = 25
        Me.CB_30.Name = "CB_30"
        Me.CB_30.Size = New System.Drawing.Size(35, 26)
        Me.CB_30.TabIndex = 159
        Me.CB_30.Visible = False
        '
        'rLb_30
        '
        Me.rLb_30.AccessibleDescription = ""
        Me.rLb_30.AccessibleName = ""
        Me.rLb_30.BackColor = System.Drawing.Color.Transparent
        Me.rLb_30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_30.Location = New System.Drawing.Point(422, 257)
        Me.rLb_30.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_30.Name = "rLb_30"
        Me.rLb_30.Size = New System.Drawing.Size(40, 19)
        Me.rLb_30.TabIndex = 158
        Me.rLb_30.Text = "D"
        Me.rLb_30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_30.Visible = False
        '
        'rLb_11
        '
        Me.rLb_11.AccessibleDescription = ""
        Me.rLb_11.AccessibleName = ""
        Me.rLb_11.BackColor = System.Drawing.Color.Transparent
        Me.rLb_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_11.Location = New System.Drawing.Point(406, 206)
        Me.rLb_11.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_11.Name = "rLb_11"
        Me.rLb_11.Size = New System.Drawing.Size(304, 19)
        Me.rLb_11.TabIndex = 157
        Me.rLb_11.Text = "DESCRIPCION PPAL"
        Me.rLb_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_11.Visible = False
        '
        'TB_11
        '
        Me.TB_11.AccessibleDescription = ""
        Me.TB_11.AccessibleName = ""
        Me.TB_11.AllowDrop = True
        Me.TB_11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_11.Location = New System.Drawing.Point(406, 235)
        Me.TB_11.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_11.Multiline = True
        Me.TB_11.Name = "TB_11"
        Me.TB_11.Size = New System.Drawing.Size(304, 20)
        Me.TB_11.TabIndex = 156
        Me.TB_11.Visible = False
        '
        'rLb_21
        '
        Me.rLb_21.BackColor = System.Drawing.Color.Transparent
        Me.rLb_21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_21.Location = New System.Drawing.Point(533, 11)
        Me.rLb_21.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_21.Name = "rLb_21"
        Me.rLb_21.Size = New System.Drawing.Size(188, 19)
        Me.rLb_21.TabIndex = 153
        Me.rLb_21.Text = "FECHA"
        Me.rLb_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_21.Visible = False
        '
        'Lb_21
        '
        Me.Lb_21.BackColor = System.Drawing.Color.Transparent
        Me.Lb_21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_21.Location = New System.Drawing.Point(533, 30)
        Me.Lb_21.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_21.Name = "Lb_21"
        Me.Lb_21.Size = New System.Drawing.Size(188, 25)
        Me.Lb_21.TabIndex = 154
        Me.Lb_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_21.Visible = False
        '
        'rLb_31
        '
        Me.rLb_31.AccessibleDescription = ""
        Me.rLb_31.AccessibleName = ""
        Me.rLb_31.BackColor = System.Drawing.Color.Transparent
        Me.rLb_31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_31.Location = New System.Drawing.Point(463, 257)
        Me.rLb_31.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_31.Name = "rLb_31"
        Me.rLb_31.Size = New System.Drawing.Size(40, 19)
        Me.rLb_31.TabIndex = 158
        Me.rLb_31.Text = "D"
        Me.rLb_31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_31.Visible = False
        '
        'CB_31
        '
        Me.CB_31.CausesValidation = False
        Me.CB_31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_31.FormattingEnabled = True
        Me.CB_31.Location = New System.Drawing.Point(466, 279)
        Me.CB_31.MaxLength = 25
        Me.CB_31.Name = "CB_31"
        Me.CB_31.Size = New System.Drawing.Size(35, 26)
        Me.CB_31.TabIndex = 159
        Me.CB_31.Visible = False
        '
        'rChB_1
        '
        Me.rChB_1.AutoSize = True
        Me.rChB_1.BackColor = System.Drawing.Color.Transparent
        Me.rChB_1.Location = New System.Drawing.Point(767, 30)
        Me.rChB_1.Name = "rChB_1"
        Me.rChB_1.Size = New System.Drawing.Size(81, 17)
        Me.rChB_1.TabIndex = 604
        Me.rChB_1.Text = "CheckBox1"
        Me.rChB_1.UseVisualStyleBackColor = False
        Me.rChB_1.Visible = False
        '
        'rLb_12
        '
        Me.rLb_12.AccessibleDescription = ""
        Me.rLb_12.AccessibleName = ""
        Me.rLb_12.BackColor = System.Drawing.Color.Transparent
        Me.rLb_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_12.Location = New System.Drawing.Point(699, 261)
        Me.rLb_12.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_12.Name = "rLb_12"
        Me.rLb_12.Size = New System.Drawing.Size(176, 19)
        Me.rLb_12.TabIndex = 157
        Me.rLb_12.Text = "TB_12 PARA FECHA"
        Me.rLb_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_12.Visible = False
        '
        'TB_12
        '
        Me.TB_12.AccessibleDescription = ""
        Me.TB_12.AccessibleName = ""
        Me.TB_12.AllowDrop = True
        Me.TB_12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_12.Location = New System.Drawing.Point(699, 280)
        Me.TB_12.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_12.Name = "TB_12"
        Me.TB_12.Size = New System.Drawing.Size(176, 26)
        Me.TB_12.TabIndex = 156
        Me.TB_12.Visible = False
        '
        'Button6
        '
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(0, 482)
        Me.Button6.Margin = New System.Windows.Forms.Padding(0)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(382, 40)
        Me.Button6.TabIndex = 606
        Me.Button6.Text = "Agregar Precios x Cliente"
        Me.Button6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'rLb_15
        '
        Me.rLb_15.AccessibleDescription = ""
        Me.rLb_15.AccessibleName = ""
        Me.rLb_15.BackColor = System.Drawing.Color.Transparent
        Me.rLb_15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_15.Location = New System.Drawing.Point(570, 96)
        Me.rLb_15.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_15.Name = "rLb_15"
        Me.rLb_15.Size = New System.Drawing.Size(55, 19)
        Me.rLb_15.TabIndex = 157
        Me.rLb_15.Text = "DE"
        Me.rLb_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_15.Visible = False
        '
        'TB_15
        '
        Me.TB_15.AccessibleDescription = ""
        Me.TB_15.AccessibleName = ""
        Me.TB_15.AllowDrop = True
        Me.TB_15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_15.Location = New System.Drawing.Point(570, 115)
        Me.TB_15.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_15.Name = "TB_15"
        Me.TB_15.Size = New System.Drawing.Size(55, 26)
        Me.TB_15.TabIndex = 156
        Me.TB_15.Visible = False
        '
        'Button7
        '
        Me.Button7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(574, 482)
        Me.Button7.Margin = New System.Windows.Forms.Padding(0)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(202, 40)
        Me.Button7.TabIndex = 606
        Me.Button7.Text = "Contactos"
        Me.Button7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button8
        '
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(382, 482)
        Me.Button8.Margin = New System.Windows.Forms.Padding(0)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(202, 40)
        Me.Button8.TabIndex = 606
        Me.Button8.Text = "Sitios de Envío"
        Me.Button8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'rLb_16
        '
        Me.rLb_16.AccessibleDescription = ""
        Me.rLb_16.AccessibleName = ""
        Me.rLb_16.BackColor = System.Drawing.Color.Transparent
        Me.rLb_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_16.Location = New System.Drawing.Point(636, 323)
        Me.rLb_16.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_16.Name = "rLb_16"
        Me.rLb_16.Size = New System.Drawing.Size(176, 19)
        Me.rLb_16.TabIndex = 157
        Me.rLb_16.Text = "TB_16 dirección"
        Me.rLb_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_16.Visible = False
        '
        'TB_16
        '
        Me.TB_16.AccessibleDescription = ""
        Me.TB_16.AccessibleName = ""
        Me.TB_16.AllowDrop = True
        Me.TB_16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_16.Location = New System.Drawing.Point(636, 342)
        Me.TB_16.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_16.Name = "TB_16"
        Me.TB_16.Size = New System.Drawing.Size(176, 26)
        Me.TB_16.TabIndex = 156
        Me.TB_16.Visible = False
        '
        'rLb_17
        '
        Me.rLb_17.AccessibleDescription = ""
        Me.rLb_17.AccessibleName = ""
        Me.rLb_17.BackColor = System.Drawing.Color.Transparent
        Me.rLb_17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_17.Location = New System.Drawing.Point(426, 323)
        Me.rLb_17.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_17.Name = "rLb_17"
        Me.rLb_17.Size = New System.Drawing.Size(189, 19)
        Me.rLb_17.TabIndex = 157
        Me.rLb_17.Text = "Ciudad_code"
        Me.rLb_17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_17.Visible = False
        '
        'TB_17
        '
        Me.TB_17.AccessibleDescription = ""
        Me.TB_17.AccessibleName = ""
        Me.TB_17.AllowDrop = True
        Me.TB_17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_17.Location = New System.Drawing.Point(426, 342)
        Me.TB_17.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_17.Name = "TB_17"
        Me.TB_17.Size = New System.Drawing.Size(189, 26)
        Me.TB_17.TabIndex = 156
        Me.TB_17.Visible = False
        '
        'rLb_18
        '
        Me.rLb_18.AccessibleDescription = ""
        Me.rLb_18.AccessibleName = ""
        Me.rLb_18.BackColor = System.Drawing.Color.Transparent
        Me.rLb_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_18.Location = New System.Drawing.Point(645, 388)
        Me.rLb_18.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_18.Name = "rLb_18"
        Me.rLb_18.Size = New System.Drawing.Size(176, 19)
        Me.rLb_18.TabIndex = 157
        Me.rLb_18.Text = "Dcto Comercial"
        Me.rLb_18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_18.Visible = False
        '
        'TB_18
        '
        Me.TB_18.AccessibleDescription = ""
        Me.TB_18.AccessibleName = ""
        Me.TB_18.AllowDrop = True
        Me.TB_18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_18.Location = New System.Drawing.Point(645, 407)
        Me.TB_18.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_18.Name = "TB_18"
        Me.TB_18.Size = New System.Drawing.Size(176, 26)
        Me.TB_18.TabIndex = 156
        Me.TB_18.Visible = False
        '
        'rLb_19
        '
        Me.rLb_19.AccessibleDescription = ""
        Me.rLb_19.AccessibleName = ""
        Me.rLb_19.BackColor = System.Drawing.Color.Transparent
        Me.rLb_19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_19.Location = New System.Drawing.Point(436, 377)
        Me.rLb_19.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_19.Name = "rLb_19"
        Me.rLb_19.Size = New System.Drawing.Size(189, 19)
        Me.rLb_19.TabIndex = 157
        Me.rLb_19.Text = "Dcto Comercial"
        Me.rLb_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_19.Visible = False
        '
        'TB_19
        '
        Me.TB_19.AccessibleDescription = ""
        Me.TB_19.AccessibleName = ""
        Me.TB_19.AllowDrop = True
        Me.TB_19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_19.Location = New System.Drawing.Point(436, 396)
        Me.TB_19.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_19.Name = "TB_19"
        Me.TB_19.Size = New System.Drawing.Size(189, 26)
        Me.TB_19.TabIndex = 156
        Me.TB_19.Visible = False
        '
        'TB_20
        '
        Me.TB_20.AccessibleDescription = ""
        Me.TB_20.AccessibleName = ""
        Me.TB_20.AllowDrop = True
        Me.TB_20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_20.Location = New System.Drawing.Point(633, 115)
        Me.TB_20.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_20.Multiline = True
        Me.TB_20.Name = "TB_20"
        Me.TB_20.Size = New System.Drawing.Size(55, 18)
        Me.TB_20.TabIndex = 607
        Me.TB_20.Visible = False
        '
        'rLb_20
        '
        Me.rLb_20.AccessibleDescription = ""
        Me.rLb_20.AccessibleName = ""
        Me.rLb_20.BackColor = System.Drawing.Color.Transparent
        Me.rLb_20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_20.Location = New System.Drawing.Point(633, 96)
        Me.rLb_20.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_20.Name = "rLb_20"
        Me.rLb_20.Size = New System.Drawing.Size(55, 19)
        Me.rLb_20.TabIndex = 608
        Me.rLb_20.Text = "DE"
        Me.rLb_20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_20.Visible = False
        '
        'rLb_22
        '
        Me.rLb_22.AccessibleDescription = ""
        Me.rLb_22.AccessibleName = ""
        Me.rLb_22.BackColor = System.Drawing.Color.Transparent
        Me.rLb_22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_22.Location = New System.Drawing.Point(704, 96)
        Me.rLb_22.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_22.Name = "rLb_22"
        Me.rLb_22.Size = New System.Drawing.Size(55, 19)
        Me.rLb_22.TabIndex = 157
        Me.rLb_22.Text = "DE"
        Me.rLb_22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_22.Visible = False
        '
        'TB_22
        '
        Me.TB_22.AccessibleDescription = ""
        Me.TB_22.AccessibleName = ""
        Me.TB_22.AllowDrop = True
        Me.TB_22.BackColor = System.Drawing.Color.White
        Me.TB_22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_22.Location = New System.Drawing.Point(704, 115)
        Me.TB_22.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_22.Name = "TB_22"
        Me.TB_22.Size = New System.Drawing.Size(55, 26)
        Me.TB_22.TabIndex = 156
        Me.TB_22.Visible = False
        '
        'rLb_23
        '
        Me.rLb_23.AccessibleDescription = ""
        Me.rLb_23.AccessibleName = ""
        Me.rLb_23.BackColor = System.Drawing.Color.Transparent
        Me.rLb_23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_23.Location = New System.Drawing.Point(666, 142)
        Me.rLb_23.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_23.Name = "rLb_23"
        Me.rLb_23.Size = New System.Drawing.Size(55, 19)
        Me.rLb_23.TabIndex = 157
        Me.rLb_23.Text = "DE"
        Me.rLb_23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_23.Visible = False
        '
        'TB_23
        '
        Me.TB_23.AccessibleDescription = ""
        Me.TB_23.AccessibleName = ""
        Me.TB_23.AllowDrop = True
        Me.TB_23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_23.Location = New System.Drawing.Point(666, 161)
        Me.TB_23.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_23.Name = "TB_23"
        Me.TB_23.Size = New System.Drawing.Size(55, 26)
        Me.TB_23.TabIndex = 156
        Me.TB_23.Visible = False
        '
        'rLb_24
        '
        Me.rLb_24.AccessibleDescription = ""
        Me.rLb_24.AccessibleName = ""
        Me.rLb_24.BackColor = System.Drawing.Color.Transparent
        Me.rLb_24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_24.Location = New System.Drawing.Point(736, 150)
        Me.rLb_24.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_24.Name = "rLb_24"
        Me.rLb_24.Size = New System.Drawing.Size(55, 19)
        Me.rLb_24.TabIndex = 157
        Me.rLb_24.Text = "DE"
        Me.rLb_24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_24.Visible = False
        '
        'TB_24
        '
        Me.TB_24.AccessibleDescription = ""
        Me.TB_24.AccessibleName = ""
        Me.TB_24.AllowDrop = True
        Me.TB_24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_24.Location = New System.Drawing.Point(736, 170)
        Me.TB_24.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_24.Name = "TB_24"
        Me.TB_24.Size = New System.Drawing.Size(55, 26)
        Me.TB_24.TabIndex = 156
        Me.TB_24.Visible = False
        '
        'rLb_33
        '
        Me.rLb_33.AccessibleDescription = ""
        Me.rLb_33.AccessibleName = ""
        Me.rLb_33.BackColor = System.Drawing.Color.Transparent
        Me.rLb_33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_33.Location = New System.Drawing.Point(544, 257)
        Me.rLb_33.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_33.Name = "rLb_33"
        Me.rLb_33.Size = New System.Drawing.Size(39, 19)
        Me.rLb_33.TabIndex = 157
        Me.rLb_33.Text = "DE"
        Me.rLb_33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_33.Visible = False
        '
        'CB_32
        '
        Me.CB_32.CausesValidation = False
        Me.CB_32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_32.FormattingEnabled = True
        Me.CB_32.Location = New System.Drawing.Point(507, 279)
        Me.CB_32.MaxLength = 25
        Me.CB_32.Name = "CB_32"
        Me.CB_32.Size = New System.Drawing.Size(35, 26)
        Me.CB_32.TabIndex = 610
        Me.CB_32.Visible = False
        '
        'rLb_32
        '
        Me.rLb_32.AccessibleDescription = ""
        Me.rLb_32.AccessibleName = ""
        Me.rLb_32.BackColor = System.Drawing.Color.Transparent
        Me.rLb_32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_32.Location = New System.Drawing.Point(504, 257)
        Me.rLb_32.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_32.Name = "rLb_32"
        Me.rLb_32.Size = New System.Drawing.Size(40, 19)
        Me.rLb_32.TabIndex = 609
        Me.rLb_32.Text = "D"
        Me.rLb_32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_32.Visible = False
        '
        'rLbx_2
        '
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(2, 262)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.MultiSelect = False
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(409, 145)
        Me.rLbx_2.TabIndex = 611
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        Me.rLbx_2.Visible = False
        '
        'CB_33
        '
        Me.CB_33.CausesValidation = False
        Me.CB_33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_33.FormattingEnabled = True
        Me.CB_33.Location = New System.Drawing.Point(548, 279)
        Me.CB_33.MaxLength = 25
        Me.CB_33.Name = "CB_33"
        Me.CB_33.Size = New System.Drawing.Size(35, 26)
        Me.CB_33.TabIndex = 612
        Me.CB_33.Visible = False
        '
        'Button9
        '
        Me.Button9.BackgroundImage = My.Resources.Resources.scaner
        Me.Button9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button9.Location = New System.Drawing.Point(724, 1)
        Me.Button9.Margin = New System.Windows.Forms.Padding(0)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(40, 40)
        Me.Button9.TabIndex = 152
        Me.Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'rLb_25
        '
        Me.rLb_25.AccessibleDescription = ""
        Me.rLb_25.AccessibleName = ""
        Me.rLb_25.BackColor = System.Drawing.Color.Transparent
        Me.rLb_25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_25.Location = New System.Drawing.Point(91, 42)
        Me.rLb_25.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_25.Name = "rLb_25"
        Me.rLb_25.Size = New System.Drawing.Size(55, 19)
        Me.rLb_25.TabIndex = 157
        Me.rLb_25.Text = "IVA"
        Me.rLb_25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_25.Visible = False
        '
        'TB_25
        '
        Me.TB_25.AccessibleDescription = ""
        Me.TB_25.AccessibleName = ""
        Me.TB_25.AllowDrop = True
        Me.TB_25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_25.Location = New System.Drawing.Point(91, 61)
        Me.TB_25.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_25.MaxLength = 5
        Me.TB_25.Name = "TB_25"
        Me.TB_25.Size = New System.Drawing.Size(55, 26)
        Me.TB_25.TabIndex = 156
        Me.TB_25.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.CysaRioLogo
        Me.PictureBox1.Location = New System.Drawing.Point(1063, 564)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(297, 59)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 620
        Me.PictureBox1.TabStop = False
        '
        'TB_34
        '
        Me.TB_34.AccessibleDescription = ""
        Me.TB_34.AccessibleName = ""
        Me.TB_34.AllowDrop = True
        Me.TB_34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_34.Location = New System.Drawing.Point(227, 451)
        Me.TB_34.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_34.Name = "TB_34"
        Me.TB_34.Size = New System.Drawing.Size(66, 26)
        Me.TB_34.TabIndex = 621
        Me.TB_34.Visible = False
        '
        'rLb_34
        '
        Me.rLb_34.AccessibleDescription = ""
        Me.rLb_34.AccessibleName = ""
        Me.rLb_34.BackColor = System.Drawing.Color.Transparent
        Me.rLb_34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_34.Location = New System.Drawing.Point(227, 432)
        Me.rLb_34.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_34.Name = "rLb_34"
        Me.rLb_34.Size = New System.Drawing.Size(66, 19)
        Me.rLb_34.TabIndex = 622
        Me.rLb_34.Text = "Ciudad"
        Me.rLb_34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_34.Visible = False
        '
        'rLb_35
        '
        Me.rLb_35.AccessibleDescription = ""
        Me.rLb_35.AccessibleName = ""
        Me.rLb_35.BackColor = System.Drawing.Color.Transparent
        Me.rLb_35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_35.Location = New System.Drawing.Point(293, 432)
        Me.rLb_35.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_35.Name = "rLb_35"
        Me.rLb_35.Size = New System.Drawing.Size(66, 19)
        Me.rLb_35.TabIndex = 622
        Me.rLb_35.Text = "dpto"
        Me.rLb_35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_35.Visible = False
        '
        'TB_35
        '
        Me.TB_35.AccessibleDescription = ""
        Me.TB_35.AccessibleName = ""
        Me.TB_35.AllowDrop = True
        Me.TB_35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_35.Location = New System.Drawing.Point(293, 451)
        Me.TB_35.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_35.Name = "TB_35"
        Me.TB_35.Size = New System.Drawing.Size(66, 26)
        Me.TB_35.TabIndex = 621
        Me.TB_35.Visible = False
        '
        'rLb_36
        '
        Me.rLb_36.AccessibleDescription = ""
        Me.rLb_36.AccessibleName = ""
        Me.rLb_36.BackColor = System.Drawing.Color.Transparent
        Me.rLb_36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_36.Location = New System.Drawing.Point(359, 432)
        Me.rLb_36.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_36.Name = "rLb_36"
        Me.rLb_36.Size = New System.Drawing.Size(66, 19)
        Me.rLb_36.TabIndex = 622
        Me.rLb_36.Text = "barrio"
        Me.rLb_36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_36.Visible = False
        '
        'TB_36
        '
        Me.TB_36.AccessibleDescription = ""
        Me.TB_36.AccessibleName = ""
        Me.TB_36.AllowDrop = True
        Me.TB_36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_36.Location = New System.Drawing.Point(359, 451)
        Me.TB_36.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_36.Name = "TB_36"
        Me.TB_36.Size = New System.Drawing.Size(66, 26)
        Me.TB_36.TabIndex = 621
        Me.TB_36.Visible = False
        '
        'rLb_37
        '
        Me.rLb_37.AccessibleDescription = ""
        Me.rLb_37.AccessibleName = ""
        Me.rLb_37.BackColor = System.Drawing.Color.Transparent
        Me.rLb_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_37.Location = New System.Drawing.Point(425, 432)
        Me.rLb_37.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_37.Name = "rLb_37"
        Me.rLb_37.Size = New System.Drawing.Size(66, 19)
        Me.rLb_37.TabIndex = 622
        Me.rLb_37.Text = "pais"
        Me.rLb_37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_37.Visible = False
        '
        'TB_37
        '
        Me.TB_37.AccessibleDescription = ""
        Me.TB_37.AccessibleName = ""
        Me.TB_37.AllowDrop = True
        Me.TB_37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_37.Location = New System.Drawing.Point(425, 451)
        Me.TB_37.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_37.Name = "TB_37"
        Me.TB_37.Size = New System.Drawing.Size(66, 26)
        Me.TB_37.TabIndex = 621
        Me.TB_37.Visible = False
        '
        'rLb_38
        '
        Me.rLb_38.AccessibleDescription = ""
        Me.rLb_38.AccessibleName = ""
        Me.rLb_38.BackColor = System.Drawing.Color.Transparent
        Me.rLb_38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_38.Location = New System.Drawing.Point(353, 515)
        Me.rLb_38.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_38.Name = "rLb_38"
        Me.rLb_38.Size = New System.Drawing.Size(29, 19)
        Me.rLb_38.TabIndex = 622
        Me.rLb_38.Text = "n1"
        Me.rLb_38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_38.Visible = False
        '
        'TB_38
        '
        Me.TB_38.AccessibleDescription = ""
        Me.TB_38.AccessibleName = ""
        Me.TB_38.AllowDrop = True
        Me.TB_38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_38.Location = New System.Drawing.Point(353, 534)
        Me.TB_38.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_38.Name = "TB_38"
        Me.TB_38.Size = New System.Drawing.Size(29, 26)
        Me.TB_38.TabIndex = 621
        Me.TB_38.Visible = False
        '
        'rLb_39
        '
        Me.rLb_39.AccessibleDescription = ""
        Me.rLb_39.AccessibleName = ""
        Me.rLb_39.BackColor = System.Drawing.Color.Transparent
        Me.rLb_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_39.Location = New System.Drawing.Point(382, 515)
        Me.rLb_39.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_39.Name = "rLb_39"
        Me.rLb_39.Size = New System.Drawing.Size(29, 19)
        Me.rLb_39.TabIndex = 622
        Me.rLb_39.Text = "n2"
        Me.rLb_39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_39.Visible = False
        '
        'TB_39
        '
        Me.TB_39.AccessibleDescription = ""
        Me.TB_39.AccessibleName = ""
        Me.TB_39.AllowDrop = True
        Me.TB_39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_39.Location = New System.Drawing.Point(382, 534)
        Me.TB_39.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_39.Name = "TB_39"
        Me.TB_39.Size = New System.Drawing.Size(29, 26)
        Me.TB_39.TabIndex = 621
        Me.TB_39.Visible = False
        '
        'rLb_40
        '
        Me.rLb_40.AccessibleDescription = ""
        Me.rLb_40.AccessibleName = ""
        Me.rLb_40.BackColor = System.Drawing.Color.Transparent
        Me.rLb_40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_40.Location = New System.Drawing.Point(411, 515)
        Me.rLb_40.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_40.Name = "rLb_40"
        Me.rLb_40.Size = New System.Drawing.Size(29, 19)
        Me.rLb_40.TabIndex = 622
        Me.rLb_40.Text = "a1"
        Me.rLb_40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_40.Visible = False
        '
        'TB_40
        '
        Me.TB_40.AccessibleDescription = ""
        Me.TB_40.AccessibleName = ""
        Me.TB_40.AllowDrop = True
        Me.TB_40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_40.Location = New System.Drawing.Point(411, 534)
        Me.TB_40.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_40.Name = "TB_40"
        Me.TB_40.Size = New System.Drawing.Size(29, 26)
        Me.TB_40.TabIndex = 621
        Me.TB_40.Visible = False
        '
        'rLb_41
        '
        Me.rLb_41.AccessibleDescription = ""
        Me.rLb_41.AccessibleName = ""
        Me.rLb_41.BackColor = System.Drawing.Color.Transparent
        Me.rLb_41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_41.Location = New System.Drawing.Point(440, 515)
        Me.rLb_41.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_41.Name = "rLb_41"
        Me.rLb_41.Size = New System.Drawing.Size(29, 19)
        Me.rLb_41.TabIndex = 622
        Me.rLb_41.Text = "a2"
        Me.rLb_41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_41.Visible = False
        '
        'TB_41
        '
        Me.TB_41.AccessibleDescription = ""
        Me.TB_41.AccessibleName = ""
        Me.TB_41.AllowDrop = True
        Me.TB_41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_41.Location = New System.Drawing.Point(440, 534)
        Me.TB_41.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_41.Name = "TB_41"
        Me.TB_41.Size = New System.Drawing.Size(29, 26)
        Me.TB_41.TabIndex = 621
        Me.TB_41.Visible = False
        '
        'rLb_42
        '
        Me.rLb_42.AccessibleDescription = ""
        Me.rLb_42.AccessibleName = ""
        Me.rLb_42.BackColor = System.Drawing.Color.Transparent
        Me.rLb_42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_42.Location = New System.Drawing.Point(473, 511)
        Me.rLb_42.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_42.Name = "rLb_42"
        Me.rLb_42.Size = New System.Drawing.Size(55, 19)
        Me.rLb_42.TabIndex = 157
        Me.rLb_42.Text = "DE"
        Me.rLb_42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_42.Visible = False
        '
        'CB_42
        '
        Me.CB_42.CausesValidation = False
        Me.CB_42.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_42.FormattingEnabled = True
        Me.CB_42.Items.AddRange(New Object() {"PERSONA NATURAL(CÉDULA)", "PERSONA TRIBUTARIA(NIT)", "CÉDULA", "PASAPORTE", "ID EXTRANJERA", "CÉDULA EXTRANJERÍA", "NIT OTRO PAÍS"})
        Me.CB_42.Location = New System.Drawing.Point(500, 530)
        Me.CB_42.MaxLength = 25
        Me.CB_42.Name = "CB_42"
        Me.CB_42.Size = New System.Drawing.Size(35, 26)
        Me.CB_42.TabIndex = 612
        Me.CB_42.Visible = False
        '
        'Button11
        '
        Me.Button11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button11.Location = New System.Drawing.Point(1182, 514)
        Me.Button11.Margin = New System.Windows.Forms.Padding(0)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(178, 40)
        Me.Button11.TabIndex = 606
        Me.Button11.Text = "Agregar Correo"
        Me.Button11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button11.UseVisualStyleBackColor = True
        Me.Button11.Visible = False
        '
        'rLb_46
        '
        Me.rLb_46.AccessibleDescription = ""
        Me.rLb_46.AccessibleName = ""
        Me.rLb_46.BackColor = System.Drawing.Color.Transparent
        Me.rLb_46.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_46.Location = New System.Drawing.Point(585, 257)
        Me.rLb_46.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_46.Name = "rLb_46"
        Me.rLb_46.Size = New System.Drawing.Size(88, 19)
        Me.rLb_46.TabIndex = 157
        Me.rLb_46.Text = "tip_impuesto"
        Me.rLb_46.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_46.Visible = False
        '
        'CB_46
        '
        Me.CB_46.CausesValidation = False
        Me.CB_46.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_46.FormattingEnabled = True
        Me.CB_46.Location = New System.Drawing.Point(589, 279)
        Me.CB_46.MaxLength = 25
        Me.CB_46.Name = "CB_46"
        Me.CB_46.Size = New System.Drawing.Size(84, 26)
        Me.CB_46.TabIndex = 612
        Me.CB_46.Visible = False
        '
        'Button12
        '
        Me.Button12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button12.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button12.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button12.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button12.Location = New System.Drawing.Point(1004, 514)
        Me.Button12.Margin = New System.Windows.Forms.Padding(0)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(178, 40)
        Me.Button12.TabIndex = 606
        Me.Button12.Text = "Agregar Logo"
        Me.Button12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button12.UseVisualStyleBackColor = True
        Me.Button12.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'rLb_47
        '
        Me.rLb_47.AccessibleDescription = ""
        Me.rLb_47.AccessibleName = ""
        Me.rLb_47.BackColor = System.Drawing.Color.Transparent
        Me.rLb_47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_47.Location = New System.Drawing.Point(819, 320)
        Me.rLb_47.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_47.Name = "rLb_47"
        Me.rLb_47.Size = New System.Drawing.Size(63, 19)
        Me.rLb_47.TabIndex = 157
        Me.rLb_47.Text = "PostalCode"
        Me.rLb_47.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_47.Visible = False
        '
        'CB_47
        '
        Me.CB_47.CausesValidation = False
        Me.CB_47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_47.FormattingEnabled = True
        Me.CB_47.Location = New System.Drawing.Point(823, 342)
        Me.CB_47.MaxLength = 25
        Me.CB_47.Name = "CB_47"
        Me.CB_47.Size = New System.Drawing.Size(59, 26)
        Me.CB_47.TabIndex = 612
        Me.CB_47.Visible = False
        '
        'Button13
        '
        Me.Button13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button13.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button13.BackgroundImage = My.Resources.Resources.click_settings2
        Me.Button13.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button13.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!)
        Me.Button13.ForeColor = System.Drawing.Color.Green
        Me.Button13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button13.Location = New System.Drawing.Point(1320, 18)
        Me.Button13.Margin = New System.Windows.Forms.Padding(0)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(40, 40)
        Me.Button13.TabIndex = 623
        Me.Button13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button13.UseVisualStyleBackColor = True
        Me.Button13.Visible = False
        '
        'TB_48
        '
        Me.TB_48.AccessibleDescription = ""
        Me.TB_48.AccessibleName = ""
        Me.TB_48.AllowDrop = True
        Me.TB_48.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_48.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_48.Location = New System.Drawing.Point(357, 74)
        Me.TB_48.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_48.Name = "TB_48"
        Me.TB_48.Size = New System.Drawing.Size(176, 26)
        Me.TB_48.TabIndex = 624
        Me.TB_48.Visible = False
        '
        'rLb_48
        '
        Me.rLb_48.AccessibleDescription = ""
        Me.rLb_48.AccessibleName = ""
        Me.rLb_48.BackColor = System.Drawing.Color.Transparent
        Me.rLb_48.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_48.Location = New System.Drawing.Point(357, 55)
        Me.rLb_48.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_48.Name = "rLb_48"
        Me.rLb_48.Size = New System.Drawing.Size(176, 19)
        Me.rLb_48.TabIndex = 625
        Me.rLb_48.Text = "TB_48 BRANDNAME"
        Me.rLb_48.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_48.Visible = False
        '
        'rLb_49
        '
        Me.rLb_49.AccessibleDescription = ""
        Me.rLb_49.AccessibleName = ""
        Me.rLb_49.BackColor = System.Drawing.Color.Transparent
        Me.rLb_49.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_49.Location = New System.Drawing.Point(548, 55)
        Me.rLb_49.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_49.Name = "rLb_49"
        Me.rLb_49.Size = New System.Drawing.Size(176, 19)
        Me.rLb_49.TabIndex = 625
        Me.rLb_49.Text = "TB_48 MODELNAME"
        Me.rLb_49.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_49.Visible = False
        '
        'TB_49
        '
        Me.TB_49.AccessibleDescription = ""
        Me.TB_49.AccessibleName = ""
        Me.TB_49.AllowDrop = True
        Me.TB_49.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_49.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_49.Location = New System.Drawing.Point(548, 74)
        Me.TB_49.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_49.Name = "TB_49"
        Me.TB_49.Size = New System.Drawing.Size(176, 26)
        Me.TB_49.TabIndex = 624
        Me.TB_49.Visible = False
        '
        'rLb_50
        '
        Me.rLb_50.AccessibleDescription = ""
        Me.rLb_50.AccessibleName = ""
        Me.rLb_50.BackColor = System.Drawing.Color.Transparent
        Me.rLb_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_50.Location = New System.Drawing.Point(146, 42)
        Me.rLb_50.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_50.Name = "rLb_50"
        Me.rLb_50.Size = New System.Drawing.Size(81, 19)
        Me.rLb_50.TabIndex = 157
        Me.rLb_50.Text = "precio 3"
        Me.rLb_50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_50.Visible = False
        '
        'TB_50
        '
        Me.TB_50.AccessibleDescription = ""
        Me.TB_50.AccessibleName = ""
        Me.TB_50.AllowDrop = True
        Me.TB_50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_50.Location = New System.Drawing.Point(146, 61)
        Me.TB_50.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_50.MaxLength = 20
        Me.TB_50.Name = "TB_50"
        Me.TB_50.Size = New System.Drawing.Size(81, 26)
        Me.TB_50.TabIndex = 156
        Me.TB_50.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_50.Visible = False
        '
        'rLb_51
        '
        Me.rLb_51.AccessibleDescription = ""
        Me.rLb_51.AccessibleName = ""
        Me.rLb_51.BackColor = System.Drawing.Color.Transparent
        Me.rLb_51.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_51.Location = New System.Drawing.Point(227, 42)
        Me.rLb_51.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_51.Name = "rLb_51"
        Me.rLb_51.Size = New System.Drawing.Size(95, 19)
        Me.rLb_51.TabIndex = 157
        Me.rLb_51.Text = "decto pto"
        Me.rLb_51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_51.Visible = False
        '
        'TB_51
        '
        Me.TB_51.AccessibleDescription = ""
        Me.TB_51.AccessibleName = ""
        Me.TB_51.AllowDrop = True
        Me.TB_51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_51.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_51.Location = New System.Drawing.Point(227, 61)
        Me.TB_51.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_51.MaxLength = 5
        Me.TB_51.Name = "TB_51"
        Me.TB_51.Size = New System.Drawing.Size(95, 26)
        Me.TB_51.TabIndex = 156
        Me.TB_51.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_51.Visible = False
        '
        'Lb_52
        '
        Me.Lb_52.BackColor = System.Drawing.Color.Transparent
        Me.Lb_52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_52.Location = New System.Drawing.Point(867, 432)
        Me.Lb_52.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_52.Name = "Lb_52"
        Me.Lb_52.Size = New System.Drawing.Size(83, 25)
        Me.Lb_52.TabIndex = 627
        Me.Lb_52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_52.Visible = False
        '
        'rLb_52
        '
        Me.rLb_52.BackColor = System.Drawing.Color.Transparent
        Me.rLb_52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_52.Location = New System.Drawing.Point(863, 412)
        Me.rLb_52.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_52.Name = "rLb_52"
        Me.rLb_52.Size = New System.Drawing.Size(83, 19)
        Me.rLb_52.TabIndex = 626
        Me.rLb_52.Text = "TOTAL"
        Me.rLb_52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_52.Visible = False
        '
        'CLIENTE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo20
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1362, 625)
        Me.Controls.Add(Me.Lb_52)
        Me.Controls.Add(Me.rLb_52)
        Me.Controls.Add(Me.TB_49)
        Me.Controls.Add(Me.rLb_49)
        Me.Controls.Add(Me.TB_48)
        Me.Controls.Add(Me.rLb_48)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.TB_37)
        Me.Controls.Add(Me.rLb_37)
        Me.Controls.Add(Me.TB_36)
        Me.Controls.Add(Me.rLb_36)
        Me.Controls.Add(Me.TB_35)
        Me.Controls.Add(Me.rLb_35)
        Me.Controls.Add(Me.TB_41)
        Me.Controls.Add(Me.rLb_41)
        Me.Controls.Add(Me.TB_40)
        Me.Controls.Add(Me.rLb_40)
        Me.Controls.Add(Me.TB_39)
        Me.Controls.Add(Me.rLb_39)
        Me.Controls.Add(Me.TB_38)
        Me.Controls.Add(Me.rLb_38)
        Me.Controls.Add(Me.TB_34)
        Me.Controls.Add(Me.rLb_34)
        Me.Controls.Add(Me.rrLbx_3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.CB_42)
        Me.Controls.Add(Me.CB_46)
        Me.Controls.Add(Me.CB_47)
        Me.Controls.Add(Me.CB_33)
        Me.Controls.Add(Me.rLbx_2)
        Me.Controls.Add(Me.CB_32)
        Me.Controls.Add(Me.rLb_32)
        Me.Controls.Add(Me.TB_20)
        Me.Controls.Add(Me.rLb_20)
        Me.Controls.Add(Me.rChB_1)
        Me.Controls.Add(Me.CB_31)
        Me.Controls.Add(Me.rLb_31)
        Me.Controls.Add(Me.CB_30)
        Me.Controls.Add(Me.rLb_30)
        Me.Controls.Add(Me.TB_19)
        Me.Controls.Add(Me.rLb_19)
        Me.Controls.Add(Me.TB_18)
        Me.Controls.Add(Me.rLb_18)
        Me.Controls.Add(Me.TB_17)
        Me.Controls.Add(Me.rLb_17)
        Me.Controls.Add(Me.TB_16)
        Me.Controls.Add(Me.rLb_16)
        Me.Controls.Add(Me.TB_12)
        Me.Controls.Add(Me.rLb_12)
        Me.Controls.Add(Me.TB_15)
        Me.Controls.Add(Me.rLb_15)
        Me.Controls.Add(Me.TB_9)
        Me.Controls.Add(Me.rLb_9)
        Me.Controls.Add(Me.TB_8)
        Me.Controls.Add(Me.rLb_8)
        Me.Controls.Add(Me.TB_45)
        Me.Controls.Add(Me.TB_44)
        Me.Controls.Add(Me.TB_43)
        Me.Controls.Add(Me.TB_24)
        Me.Controls.Add(Me.TB_23)
        Me.Controls.Add(Me.TB_22)
        Me.Controls.Add(Me.rLb_45)
        Me.Controls.Add(Me.rLb_42)
        Me.Controls.Add(Me.rLb_44)
        Me.Controls.Add(Me.TB_7)
        Me.Controls.Add(Me.rLb_46)
        Me.Controls.Add(Me.rLb_47)
        Me.Controls.Add(Me.rLb_43)
        Me.Controls.Add(Me.rLb_33)
        Me.Controls.Add(Me.rLb_24)
        Me.Controls.Add(Me.rLb_23)
        Me.Controls.Add(Me.rLb_22)
        Me.Controls.Add(Me.rLb_7)
        Me.Controls.Add(Me.TB_6)
        Me.Controls.Add(Me.rLb_6)
        Me.Controls.Add(Me.TB_5)
        Me.Controls.Add(Me.rLb_5)
        Me.Controls.Add(Me.TB_51)
        Me.Controls.Add(Me.rLb_51)
        Me.Controls.Add(Me.TB_50)
        Me.Controls.Add(Me.rLb_50)
        Me.Controls.Add(Me.TB_25)
        Me.Controls.Add(Me.rLb_25)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.TB_11)
        Me.Controls.Add(Me.rLb_11)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.TB_14)
        Me.Controls.Add(Me.rLb_14)
        Me.Controls.Add(Me.Lb_21)
        Me.Controls.Add(Me.rLb_21)
        Me.Controls.Add(Me.Lb_3)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button6)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "CLIENTE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CLIENTE"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
