Partial Class PEDIDO
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PEDIDO))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rrLbx_3 = New System.Windows.Forms.ListView()
        Me.TB_9 = New System.Windows.Forms.TextBox()
        Me.rLb_9 = New System.Windows.Forms.Label()
        Me.TB_8 = New System.Windows.Forms.TextBox()
        Me.rLb_8 = New System.Windows.Forms.Label()
        Me.TB_7 = New System.Windows.Forms.TextBox()
        Me.rLb_7 = New System.Windows.Forms.Label()
        Me.TB_6 = New System.Windows.Forms.TextBox()
        Me.rLb_6 = New System.Windows.Forms.Label()
        Me.TB_5 = New System.Windows.Forms.TextBox()
        Me.rLb_5 = New System.Windows.Forms.Label()
        Me.TB_4 = New System.Windows.Forms.TextBox()
        Me.rLb_4 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        Me.TB_14 = New System.Windows.Forms.TextBox()
        Me.rLb_14 = New System.Windows.Forms.Label()
        Me.Lb_3 = New System.Windows.Forms.Label()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.rLbx_1 = New System.Windows.Forms.ListView()
        Me.rLb_11 = New System.Windows.Forms.Label()
        Me.Lb_11 = New System.Windows.Forms.Label()
        Me.TextBox52 = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.rLb_12 = New System.Windows.Forms.Label()
        Me.Lb_12 = New System.Windows.Forms.Label()
        Me.rLb_13 = New System.Windows.Forms.Label()
        Me.Lb_13 = New System.Windows.Forms.Label()
        Me.rChB_1 = New System.Windows.Forms.CheckBox()
        Me.rChB_2 = New System.Windows.Forms.CheckBox()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.CB_30 = New System.Windows.Forms.ComboBox()
        Me.rLb_30 = New System.Windows.Forms.Label()
        Me.rLb_15 = New System.Windows.Forms.Label()
        Me.Lb_15 = New System.Windows.Forms.Label()
        Me.rLb_21 = New System.Windows.Forms.Label()
        Me.TB_21 = New System.Windows.Forms.TextBox()
        Me.rLb_22 = New System.Windows.Forms.Label()
        Me.TB_22 = New System.Windows.Forms.TextBox()
        Me.rLb_16 = New System.Windows.Forms.Label()
        Me.TB_16 = New System.Windows.Forms.TextBox()
        Me.rLb_31 = New System.Windows.Forms.Label()
        Me.CB_31 = New System.Windows.Forms.ComboBox()
        Me.rLb_17 = New System.Windows.Forms.Label()
        Me.TB_17 = New System.Windows.Forms.TextBox()
        Me.rLb_32 = New System.Windows.Forms.Label()
        Me.CB_32 = New System.Windows.Forms.ComboBox()
        Me.TB_23 = New System.Windows.Forms.TextBox()
        Me.rLb_23 = New System.Windows.Forms.Label()
        Me.rLb_18 = New System.Windows.Forms.Label()
        Me.Lb_18 = New System.Windows.Forms.Label()
        Me.rLb_33 = New System.Windows.Forms.Label()
        Me.Lb_33 = New System.Windows.Forms.Label()
        Me.rLb_34 = New System.Windows.Forms.Label()
        Me.Lb_34 = New System.Windows.Forms.Label()
        Me.rLb_35 = New System.Windows.Forms.Label()
        Me.Lb_35 = New System.Windows.Forms.Label()
        Me.rLb_36 = New System.Windows.Forms.Label()
        Me.rLb_37 = New System.Windows.Forms.Label()
        Me.rLb_38 = New System.Windows.Forms.Label()
        Me.TB_36 = New System.Windows.Forms.TextBox()
        Me.TB_37 = New System.Windows.Forms.TextBox()
        Me.TB_38 = New System.Windows.Forms.TextBox()
        Me.rLb_39 = New System.Windows.Forms.Label()
        Me.CB_39 = New System.Windows.Forms.ComboBox()
        Me.rLb_40 = New System.Windows.Forms.Label()
        Me.TB_40 = New System.Windows.Forms.TextBox()
        Me.Lb_19 = New System.Windows.Forms.Label()
        Me.rLb_19 = New System.Windows.Forms.Label()
        Me.TB_41 = New System.Windows.Forms.TextBox()
        Me.rLb_41 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.TB_42 = New System.Windows.Forms.TextBox()
        Me.rLb_42 = New System.Windows.Forms.Label()
        Me.Lb_42 = New System.Windows.Forms.Label()
        Me.Lb_43 = New System.Windows.Forms.Label()
        Me.rLb_43 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TB_44 = New System.Windows.Forms.TextBox()
        Me.rLb_44 = New System.Windows.Forms.Label()
        Me.CB_45 = New System.Windows.Forms.ComboBox()
        Me.rLb_45 = New System.Windows.Forms.Label()
        Me.Lb_46 = New System.Windows.Forms.Label()
        Me.rLb_46 = New System.Windows.Forms.Label()
        Me.rrLbx_4 = New System.Windows.Forms.ListView()
        Me.rLb_47 = New System.Windows.Forms.Label()
        Me.Lb_47 = New System.Windows.Forms.Label()
        Me.Lb_48 = New System.Windows.Forms.Label()
        Me.rLb_48 = New System.Windows.Forms.Label()
        Me.TB_49 = New System.Windows.Forms.TextBox()
        Me.rLb_49 = New System.Windows.Forms.Label()
        Me.rLb_50 = New System.Windows.Forms.Label()
        Me.CB_50 = New System.Windows.Forms.ComboBox()
        Me.CB_51 = New System.Windows.Forms.ComboBox()
        Me.rLb_51 = New System.Windows.Forms.Label()
        Me.Lb_38 = New System.Windows.Forms.Label()
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument()
        Me.TB_52 = New System.Windows.Forms.TextBox()
        Me.rLb_52 = New System.Windows.Forms.Label()
        Me.rLb_53 = New System.Windows.Forms.Label()
        Me.CB_53 = New System.Windows.Forms.ComboBox()
        Me.TB_54 = New System.Windows.Forms.TextBox()
        Me.rLb_54 = New System.Windows.Forms.Label()
        Me.TB_55 = New System.Windows.Forms.TextBox()
        Me.rLb_55 = New System.Windows.Forms.Label()
        Me.rrLbx_5 = New System.Windows.Forms.ListView()
        Me.Item = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Codigo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Cuenta = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Observación = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Percet = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Cantidad = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Valor_und = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Subtotal = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Fecha_ini = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Fecha_fin = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.rLb_56 = New System.Windows.Forms.Label()
        Me.TB_56 = New System.Windows.Forms.TextBox()
        Me.CB_57 = New System.Windows.Forms.ComboBox()
        Me.rLb_57 = New System.Windows.Forms.Label()
        Me.TB_60 = New System.Windows.Forms.TextBox()
        Me.rLb_59 = New System.Windows.Forms.Label()
        Me.rLb_60 = New System.Windows.Forms.Label()
        Me.rLb_58 = New System.Windows.Forms.Label()
        Me.Lb_58 = New System.Windows.Forms.Label()
        Me.CB_59 = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rrLbx_3
        '
        Me.rrLbx_3.BackColor = System.Drawing.Color.Wheat
        Me.rrLbx_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_3.FullRowSelect = True
        Me.rrLbx_3.HideSelection = False
        Me.rrLbx_3.Location = New System.Drawing.Point(407, 379)
        Me.rrLbx_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_3.MultiSelect = False
        Me.rrLbx_3.Name = "rrLbx_3"
        Me.rrLbx_3.ShowItemToolTips = True
        Me.rrLbx_3.Size = New System.Drawing.Size(281, 190)
        Me.rrLbx_3.TabIndex = 166
        Me.rrLbx_3.UseCompatibleStateImageBehavior = False
        Me.rrLbx_3.View = System.Windows.Forms.View.Details
        Me.rrLbx_3.Visible = False
        '
        'TB_9
        '
        Me.TB_9.AccessibleDescription = ""
        Me.TB_9.AccessibleName = ""
        Me.TB_9.AllowDrop = True
        Me.TB_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_9.Location = New System.Drawing.Point(667, 140)
        Me.TB_9.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_9.Name = "TB_9"
        Me.TB_9.Size = New System.Drawing.Size(73, 30)
        Me.TB_9.TabIndex = 173
        Me.TB_9.Visible = False
        '
        'rLb_9
        '
        Me.rLb_9.AccessibleDescription = ""
        Me.rLb_9.AccessibleName = ""
        Me.rLb_9.BackColor = System.Drawing.Color.Transparent
        Me.rLb_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_9.Location = New System.Drawing.Point(667, 117)
        Me.rLb_9.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_9.Name = "rLb_9"
        Me.rLb_9.Size = New System.Drawing.Size(73, 23)
        Me.rLb_9.TabIndex = 177
        Me.rLb_9.Text = "DE"
        Me.rLb_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_9.Visible = False
        '
        'TB_8
        '
        Me.TB_8.AccessibleDescription = ""
        Me.TB_8.AccessibleName = ""
        Me.TB_8.AllowDrop = True
        Me.TB_8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_8.Location = New System.Drawing.Point(580, 140)
        Me.TB_8.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_8.Name = "TB_8"
        Me.TB_8.Size = New System.Drawing.Size(73, 30)
        Me.TB_8.TabIndex = 168
        Me.TB_8.Visible = False
        '
        'rLb_8
        '
        Me.rLb_8.AccessibleDescription = ""
        Me.rLb_8.AccessibleName = ""
        Me.rLb_8.BackColor = System.Drawing.Color.Transparent
        Me.rLb_8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_8.Location = New System.Drawing.Point(580, 117)
        Me.rLb_8.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_8.Name = "rLb_8"
        Me.rLb_8.Size = New System.Drawing.Size(73, 23)
        Me.rLb_8.TabIndex = 179
        Me.rLb_8.Text = "DE"
        Me.rLb_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_8.Visible = False
        '
        'TB_7
        '
        Me.TB_7.AccessibleDescription = ""
        Me.TB_7.AccessibleName = ""
        Me.TB_7.AllowDrop = True
        Me.TB_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_7.Location = New System.Drawing.Point(493, 140)
        Me.TB_7.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_7.Name = "TB_7"
        Me.TB_7.Size = New System.Drawing.Size(73, 30)
        Me.TB_7.TabIndex = 171
        Me.TB_7.Visible = False
        '
        'rLb_7
        '
        Me.rLb_7.AccessibleDescription = ""
        Me.rLb_7.AccessibleName = ""
        Me.rLb_7.BackColor = System.Drawing.Color.Transparent
        Me.rLb_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_7.Location = New System.Drawing.Point(493, 117)
        Me.rLb_7.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_7.Name = "rLb_7"
        Me.rLb_7.Size = New System.Drawing.Size(73, 23)
        Me.rLb_7.TabIndex = 180
        Me.rLb_7.Text = "DE"
        Me.rLb_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_7.Visible = False
        '
        'TB_6
        '
        Me.TB_6.AccessibleDescription = ""
        Me.TB_6.AccessibleName = ""
        Me.TB_6.AllowDrop = True
        Me.TB_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_6.Location = New System.Drawing.Point(401, 140)
        Me.TB_6.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_6.MaxLength = 20
        Me.TB_6.Name = "TB_6"
        Me.TB_6.Size = New System.Drawing.Size(73, 30)
        Me.TB_6.TabIndex = 170
        Me.TB_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_6.Visible = False
        '
        'rLb_6
        '
        Me.rLb_6.AccessibleDescription = ""
        Me.rLb_6.AccessibleName = ""
        Me.rLb_6.BackColor = System.Drawing.Color.Transparent
        Me.rLb_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_6.Location = New System.Drawing.Point(401, 117)
        Me.rLb_6.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_6.Name = "rLb_6"
        Me.rLb_6.Size = New System.Drawing.Size(73, 23)
        Me.rLb_6.TabIndex = 181
        Me.rLb_6.Text = "DE"
        Me.rLb_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_6.Visible = False
        '
        'TB_5
        '
        Me.TB_5.AccessibleDescription = ""
        Me.TB_5.AccessibleName = ""
        Me.TB_5.AllowDrop = True
        Me.TB_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_5.Location = New System.Drawing.Point(313, 140)
        Me.TB_5.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_5.Name = "TB_5"
        Me.TB_5.Size = New System.Drawing.Size(73, 30)
        Me.TB_5.TabIndex = 175
        Me.TB_5.Visible = False
        '
        'rLb_5
        '
        Me.rLb_5.AccessibleDescription = ""
        Me.rLb_5.AccessibleName = ""
        Me.rLb_5.BackColor = System.Drawing.Color.Transparent
        Me.rLb_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_5.Location = New System.Drawing.Point(313, 117)
        Me.rLb_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_5.Name = "rLb_5"
        Me.rLb_5.Size = New System.Drawing.Size(73, 23)
        Me.rLb_5.TabIndex = 183
        Me.rLb_5.Text = "DE"
        Me.rLb_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_5.Visible = False
        '
        'TB_4
        '
        Me.TB_4.AccessibleDescription = ""
        Me.TB_4.AccessibleName = ""
        Me.TB_4.AllowDrop = True
        Me.TB_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_4.Location = New System.Drawing.Point(228, 140)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(73, 30)
        Me.TB_4.TabIndex = 174
        Me.TB_4.Visible = False
        '
        'rLb_4
        '
        Me.rLb_4.AccessibleDescription = ""
        Me.rLb_4.AccessibleName = ""
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(228, 117)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(73, 23)
        Me.rLb_4.TabIndex = 182
        Me.rLb_4.Text = "fecha de pago y de entrega"
        Me.rLb_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_4.Visible = False
        '
        'TB_2
        '
        Me.TB_2.AccessibleDescription = ""
        Me.TB_2.AccessibleName = ""
        Me.TB_2.AllowDrop = True
        Me.TB_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_2.Location = New System.Drawing.Point(140, 140)
        Me.TB_2.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_2.Name = "TB_2"
        Me.TB_2.Size = New System.Drawing.Size(73, 30)
        Me.TB_2.TabIndex = 176
        Me.TB_2.Visible = False
        '
        'rLb_2
        '
        Me.rLb_2.AccessibleDescription = ""
        Me.rLb_2.AccessibleName = ""
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(140, 117)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(73, 23)
        Me.rLb_2.TabIndex = 178
        Me.rLb_2.Text = "DE"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_2.Visible = False
        '
        'TB_1
        '
        Me.TB_1.AccessibleDescription = ""
        Me.TB_1.AccessibleName = ""
        Me.TB_1.AllowDrop = True
        Me.TB_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(12, 140)
        Me.TB_1.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(118, 30)
        Me.TB_1.TabIndex = 169
        Me.TB_1.Visible = False
        '
        'rLb_1
        '
        Me.rLb_1.AccessibleDescription = ""
        Me.rLb_1.AccessibleName = ""
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(12, 117)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(119, 23)
        Me.rLb_1.TabIndex = 186
        Me.rLb_1.Text = "DE"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_1.Visible = False
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.AllowDrop = True
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(140, 273)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(327, 24)
        Me.TB_10.TabIndex = 167
        Me.TB_10.Visible = False
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(135, 232)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(328, 23)
        Me.rLb_10.TabIndex = 185
        Me.rLb_10.Text = "DESCRIPCION PPAL"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_10.Visible = False
        '
        'TB_14
        '
        Me.TB_14.AccessibleDescription = ""
        Me.TB_14.AccessibleName = ""
        Me.TB_14.AllowDrop = True
        Me.TB_14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_14.Location = New System.Drawing.Point(116, 196)
        Me.TB_14.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_14.Name = "TB_14"
        Me.TB_14.Size = New System.Drawing.Size(405, 30)
        Me.TB_14.TabIndex = 172
        Me.TB_14.Visible = False
        '
        'rLb_14
        '
        Me.rLb_14.AccessibleDescription = ""
        Me.rLb_14.AccessibleName = ""
        Me.rLb_14.BackColor = System.Drawing.Color.Transparent
        Me.rLb_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_14.Location = New System.Drawing.Point(116, 172)
        Me.rLb_14.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_14.Name = "rLb_14"
        Me.rLb_14.Size = New System.Drawing.Size(405, 23)
        Me.rLb_14.TabIndex = 184
        Me.rLb_14.Text = "DESCRIPCION PPAL"
        Me.rLb_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_14.Visible = False
        '
        'Lb_3
        '
        Me.Lb_3.BackColor = System.Drawing.Color.Transparent
        Me.Lb_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_3.Location = New System.Drawing.Point(460, 36)
        Me.Lb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_3.Name = "Lb_3"
        Me.Lb_3.Size = New System.Drawing.Size(250, 30)
        Me.Lb_3.TabIndex = 165
        Me.Lb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_3.Visible = False
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(460, 12)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(251, 23)
        Me.rLb_3.TabIndex = 164
        Me.rLb_3.Text = "FECHA"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_3.Visible = False
        '
        'Button10
        '
        Me.Button10.BackgroundImage = My.Resources.Resources.imprimir
        Me.Button10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button10.Location = New System.Drawing.Point(213, 0)
        Me.Button10.Margin = New System.Windows.Forms.Padding(0)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(53, 49)
        Me.Button10.TabIndex = 163
        Me.Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackgroundImage = My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(267, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(53, 49)
        Me.Button5.TabIndex = 162
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImage = My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(160, 0)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(53, 49)
        Me.Button4.TabIndex = 158
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackgroundImage = My.Resources.Resources.anular
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(107, 0)
        Me.Button3.Margin = New System.Windows.Forms.Padding(0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(53, 49)
        Me.Button3.TabIndex = 159
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackgroundImage = My.Resources.Resources.limpiar
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Location = New System.Drawing.Point(53, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(53, 49)
        Me.Button2.TabIndex = 160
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
        Me.Button1.Size = New System.Drawing.Size(53, 49)
        Me.Button1.TabIndex = 161
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'rLbx_2
        '
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(577, 380)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.MultiSelect = False
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(545, 178)
        Me.rLbx_2.TabIndex = 188
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        Me.rLbx_2.Visible = False
        '
        'rLbx_1
        '
        Me.rLbx_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_1.FullRowSelect = True
        Me.rLbx_1.HideSelection = False
        Me.rLbx_1.Location = New System.Drawing.Point(756, 288)
        Me.rLbx_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_1.MultiSelect = False
        Me.rLbx_1.Name = "rLbx_1"
        Me.rLbx_1.ShowItemToolTips = True
        Me.rLbx_1.Size = New System.Drawing.Size(171, 180)
        Me.rLbx_1.TabIndex = 187
        Me.rLbx_1.UseCompatibleStateImageBehavior = False
        Me.rLbx_1.View = System.Windows.Forms.View.Details
        Me.rLbx_1.Visible = False
        '
        'rLb_11
        '
        Me.rLb_11.BackColor = System.Drawing.Color.Transparent
        Me.rLb_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_11.Location = New System.Drawing.Point(711, 11)
        Me.rLb_11.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_11.Name = "rLb_11"
        Me.rLb_11.Size = New System.Drawing.Size(251, 23)
        Me.rLb_11.TabIndex = 164
        Me.rLb_11.Text = "Consec"
        Me.rLb_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_11.Visible = False
        '
        'Lb_11
        '
        Me.Lb_11.BackColor = System.Drawing.Color.Transparent
        Me.Lb_11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_11.Location = New System.Drawing.Point(716, 36)
        Me.Lb_11.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_11.Name = "Lb_11"
        Me.Lb_11.Size = New System.Drawing.Size(250, 30)
        Me.Lb_11.TabIndex = 165
        Me.Lb_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_11.Visible = False
        '
        'TextBox52
        '
        Me.TextBox52.AccessibleDescription = ""
        Me.TextBox52.AccessibleName = ""
        Me.TextBox52.AllowDrop = True
        Me.TextBox52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox52.Location = New System.Drawing.Point(332, 16)
        Me.TextBox52.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox52.Name = "TextBox52"
        Me.TextBox52.Size = New System.Drawing.Size(106, 30)
        Me.TextBox52.TabIndex = 601
        Me.TextBox52.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 752)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1331, 28)
        Me.ProgressBar1.TabIndex = 602
        Me.ProgressBar1.Visible = False
        '
        'rLb_12
        '
        Me.rLb_12.BackColor = System.Drawing.Color.Transparent
        Me.rLb_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_12.Location = New System.Drawing.Point(875, 114)
        Me.rLb_12.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_12.Name = "rLb_12"
        Me.rLb_12.Size = New System.Drawing.Size(251, 23)
        Me.rLb_12.TabIndex = 164
        Me.rLb_12.Text = "Consec"
        Me.rLb_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_12.Visible = False
        '
        'Lb_12
        '
        Me.Lb_12.BackColor = System.Drawing.Color.Transparent
        Me.Lb_12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_12.Location = New System.Drawing.Point(880, 139)
        Me.Lb_12.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_12.Name = "Lb_12"
        Me.Lb_12.Size = New System.Drawing.Size(250, 30)
        Me.Lb_12.TabIndex = 165
        Me.Lb_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_12.Visible = False
        '
        'rLb_13
        '
        Me.rLb_13.BackColor = System.Drawing.Color.Transparent
        Me.rLb_13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_13.Location = New System.Drawing.Point(751, 114)
        Me.rLb_13.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_13.Name = "rLb_13"
        Me.rLb_13.Size = New System.Drawing.Size(101, 23)
        Me.rLb_13.TabIndex = 164
        Me.rLb_13.Text = "Consec"
        Me.rLb_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_13.Visible = False
        '
        'Lb_13
        '
        Me.Lb_13.BackColor = System.Drawing.Color.Transparent
        Me.Lb_13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_13.Location = New System.Drawing.Point(756, 139)
        Me.Lb_13.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_13.Name = "Lb_13"
        Me.Lb_13.Size = New System.Drawing.Size(101, 30)
        Me.Lb_13.TabIndex = 165
        Me.Lb_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_13.Visible = False
        '
        'rChB_1
        '
        Me.rChB_1.AutoSize = True
        Me.rChB_1.BackColor = System.Drawing.Color.Transparent
        Me.rChB_1.Location = New System.Drawing.Point(1023, 36)
        Me.rChB_1.Margin = New System.Windows.Forms.Padding(4)
        Me.rChB_1.Name = "rChB_1"
        Me.rChB_1.Size = New System.Drawing.Size(97, 20)
        Me.rChB_1.TabIndex = 603
        Me.rChB_1.Text = "CheckBox1"
        Me.rChB_1.UseVisualStyleBackColor = False
        Me.rChB_1.Visible = False
        '
        'rChB_2
        '
        Me.rChB_2.AutoSize = True
        Me.rChB_2.BackColor = System.Drawing.Color.Transparent
        Me.rChB_2.Location = New System.Drawing.Point(1023, 66)
        Me.rChB_2.Margin = New System.Windows.Forms.Padding(4)
        Me.rChB_2.Name = "rChB_2"
        Me.rChB_2.Size = New System.Drawing.Size(97, 20)
        Me.rChB_2.TabIndex = 604
        Me.rChB_2.Text = "CheckBox2"
        Me.rChB_2.UseVisualStyleBackColor = False
        Me.rChB_2.Visible = False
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
        'CB_30
        '
        Me.CB_30.CausesValidation = False
        Me.CB_30.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_30.FormattingEnabled = True
        Me.CB_30.Location = New System.Drawing.Point(472, 345)
        Me.CB_30.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_30.MaxLength = 25
        Me.CB_30.Name = "CB_30"
        Me.CB_30.Size = New System.Drawing.Size(45, 31)
        Me.CB_30.TabIndex = 606
        Me.CB_30.Visible = False
        '
        'rLb_30
        '
        Me.rLb_30.AccessibleDescription = ""
        Me.rLb_30.AccessibleName = ""
        Me.rLb_30.BackColor = System.Drawing.Color.Transparent
        Me.rLb_30.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_30.Location = New System.Drawing.Point(468, 318)
        Me.rLb_30.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_30.Name = "rLb_30"
        Me.rLb_30.Size = New System.Drawing.Size(53, 23)
        Me.rLb_30.TabIndex = 605
        Me.rLb_30.Text = "D"
        Me.rLb_30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_30.Visible = False
        '
        'rLb_15
        '
        Me.rLb_15.BackColor = System.Drawing.Color.Transparent
        Me.rLb_15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_15.Location = New System.Drawing.Point(928, 273)
        Me.rLb_15.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_15.Name = "rLb_15"
        Me.rLb_15.Size = New System.Drawing.Size(195, 23)
        Me.rLb_15.TabIndex = 164
        Me.rLb_15.Text = "Consec"
        Me.rLb_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_15.Visible = False
        '
        'Lb_15
        '
        Me.Lb_15.BackColor = System.Drawing.Color.Transparent
        Me.Lb_15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_15.Location = New System.Drawing.Point(933, 309)
        Me.Lb_15.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_15.Name = "Lb_15"
        Me.Lb_15.Size = New System.Drawing.Size(194, 30)
        Me.Lb_15.TabIndex = 165
        Me.Lb_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_15.Visible = False
        '
        'rLb_21
        '
        Me.rLb_21.AccessibleDescription = ""
        Me.rLb_21.AccessibleName = ""
        Me.rLb_21.BackColor = System.Drawing.Color.Transparent
        Me.rLb_21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_21.Location = New System.Drawing.Point(567, 180)
        Me.rLb_21.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_21.Name = "rLb_21"
        Me.rLb_21.Size = New System.Drawing.Size(73, 23)
        Me.rLb_21.TabIndex = 177
        Me.rLb_21.Text = "DE"
        Me.rLb_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_21.Visible = False
        '
        'TB_21
        '
        Me.TB_21.AccessibleDescription = ""
        Me.TB_21.AccessibleName = ""
        Me.TB_21.AllowDrop = True
        Me.TB_21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_21.Location = New System.Drawing.Point(567, 203)
        Me.TB_21.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_21.Name = "TB_21"
        Me.TB_21.Size = New System.Drawing.Size(73, 30)
        Me.TB_21.TabIndex = 173
        Me.TB_21.Visible = False
        '
        'rLb_22
        '
        Me.rLb_22.AccessibleDescription = ""
        Me.rLb_22.AccessibleName = ""
        Me.rLb_22.BackColor = System.Drawing.Color.Transparent
        Me.rLb_22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_22.Location = New System.Drawing.Point(667, 180)
        Me.rLb_22.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_22.Name = "rLb_22"
        Me.rLb_22.Size = New System.Drawing.Size(73, 23)
        Me.rLb_22.TabIndex = 177
        Me.rLb_22.Text = "DE"
        Me.rLb_22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_22.Visible = False
        '
        'TB_22
        '
        Me.TB_22.AccessibleDescription = ""
        Me.TB_22.AccessibleName = ""
        Me.TB_22.AllowDrop = True
        Me.TB_22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_22.Location = New System.Drawing.Point(667, 203)
        Me.TB_22.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_22.Name = "TB_22"
        Me.TB_22.Size = New System.Drawing.Size(73, 30)
        Me.TB_22.TabIndex = 173
        Me.TB_22.Visible = False
        '
        'rLb_16
        '
        Me.rLb_16.AccessibleDescription = ""
        Me.rLb_16.AccessibleName = ""
        Me.rLb_16.BackColor = System.Drawing.Color.Transparent
        Me.rLb_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_16.Location = New System.Drawing.Point(31, 367)
        Me.rLb_16.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_16.Name = "rLb_16"
        Me.rLb_16.Size = New System.Drawing.Size(137, 23)
        Me.rLb_16.TabIndex = 184
        Me.rLb_16.Text = "DESCRIPCION PPAL"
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
        Me.TB_16.Location = New System.Drawing.Point(31, 390)
        Me.TB_16.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_16.Name = "TB_16"
        Me.TB_16.Size = New System.Drawing.Size(137, 30)
        Me.TB_16.TabIndex = 172
        Me.TB_16.Visible = False
        '
        'rLb_31
        '
        Me.rLb_31.AccessibleDescription = ""
        Me.rLb_31.AccessibleName = ""
        Me.rLb_31.BackColor = System.Drawing.Color.Transparent
        Me.rLb_31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_31.Location = New System.Drawing.Point(523, 319)
        Me.rLb_31.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_31.Name = "rLb_31"
        Me.rLb_31.Size = New System.Drawing.Size(53, 23)
        Me.rLb_31.TabIndex = 605
        Me.rLb_31.Text = "D"
        Me.rLb_31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_31.Visible = False
        '
        'CB_31
        '
        Me.CB_31.CausesValidation = False
        Me.CB_31.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_31.FormattingEnabled = True
        Me.CB_31.Location = New System.Drawing.Point(527, 346)
        Me.CB_31.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_31.MaxLength = 25
        Me.CB_31.Name = "CB_31"
        Me.CB_31.Size = New System.Drawing.Size(45, 31)
        Me.CB_31.TabIndex = 606
        Me.CB_31.Visible = False
        '
        'rLb_17
        '
        Me.rLb_17.AccessibleDescription = ""
        Me.rLb_17.AccessibleName = ""
        Me.rLb_17.BackColor = System.Drawing.Color.Transparent
        Me.rLb_17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_17.Location = New System.Drawing.Point(265, 367)
        Me.rLb_17.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_17.Name = "rLb_17"
        Me.rLb_17.Size = New System.Drawing.Size(73, 23)
        Me.rLb_17.TabIndex = 177
        Me.rLb_17.Text = "imei"
        Me.rLb_17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_17.Visible = False
        '
        'TB_17
        '
        Me.TB_17.AcceptsReturn = True
        Me.TB_17.AcceptsTab = True
        Me.TB_17.AccessibleDescription = ""
        Me.TB_17.AccessibleName = ""
        Me.TB_17.AllowDrop = True
        Me.TB_17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_17.Location = New System.Drawing.Point(265, 390)
        Me.TB_17.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_17.Name = "TB_17"
        Me.TB_17.Size = New System.Drawing.Size(73, 30)
        Me.TB_17.TabIndex = 173
        Me.TB_17.Visible = False
        '
        'rLb_32
        '
        Me.rLb_32.AccessibleDescription = ""
        Me.rLb_32.AccessibleName = ""
        Me.rLb_32.BackColor = System.Drawing.Color.Transparent
        Me.rLb_32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_32.Location = New System.Drawing.Point(-4, 225)
        Me.rLb_32.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_32.Name = "rLb_32"
        Me.rLb_32.Size = New System.Drawing.Size(113, 23)
        Me.rLb_32.TabIndex = 605
        Me.rLb_32.Text = "DIRECCIONES"
        Me.rLb_32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_32.Visible = False
        '
        'CB_32
        '
        Me.CB_32.CausesValidation = False
        Me.CB_32.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_32.FormattingEnabled = True
        Me.CB_32.Location = New System.Drawing.Point(0, 252)
        Me.CB_32.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_32.MaxLength = 25
        Me.CB_32.Name = "CB_32"
        Me.CB_32.Size = New System.Drawing.Size(105, 31)
        Me.CB_32.TabIndex = 606
        Me.CB_32.Visible = False
        '
        'TB_23
        '
        Me.TB_23.AccessibleDescription = ""
        Me.TB_23.AccessibleName = ""
        Me.TB_23.AllowDrop = True
        Me.TB_23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_23.Location = New System.Drawing.Point(32, 453)
        Me.TB_23.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_23.Name = "TB_23"
        Me.TB_23.Size = New System.Drawing.Size(155, 30)
        Me.TB_23.TabIndex = 607
        Me.TB_23.Visible = False
        '
        'rLb_23
        '
        Me.rLb_23.AccessibleDescription = ""
        Me.rLb_23.AccessibleName = ""
        Me.rLb_23.BackColor = System.Drawing.Color.Transparent
        Me.rLb_23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_23.Location = New System.Drawing.Point(32, 430)
        Me.rLb_23.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_23.Name = "rLb_23"
        Me.rLb_23.Size = New System.Drawing.Size(156, 23)
        Me.rLb_23.TabIndex = 608
        Me.rLb_23.Text = "O COMPRA"
        Me.rLb_23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_23.Visible = False
        '
        'rLb_18
        '
        Me.rLb_18.AccessibleDescription = ""
        Me.rLb_18.AccessibleName = ""
        Me.rLb_18.BackColor = System.Drawing.Color.Transparent
        Me.rLb_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_18.Location = New System.Drawing.Point(203, 429)
        Me.rLb_18.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_18.Name = "rLb_18"
        Me.rLb_18.Size = New System.Drawing.Size(175, 23)
        Me.rLb_18.TabIndex = 177
        Me.rLb_18.Text = "iva calculado"
        Me.rLb_18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_18.Visible = False
        '
        'Lb_18
        '
        Me.Lb_18.BackColor = System.Drawing.Color.Transparent
        Me.Lb_18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_18.Location = New System.Drawing.Point(199, 452)
        Me.Lb_18.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_18.Name = "Lb_18"
        Me.Lb_18.Size = New System.Drawing.Size(178, 30)
        Me.Lb_18.TabIndex = 165
        Me.Lb_18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_18.Visible = False
        '
        'rLb_33
        '
        Me.rLb_33.BackColor = System.Drawing.Color.Transparent
        Me.rLb_33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_33.Location = New System.Drawing.Point(763, 197)
        Me.rLb_33.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_33.Name = "rLb_33"
        Me.rLb_33.Size = New System.Drawing.Size(111, 23)
        Me.rLb_33.TabIndex = 164
        Me.rLb_33.Text = "RTE FTE"
        Me.rLb_33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_33.Visible = False
        '
        'Lb_33
        '
        Me.Lb_33.BackColor = System.Drawing.Color.Transparent
        Me.Lb_33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_33.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_33.Location = New System.Drawing.Point(768, 222)
        Me.Lb_33.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_33.Name = "Lb_33"
        Me.Lb_33.Size = New System.Drawing.Size(110, 30)
        Me.Lb_33.TabIndex = 165
        Me.Lb_33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_33.Visible = False
        '
        'rLb_34
        '
        Me.rLb_34.BackColor = System.Drawing.Color.Transparent
        Me.rLb_34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_34.Location = New System.Drawing.Point(887, 193)
        Me.rLb_34.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_34.Name = "rLb_34"
        Me.rLb_34.Size = New System.Drawing.Size(111, 23)
        Me.rLb_34.TabIndex = 164
        Me.rLb_34.Text = "RTE IVA"
        Me.rLb_34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_34.Visible = False
        '
        'Lb_34
        '
        Me.Lb_34.BackColor = System.Drawing.Color.Transparent
        Me.Lb_34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_34.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_34.Location = New System.Drawing.Point(892, 218)
        Me.Lb_34.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_34.Name = "Lb_34"
        Me.Lb_34.Size = New System.Drawing.Size(110, 30)
        Me.Lb_34.TabIndex = 165
        Me.Lb_34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_34.Visible = False
        '
        'rLb_35
        '
        Me.rLb_35.BackColor = System.Drawing.Color.Transparent
        Me.rLb_35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_35.Location = New System.Drawing.Point(1017, 193)
        Me.rLb_35.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_35.Name = "rLb_35"
        Me.rLb_35.Size = New System.Drawing.Size(111, 23)
        Me.rLb_35.TabIndex = 164
        Me.rLb_35.Text = "RTE ICA"
        Me.rLb_35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_35.Visible = False
        '
        'Lb_35
        '
        Me.Lb_35.BackColor = System.Drawing.Color.Transparent
        Me.Lb_35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_35.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_35.Location = New System.Drawing.Point(1023, 218)
        Me.Lb_35.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_35.Name = "Lb_35"
        Me.Lb_35.Size = New System.Drawing.Size(110, 30)
        Me.Lb_35.TabIndex = 165
        Me.Lb_35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_35.Visible = False
        '
        'rLb_36
        '
        Me.rLb_36.AccessibleDescription = ""
        Me.rLb_36.AccessibleName = ""
        Me.rLb_36.BackColor = System.Drawing.Color.Transparent
        Me.rLb_36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_36.Location = New System.Drawing.Point(488, 262)
        Me.rLb_36.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_36.Name = "rLb_36"
        Me.rLb_36.Size = New System.Drawing.Size(79, 23)
        Me.rLb_36.TabIndex = 605
        Me.rLb_36.Text = "rte fte"
        Me.rLb_36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_36.Visible = False
        '
        'rLb_37
        '
        Me.rLb_37.AccessibleDescription = ""
        Me.rLb_37.AccessibleName = ""
        Me.rLb_37.BackColor = System.Drawing.Color.Transparent
        Me.rLb_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_37.Location = New System.Drawing.Point(561, 262)
        Me.rLb_37.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_37.Name = "rLb_37"
        Me.rLb_37.Size = New System.Drawing.Size(77, 23)
        Me.rLb_37.TabIndex = 605
        Me.rLb_37.Text = "rte iva"
        Me.rLb_37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_37.Visible = False
        '
        'rLb_38
        '
        Me.rLb_38.AccessibleDescription = ""
        Me.rLb_38.AccessibleName = ""
        Me.rLb_38.BackColor = System.Drawing.Color.Transparent
        Me.rLb_38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_38.Location = New System.Drawing.Point(636, 262)
        Me.rLb_38.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_38.Name = "rLb_38"
        Me.rLb_38.Size = New System.Drawing.Size(77, 23)
        Me.rLb_38.TabIndex = 605
        Me.rLb_38.Text = "rte ica"
        Me.rLb_38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_38.Visible = False
        '
        'TB_36
        '
        Me.TB_36.AccessibleDescription = ""
        Me.TB_36.AccessibleName = ""
        Me.TB_36.AllowDrop = True
        Me.TB_36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_36.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_36.Location = New System.Drawing.Point(493, 286)
        Me.TB_36.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_36.Name = "TB_36"
        Me.TB_36.Size = New System.Drawing.Size(73, 30)
        Me.TB_36.TabIndex = 173
        Me.TB_36.Visible = False
        '
        'TB_37
        '
        Me.TB_37.AccessibleDescription = ""
        Me.TB_37.AccessibleName = ""
        Me.TB_37.AllowDrop = True
        Me.TB_37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_37.Location = New System.Drawing.Point(567, 286)
        Me.TB_37.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_37.Name = "TB_37"
        Me.TB_37.Size = New System.Drawing.Size(73, 30)
        Me.TB_37.TabIndex = 173
        Me.TB_37.Visible = False
        '
        'TB_38
        '
        Me.TB_38.AccessibleDescription = ""
        Me.TB_38.AccessibleName = ""
        Me.TB_38.AllowDrop = True
        Me.TB_38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_38.Location = New System.Drawing.Point(640, 286)
        Me.TB_38.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_38.Name = "TB_38"
        Me.TB_38.Size = New System.Drawing.Size(73, 30)
        Me.TB_38.TabIndex = 173
        Me.TB_38.Visible = False
        '
        'rLb_39
        '
        Me.rLb_39.AccessibleDescription = ""
        Me.rLb_39.AccessibleName = ""
        Me.rLb_39.BackColor = System.Drawing.Color.Transparent
        Me.rLb_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_39.Location = New System.Drawing.Point(581, 319)
        Me.rLb_39.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_39.Name = "rLb_39"
        Me.rLb_39.Size = New System.Drawing.Size(120, 23)
        Me.rLb_39.TabIndex = 605
        Me.rLb_39.Text = "t_cons"
        Me.rLb_39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_39.Visible = False
        '
        'CB_39
        '
        Me.CB_39.CausesValidation = False
        Me.CB_39.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_39.FormattingEnabled = True
        Me.CB_39.Location = New System.Drawing.Point(585, 346)
        Me.CB_39.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_39.MaxLength = 25
        Me.CB_39.Name = "CB_39"
        Me.CB_39.Size = New System.Drawing.Size(120, 31)
        Me.CB_39.TabIndex = 606
        Me.CB_39.Visible = False
        '
        'rLb_40
        '
        Me.rLb_40.AccessibleDescription = ""
        Me.rLb_40.AccessibleName = ""
        Me.rLb_40.BackColor = System.Drawing.Color.Transparent
        Me.rLb_40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_40.Location = New System.Drawing.Point(160, 309)
        Me.rLb_40.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_40.Name = "rLb_40"
        Me.rLb_40.Size = New System.Drawing.Size(269, 23)
        Me.rLb_40.TabIndex = 177
        Me.rLb_40.Text = "FACTURA COMPRA"
        Me.rLb_40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_40.Visible = False
        '
        'TB_40
        '
        Me.TB_40.AcceptsReturn = True
        Me.TB_40.AcceptsTab = True
        Me.TB_40.AccessibleDescription = ""
        Me.TB_40.AccessibleName = ""
        Me.TB_40.AllowDrop = True
        Me.TB_40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_40.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_40.Location = New System.Drawing.Point(160, 332)
        Me.TB_40.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_40.Name = "TB_40"
        Me.TB_40.Size = New System.Drawing.Size(269, 30)
        Me.TB_40.TabIndex = 173
        Me.TB_40.Visible = False
        '
        'Lb_19
        '
        Me.Lb_19.BackColor = System.Drawing.Color.Transparent
        Me.Lb_19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_19.Location = New System.Drawing.Point(32, 513)
        Me.Lb_19.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_19.Name = "Lb_19"
        Me.Lb_19.Size = New System.Drawing.Size(101, 30)
        Me.Lb_19.TabIndex = 610
        Me.Lb_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_19.Visible = False
        '
        'rLb_19
        '
        Me.rLb_19.BackColor = System.Drawing.Color.Transparent
        Me.rLb_19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_19.Location = New System.Drawing.Point(27, 488)
        Me.rLb_19.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_19.Name = "rLb_19"
        Me.rLb_19.Size = New System.Drawing.Size(101, 23)
        Me.rLb_19.TabIndex = 609
        Me.rLb_19.Text = "Consec"
        Me.rLb_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_19.Visible = False
        '
        'TB_41
        '
        Me.TB_41.AccessibleDescription = ""
        Me.TB_41.AccessibleName = ""
        Me.TB_41.AllowDrop = True
        Me.TB_41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_41.Location = New System.Drawing.Point(144, 513)
        Me.TB_41.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_41.Name = "TB_41"
        Me.TB_41.Size = New System.Drawing.Size(137, 30)
        Me.TB_41.TabIndex = 611
        Me.TB_41.Visible = False
        '
        'rLb_41
        '
        Me.rLb_41.AccessibleDescription = ""
        Me.rLb_41.AccessibleName = ""
        Me.rLb_41.BackColor = System.Drawing.Color.Transparent
        Me.rLb_41.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_41.Location = New System.Drawing.Point(144, 490)
        Me.rLb_41.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_41.Name = "rLb_41"
        Me.rLb_41.Size = New System.Drawing.Size(137, 23)
        Me.rLb_41.TabIndex = 612
        Me.rLb_41.Text = "PEDIDO"
        Me.rLb_41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_41.Visible = False
        '
        'Button9
        '
        Me.Button9.BackgroundImage = My.Resources.Resources.CASH
        Me.Button9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button9.Location = New System.Drawing.Point(967, 0)
        Me.Button9.Margin = New System.Windows.Forms.Padding(0)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(53, 49)
        Me.Button9.TabIndex = 613
        Me.Button9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'TB_42
        '
        Me.TB_42.AccessibleDescription = ""
        Me.TB_42.AccessibleName = ""
        Me.TB_42.AllowDrop = True
        Me.TB_42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_42.Location = New System.Drawing.Point(756, 85)
        Me.TB_42.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_42.Name = "TB_42"
        Me.TB_42.Size = New System.Drawing.Size(73, 30)
        Me.TB_42.TabIndex = 614
        Me.TB_42.Visible = False
        '
        'rLb_42
        '
        Me.rLb_42.AccessibleDescription = ""
        Me.rLb_42.AccessibleName = ""
        Me.rLb_42.BackColor = System.Drawing.Color.Transparent
        Me.rLb_42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_42.Location = New System.Drawing.Point(645, 91)
        Me.rLb_42.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_42.Name = "rLb_42"
        Me.rLb_42.Size = New System.Drawing.Size(111, 23)
        Me.rLb_42.TabIndex = 615
        Me.rLb_42.Text = "Descuento"
        Me.rLb_42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_42.Visible = False
        '
        'Lb_42
        '
        Me.Lb_42.BackColor = System.Drawing.Color.Transparent
        Me.Lb_42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_42.Location = New System.Drawing.Point(829, 86)
        Me.Lb_42.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_42.Name = "Lb_42"
        Me.Lb_42.Size = New System.Drawing.Size(178, 30)
        Me.Lb_42.TabIndex = 616
        Me.Lb_42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_42.Visible = False
        '
        'Lb_43
        '
        Me.Lb_43.BackColor = System.Drawing.Color.Transparent
        Me.Lb_43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_43.Location = New System.Drawing.Point(1172, 91)
        Me.Lb_43.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_43.Name = "Lb_43"
        Me.Lb_43.Size = New System.Drawing.Size(178, 30)
        Me.Lb_43.TabIndex = 617
        Me.Lb_43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_43.Visible = False
        '
        'rLb_43
        '
        Me.rLb_43.AccessibleDescription = ""
        Me.rLb_43.AccessibleName = ""
        Me.rLb_43.BackColor = System.Drawing.Color.Transparent
        Me.rLb_43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_43.Location = New System.Drawing.Point(1023, 98)
        Me.rLb_43.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_43.Name = "rLb_43"
        Me.rLb_43.Size = New System.Drawing.Size(149, 23)
        Me.rLb_43.TabIndex = 618
        Me.rLb_43.Text = "sub con dcto"
        Me.rLb_43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_43.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.LOGO_POS_MOBILE_APP
        Me.PictureBox1.Location = New System.Drawing.Point(967, 708)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(396, 73)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 619
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(973, 140)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(384, 471)
        Me.Label1.TabIndex = 620
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.Visible = False
        '
        'TB_44
        '
        Me.TB_44.AccessibleDescription = ""
        Me.TB_44.AccessibleName = ""
        Me.TB_44.AllowDrop = True
        Me.TB_44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_44.Location = New System.Drawing.Point(61, 86)
        Me.TB_44.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_44.Name = "TB_44"
        Me.TB_44.Size = New System.Drawing.Size(151, 30)
        Me.TB_44.TabIndex = 621
        Me.TB_44.Visible = False
        '
        'rLb_44
        '
        Me.rLb_44.AccessibleDescription = ""
        Me.rLb_44.AccessibleName = ""
        Me.rLb_44.BackColor = System.Drawing.Color.Transparent
        Me.rLb_44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_44.Location = New System.Drawing.Point(61, 63)
        Me.rLb_44.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_44.Name = "rLb_44"
        Me.rLb_44.Size = New System.Drawing.Size(152, 23)
        Me.rLb_44.TabIndex = 622
        Me.rLb_44.Text = "TB_44 REFERENCIA"
        Me.rLb_44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_44.Visible = False
        '
        'CB_45
        '
        Me.CB_45.CausesValidation = False
        Me.CB_45.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_45.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_45.FormattingEnabled = True
        Me.CB_45.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.CB_45.Location = New System.Drawing.Point(1171, 36)
        Me.CB_45.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_45.MaxLength = 2
        Me.CB_45.Name = "CB_45"
        Me.CB_45.Size = New System.Drawing.Size(100, 31)
        Me.CB_45.TabIndex = 624
        Me.CB_45.Visible = False
        '
        'rLb_45
        '
        Me.rLb_45.AccessibleDescription = ""
        Me.rLb_45.AccessibleName = ""
        Me.rLb_45.BackColor = System.Drawing.Color.Transparent
        Me.rLb_45.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_45.Location = New System.Drawing.Point(1167, 11)
        Me.rLb_45.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_45.Name = "rLb_45"
        Me.rLb_45.Size = New System.Drawing.Size(108, 23)
        Me.rLb_45.TabIndex = 623
        Me.rLb_45.Text = "Bodegas"
        Me.rLb_45.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_45.Visible = False
        '
        'Lb_46
        '
        Me.Lb_46.BackColor = System.Drawing.Color.Transparent
        Me.Lb_46.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_46.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_46.Location = New System.Drawing.Point(267, 74)
        Me.Lb_46.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_46.Name = "Lb_46"
        Me.Lb_46.Size = New System.Drawing.Size(250, 30)
        Me.Lb_46.TabIndex = 626
        Me.Lb_46.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lb_46.Visible = False
        '
        'rLb_46
        '
        Me.rLb_46.BackColor = System.Drawing.Color.Transparent
        Me.rLb_46.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_46.Location = New System.Drawing.Point(261, 49)
        Me.rLb_46.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_46.Name = "rLb_46"
        Me.rLb_46.Size = New System.Drawing.Size(251, 23)
        Me.rLb_46.TabIndex = 625
        Me.rLb_46.Text = "NIT_CLIENTE"
        Me.rLb_46.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_46.Visible = False
        '
        'rrLbx_4
        '
        Me.rrLbx_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrLbx_4.BackColor = System.Drawing.Color.Linen
        Me.rrLbx_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_4.FullRowSelect = True
        Me.rrLbx_4.HideSelection = False
        Me.rrLbx_4.Location = New System.Drawing.Point(768, 513)
        Me.rrLbx_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_4.MultiSelect = False
        Me.rrLbx_4.Name = "rrLbx_4"
        Me.rrLbx_4.ShowItemToolTips = True
        Me.rrLbx_4.Size = New System.Drawing.Size(589, 158)
        Me.rrLbx_4.TabIndex = 166
        Me.rrLbx_4.UseCompatibleStateImageBehavior = False
        Me.rrLbx_4.View = System.Windows.Forms.View.Details
        Me.rrLbx_4.Visible = False
        '
        'rLb_47
        '
        Me.rLb_47.AccessibleDescription = ""
        Me.rLb_47.AccessibleName = ""
        Me.rLb_47.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_47.BackColor = System.Drawing.Color.Transparent
        Me.rLb_47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_47.Location = New System.Drawing.Point(1029, 679)
        Me.rLb_47.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_47.Name = "rLb_47"
        Me.rLb_47.Size = New System.Drawing.Size(149, 23)
        Me.rLb_47.TabIndex = 628
        Me.rLb_47.Text = "tot advances"
        Me.rLb_47.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_47.Visible = False
        '
        'Lb_47
        '
        Me.Lb_47.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_47.BackColor = System.Drawing.Color.Transparent
        Me.Lb_47.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_47.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_47.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_47.Location = New System.Drawing.Point(1179, 672)
        Me.Lb_47.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_47.Name = "Lb_47"
        Me.Lb_47.Size = New System.Drawing.Size(178, 30)
        Me.Lb_47.TabIndex = 627
        Me.Lb_47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_47.Visible = False
        '
        'Lb_48
        '
        Me.Lb_48.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_48.BackColor = System.Drawing.Color.Transparent
        Me.Lb_48.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_48.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_48.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_48.Location = New System.Drawing.Point(1184, 420)
        Me.Lb_48.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_48.Name = "Lb_48"
        Me.Lb_48.Size = New System.Drawing.Size(173, 30)
        Me.Lb_48.TabIndex = 627
        Me.Lb_48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_48.Visible = False
        '
        'rLb_48
        '
        Me.rLb_48.AccessibleDescription = ""
        Me.rLb_48.AccessibleName = ""
        Me.rLb_48.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_48.BackColor = System.Drawing.Color.Transparent
        Me.rLb_48.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_48.Location = New System.Drawing.Point(1035, 420)
        Me.rLb_48.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_48.Name = "rLb_48"
        Me.rLb_48.Size = New System.Drawing.Size(149, 31)
        Me.rLb_48.TabIndex = 628
        Me.rLb_48.Text = "Balance"
        Me.rLb_48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_48.Visible = False
        '
        'TB_49
        '
        Me.TB_49.AccessibleDescription = ""
        Me.TB_49.AccessibleName = ""
        Me.TB_49.AllowDrop = True
        Me.TB_49.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_49.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_49.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_49.Location = New System.Drawing.Point(1184, 481)
        Me.TB_49.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_49.Name = "TB_49"
        Me.TB_49.Size = New System.Drawing.Size(173, 30)
        Me.TB_49.TabIndex = 57
        Me.TB_49.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_49.Visible = False
        '
        'rLb_49
        '
        Me.rLb_49.AccessibleDescription = ""
        Me.rLb_49.AccessibleName = ""
        Me.rLb_49.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_49.BackColor = System.Drawing.Color.Transparent
        Me.rLb_49.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_49.Location = New System.Drawing.Point(1040, 481)
        Me.rLb_49.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_49.Name = "rLb_49"
        Me.rLb_49.Size = New System.Drawing.Size(144, 32)
        Me.rLb_49.TabIndex = 630
        Me.rLb_49.Text = "Value"
        Me.rLb_49.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_49.Visible = False
        '
        'rLb_50
        '
        Me.rLb_50.AccessibleDescription = ""
        Me.rLb_50.AccessibleName = ""
        Me.rLb_50.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_50.BackColor = System.Drawing.Color.Transparent
        Me.rLb_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_50.Location = New System.Drawing.Point(1040, 449)
        Me.rLb_50.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_50.Name = "rLb_50"
        Me.rLb_50.Size = New System.Drawing.Size(144, 32)
        Me.rLb_50.TabIndex = 630
        Me.rLb_50.Text = "Bank"
        Me.rLb_50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_50.Visible = False
        '
        'CB_50
        '
        Me.CB_50.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_50.CausesValidation = False
        Me.CB_50.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_50.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_50.FormattingEnabled = True
        Me.CB_50.Location = New System.Drawing.Point(1184, 450)
        Me.CB_50.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_50.MaxLength = 25
        Me.CB_50.Name = "CB_50"
        Me.CB_50.Size = New System.Drawing.Size(172, 31)
        Me.CB_50.TabIndex = 606
        Me.CB_50.Visible = False
        '
        'CB_51
        '
        Me.CB_51.CausesValidation = False
        Me.CB_51.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_51.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_51.FormattingEnabled = True
        Me.CB_51.Items.AddRange(New Object() {"Devolución parcial de los bienes y/o no aceptación parcial del servicio", "Anulación de factura electrónica", "Rebaja o descuento parcial o total", "Ajuste de precio", "Otros"})
        Me.CB_51.Location = New System.Drawing.Point(173, 390)
        Me.CB_51.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_51.MaxLength = 25
        Me.CB_51.Name = "CB_51"
        Me.CB_51.Size = New System.Drawing.Size(91, 31)
        Me.CB_51.TabIndex = 631
        Me.CB_51.Visible = False
        '
        'rLb_51
        '
        Me.rLb_51.AccessibleDescription = ""
        Me.rLb_51.AccessibleName = ""
        Me.rLb_51.BackColor = System.Drawing.Color.Transparent
        Me.rLb_51.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_51.Location = New System.Drawing.Point(167, 367)
        Me.rLb_51.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_51.Name = "rLb_51"
        Me.rLb_51.Size = New System.Drawing.Size(96, 23)
        Me.rLb_51.TabIndex = 177
        Me.rLb_51.Text = "tip nc fe"
        Me.rLb_51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_51.Visible = False
        '
        'Lb_38
        '
        Me.Lb_38.BackColor = System.Drawing.Color.Transparent
        Me.Lb_38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_38.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_38.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_38.Location = New System.Drawing.Point(713, 332)
        Me.Lb_38.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_38.Name = "Lb_38"
        Me.Lb_38.Size = New System.Drawing.Size(29, 30)
        Me.Lb_38.TabIndex = 634
        Me.Lb_38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_38.Visible = False
        '
        'TB_52
        '
        Me.TB_52.AccessibleDescription = ""
        Me.TB_52.AccessibleName = ""
        Me.TB_52.AllowDrop = True
        Me.TB_52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_52.Location = New System.Drawing.Point(585, 612)
        Me.TB_52.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_52.Name = "TB_52"
        Me.TB_52.Size = New System.Drawing.Size(325, 30)
        Me.TB_52.TabIndex = 635
        Me.TB_52.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TB_52.Visible = False
        '
        'rLb_52
        '
        Me.rLb_52.AccessibleDescription = ""
        Me.rLb_52.AccessibleName = ""
        Me.rLb_52.BackColor = System.Drawing.Color.Transparent
        Me.rLb_52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_52.Location = New System.Drawing.Point(585, 588)
        Me.rLb_52.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_52.Name = "rLb_52"
        Me.rLb_52.Size = New System.Drawing.Size(325, 23)
        Me.rLb_52.TabIndex = 636
        Me.rLb_52.Text = "SELLER_CODE"
        Me.rLb_52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_52.Visible = False
        '
        'rLb_53
        '
        Me.rLb_53.AccessibleDescription = ""
        Me.rLb_53.AccessibleName = ""
        Me.rLb_53.BackColor = System.Drawing.Color.DarkGray
        Me.rLb_53.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_53.Location = New System.Drawing.Point(282, 517)
        Me.rLb_53.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_53.Name = "rLb_53"
        Me.rLb_53.Size = New System.Drawing.Size(100, 23)
        Me.rLb_53.TabIndex = 605
        Me.rLb_53.Text = "MONEDA"
        Me.rLb_53.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_53.Visible = False
        '
        'CB_53
        '
        Me.CB_53.CausesValidation = False
        Me.CB_53.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_53.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_53.FormattingEnabled = True
        Me.CB_53.Location = New System.Drawing.Point(286, 544)
        Me.CB_53.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_53.MaxLength = 25
        Me.CB_53.Name = "CB_53"
        Me.CB_53.Size = New System.Drawing.Size(92, 31)
        Me.CB_53.TabIndex = 606
        Me.CB_53.Visible = False
        '
        'TB_54
        '
        Me.TB_54.AccessibleDescription = ""
        Me.TB_54.AccessibleName = ""
        Me.TB_54.AllowDrop = True
        Me.TB_54.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_54.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_54.Location = New System.Drawing.Point(389, 612)
        Me.TB_54.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_54.MaxLength = 10
        Me.TB_54.Name = "TB_54"
        Me.TB_54.Size = New System.Drawing.Size(73, 30)
        Me.TB_54.TabIndex = 173
        Me.TB_54.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_54.Visible = False
        '
        'rLb_54
        '
        Me.rLb_54.AccessibleDescription = ""
        Me.rLb_54.AccessibleName = ""
        Me.rLb_54.BackColor = System.Drawing.Color.IndianRed
        Me.rLb_54.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_54.Location = New System.Drawing.Point(384, 588)
        Me.rLb_54.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_54.Name = "rLb_54"
        Me.rLb_54.Size = New System.Drawing.Size(79, 23)
        Me.rLb_54.TabIndex = 605
        Me.rLb_54.Text = "TRM"
        Me.rLb_54.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_54.Visible = False
        '
        'TB_55
        '
        Me.TB_55.AccessibleDescription = ""
        Me.TB_55.AccessibleName = ""
        Me.TB_55.AllowDrop = True
        Me.TB_55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_55.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_55.Location = New System.Drawing.Point(473, 612)
        Me.TB_55.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_55.MaxLength = 20
        Me.TB_55.Name = "TB_55"
        Me.TB_55.Size = New System.Drawing.Size(73, 30)
        Me.TB_55.TabIndex = 173
        Me.TB_55.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_55.Visible = False
        '
        'rLb_55
        '
        Me.rLb_55.AccessibleDescription = ""
        Me.rLb_55.AccessibleName = ""
        Me.rLb_55.BackColor = System.Drawing.Color.Transparent
        Me.rLb_55.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_55.Location = New System.Drawing.Point(468, 588)
        Me.rLb_55.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_55.Name = "rLb_55"
        Me.rLb_55.Size = New System.Drawing.Size(79, 23)
        Me.rLb_55.TabIndex = 605
        Me.rLb_55.Text = "FLETE"
        Me.rLb_55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_55.Visible = False
        '
        'rrLbx_5
        '
        Me.rrLbx_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rrLbx_5.BackColor = System.Drawing.Color.Linen
        Me.rrLbx_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Item, Me.Codigo, Me.Cuenta, Me.Observación, Me.Percet, Me.Cantidad, Me.Valor_und, Me.Subtotal, Me.Fecha_ini, Me.Fecha_fin})
        Me.rrLbx_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_5.FullRowSelect = True
        Me.rrLbx_5.HideSelection = False
        Me.rrLbx_5.Location = New System.Drawing.Point(440, 622)
        Me.rrLbx_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_5.MultiSelect = False
        Me.rrLbx_5.Name = "rrLbx_5"
        Me.rrLbx_5.ShowItemToolTips = True
        Me.rrLbx_5.Size = New System.Drawing.Size(589, 158)
        Me.rrLbx_5.TabIndex = 166
        Me.rrLbx_5.UseCompatibleStateImageBehavior = False
        Me.rrLbx_5.View = System.Windows.Forms.View.Details
        Me.rrLbx_5.Visible = False
        '
        'Item
        '
        Me.Item.Text = "Item"
        Me.Item.Width = 0
        '
        'Codigo
        '
        Me.Codigo.Text = "Código"
        Me.Codigo.Width = 0
        '
        'Cuenta
        '
        Me.Cuenta.Text = "Cuenta"
        Me.Cuenta.Width = 120
        '
        'Observación
        '
        Me.Observación.Text = "Observación"
        Me.Observación.Width = 200
        '
        'Percet
        '
        Me.Percet.Text = "Porcentaje"
        Me.Percet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Percet.Width = 80
        '
        'Cantidad
        '
        Me.Cantidad.Text = "Cantidad"
        Me.Cantidad.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Valor_und
        '
        Me.Valor_und.Text = "Valor und"
        Me.Valor_und.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Valor_und.Width = 80
        '
        'Subtotal
        '
        Me.Subtotal.Text = "Subtotal"
        Me.Subtotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Subtotal.Width = 100
        '
        'Fecha_ini
        '
        Me.Fecha_ini.Text = "Fecha Hora Inicial"
        Me.Fecha_ini.Width = 120
        '
        'Fecha_fin
        '
        Me.Fecha_fin.Text = "Fecha Hora Final"
        Me.Fecha_fin.Width = 120
        '
        'rLb_56
        '
        Me.rLb_56.AccessibleDescription = ""
        Me.rLb_56.AccessibleName = ""
        Me.rLb_56.BackColor = System.Drawing.Color.Transparent
        Me.rLb_56.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_56.Location = New System.Drawing.Point(31, 550)
        Me.rLb_56.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_56.Name = "rLb_56"
        Me.rLb_56.Size = New System.Drawing.Size(73, 23)
        Me.rLb_56.TabIndex = 182
        Me.rLb_56.Text = "fecha de pago y de entrega"
        Me.rLb_56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_56.Visible = False
        '
        'TB_56
        '
        Me.TB_56.AccessibleDescription = ""
        Me.TB_56.AccessibleName = ""
        Me.TB_56.AllowDrop = True
        Me.TB_56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_56.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_56.Location = New System.Drawing.Point(31, 573)
        Me.TB_56.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_56.MaxLength = 20
        Me.TB_56.Name = "TB_56"
        Me.TB_56.Size = New System.Drawing.Size(73, 30)
        Me.TB_56.TabIndex = 174
        Me.TB_56.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_56.Visible = False
        '
        'CB_57
        '
        Me.CB_57.CausesValidation = False
        Me.CB_57.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_57.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_57.FormattingEnabled = True
        Me.CB_57.Items.AddRange(New Object() {"Referencia la Factura Electrónica.", "NO Referencia la Factura Electrónica."})
        Me.CB_57.Location = New System.Drawing.Point(148, 572)
        Me.CB_57.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_57.MaxLength = 25
        Me.CB_57.Name = "CB_57"
        Me.CB_57.Size = New System.Drawing.Size(91, 31)
        Me.CB_57.TabIndex = 631
        Me.CB_57.Visible = False
        '
        'rLb_57
        '
        Me.rLb_57.AccessibleDescription = ""
        Me.rLb_57.AccessibleName = ""
        Me.rLb_57.BackColor = System.Drawing.Color.Transparent
        Me.rLb_57.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_57.Location = New System.Drawing.Point(148, 540)
        Me.rLb_57.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_57.Name = "rLb_57"
        Me.rLb_57.Size = New System.Drawing.Size(96, 23)
        Me.rLb_57.TabIndex = 177
        Me.rLb_57.Text = "cust_ID"
        Me.rLb_57.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_57.Visible = False
        '
        'TB_60
        '
        Me.TB_60.AccessibleDescription = ""
        Me.TB_60.AccessibleName = ""
        Me.TB_60.AllowDrop = True
        Me.TB_60.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_60.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_60.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_60.Location = New System.Drawing.Point(168, 702)
        Me.TB_60.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_60.Name = "TB_60"
        Me.TB_60.Size = New System.Drawing.Size(173, 30)
        Me.TB_60.TabIndex = 637
        Me.TB_60.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TB_60.Visible = False
        '
        'rLb_59
        '
        Me.rLb_59.AccessibleDescription = ""
        Me.rLb_59.AccessibleName = ""
        Me.rLb_59.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_59.BackColor = System.Drawing.Color.Transparent
        Me.rLb_59.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_59.Location = New System.Drawing.Point(24, 670)
        Me.rLb_59.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_59.Name = "rLb_59"
        Me.rLb_59.Size = New System.Drawing.Size(144, 32)
        Me.rLb_59.TabIndex = 641
        Me.rLb_59.Text = "Bank2"
        Me.rLb_59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_59.Visible = False
        '
        'rLb_60
        '
        Me.rLb_60.AccessibleDescription = ""
        Me.rLb_60.AccessibleName = ""
        Me.rLb_60.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_60.BackColor = System.Drawing.Color.Transparent
        Me.rLb_60.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_60.Location = New System.Drawing.Point(24, 702)
        Me.rLb_60.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_60.Name = "rLb_60"
        Me.rLb_60.Size = New System.Drawing.Size(144, 32)
        Me.rLb_60.TabIndex = 642
        Me.rLb_60.Text = "Value Bank2"
        Me.rLb_60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_60.Visible = False
        '
        'rLb_58
        '
        Me.rLb_58.AccessibleDescription = ""
        Me.rLb_58.AccessibleName = ""
        Me.rLb_58.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rLb_58.BackColor = System.Drawing.Color.Transparent
        Me.rLb_58.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_58.Location = New System.Drawing.Point(19, 641)
        Me.rLb_58.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_58.Name = "rLb_58"
        Me.rLb_58.Size = New System.Drawing.Size(149, 31)
        Me.rLb_58.TabIndex = 640
        Me.rLb_58.Text = "Saldo bank1"
        Me.rLb_58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rLb_58.Visible = False
        '
        'Lb_58
        '
        Me.Lb_58.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lb_58.BackColor = System.Drawing.Color.Transparent
        Me.Lb_58.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_58.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_58.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_58.Location = New System.Drawing.Point(168, 641)
        Me.Lb_58.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_58.Name = "Lb_58"
        Me.Lb_58.Size = New System.Drawing.Size(173, 30)
        Me.Lb_58.TabIndex = 639
        Me.Lb_58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_58.Visible = False
        '
        'CB_59
        '
        Me.CB_59.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_59.CausesValidation = False
        Me.CB_59.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_59.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_59.FormattingEnabled = True
        Me.CB_59.Location = New System.Drawing.Point(168, 671)
        Me.CB_59.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_59.MaxLength = 25
        Me.CB_59.Name = "CB_59"
        Me.CB_59.Size = New System.Drawing.Size(172, 31)
        Me.CB_59.TabIndex = 638
        Me.CB_59.Visible = False
        '
        'PEDIDO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1363, 783)
        Me.Controls.Add(Me.TB_60)
        Me.Controls.Add(Me.rLb_59)
        Me.Controls.Add(Me.rLb_60)
        Me.Controls.Add(Me.rLb_58)
        Me.Controls.Add(Me.Lb_58)
        Me.Controls.Add(Me.CB_59)
        Me.Controls.Add(Me.rrLbx_3)
        Me.Controls.Add(Me.TB_52)
        Me.Controls.Add(Me.rLb_52)
        Me.Controls.Add(Me.Lb_38)
        Me.Controls.Add(Me.CB_57)
        Me.Controls.Add(Me.CB_51)
        Me.Controls.Add(Me.TB_49)
        Me.Controls.Add(Me.rLb_50)
        Me.Controls.Add(Me.rLb_49)
        Me.Controls.Add(Me.rLb_48)
        Me.Controls.Add(Me.Lb_48)
        Me.Controls.Add(Me.rLb_47)
        Me.Controls.Add(Me.Lb_47)
        Me.Controls.Add(Me.Lb_46)
        Me.Controls.Add(Me.rLb_46)
        Me.Controls.Add(Me.CB_45)
        Me.Controls.Add(Me.rLb_45)
        Me.Controls.Add(Me.TB_44)
        Me.Controls.Add(Me.rLb_44)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.rLb_43)
        Me.Controls.Add(Me.Lb_43)
        Me.Controls.Add(Me.Lb_42)
        Me.Controls.Add(Me.TB_42)
        Me.Controls.Add(Me.rLb_42)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.rrLbx_5)
        Me.Controls.Add(Me.rrLbx_4)
        Me.Controls.Add(Me.Lb_19)
        Me.Controls.Add(Me.rLb_19)
        Me.Controls.Add(Me.TB_23)
        Me.Controls.Add(Me.rLb_23)
        Me.Controls.Add(Me.rLb_38)
        Me.Controls.Add(Me.CB_39)
        Me.Controls.Add(Me.rLb_39)
        Me.Controls.Add(Me.rLb_37)
        Me.Controls.Add(Me.rLb_55)
        Me.Controls.Add(Me.rLb_54)
        Me.Controls.Add(Me.rLb_36)
        Me.Controls.Add(Me.rChB_2)
        Me.Controls.Add(Me.rChB_1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TextBox52)
        Me.Controls.Add(Me.rLbx_2)
        Me.Controls.Add(Me.rLbx_1)
        Me.Controls.Add(Me.TB_40)
        Me.Controls.Add(Me.TB_17)
        Me.Controls.Add(Me.rLb_40)
        Me.Controls.Add(Me.rLb_18)
        Me.Controls.Add(Me.rLb_57)
        Me.Controls.Add(Me.rLb_51)
        Me.Controls.Add(Me.rLb_17)
        Me.Controls.Add(Me.TB_22)
        Me.Controls.Add(Me.rLb_22)
        Me.Controls.Add(Me.TB_38)
        Me.Controls.Add(Me.TB_37)
        Me.Controls.Add(Me.TB_55)
        Me.Controls.Add(Me.TB_54)
        Me.Controls.Add(Me.TB_36)
        Me.Controls.Add(Me.TB_21)
        Me.Controls.Add(Me.rLb_21)
        Me.Controls.Add(Me.TB_9)
        Me.Controls.Add(Me.rLb_9)
        Me.Controls.Add(Me.TB_8)
        Me.Controls.Add(Me.rLb_8)
        Me.Controls.Add(Me.TB_7)
        Me.Controls.Add(Me.rLb_7)
        Me.Controls.Add(Me.TB_6)
        Me.Controls.Add(Me.rLb_6)
        Me.Controls.Add(Me.TB_5)
        Me.Controls.Add(Me.rLb_5)
        Me.Controls.Add(Me.TB_56)
        Me.Controls.Add(Me.rLb_56)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.TB_16)
        Me.Controls.Add(Me.rLb_16)
        Me.Controls.Add(Me.TB_14)
        Me.Controls.Add(Me.rLb_14)
        Me.Controls.Add(Me.Lb_15)
        Me.Controls.Add(Me.Lb_18)
        Me.Controls.Add(Me.Lb_35)
        Me.Controls.Add(Me.Lb_34)
        Me.Controls.Add(Me.Lb_33)
        Me.Controls.Add(Me.rLb_35)
        Me.Controls.Add(Me.Lb_13)
        Me.Controls.Add(Me.rLb_34)
        Me.Controls.Add(Me.Lb_12)
        Me.Controls.Add(Me.rLb_33)
        Me.Controls.Add(Me.rLb_15)
        Me.Controls.Add(Me.rLb_13)
        Me.Controls.Add(Me.Lb_11)
        Me.Controls.Add(Me.rLb_12)
        Me.Controls.Add(Me.Lb_3)
        Me.Controls.Add(Me.rLb_11)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CB_31)
        Me.Controls.Add(Me.rLb_31)
        Me.Controls.Add(Me.CB_50)
        Me.Controls.Add(Me.CB_53)
        Me.Controls.Add(Me.rLb_53)
        Me.Controls.Add(Me.CB_30)
        Me.Controls.Add(Me.rLb_30)
        Me.Controls.Add(Me.TB_41)
        Me.Controls.Add(Me.rLb_41)
        Me.Controls.Add(Me.rLb_32)
        Me.Controls.Add(Me.CB_32)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PEDIDO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PEDIDO"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
