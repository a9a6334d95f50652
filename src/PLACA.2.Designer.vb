<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PLACA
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PLACA))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBox52 = New System.Windows.Forms.TextBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.Lb_15 = New System.Windows.Forms.Label()
        Me.rLb_15 = New System.Windows.Forms.Label()
        Me.rLb_18 = New System.Windows.Forms.Label()
        Me.Lb_18 = New System.Windows.Forms.Label()
        Me.Lb_13 = New System.Windows.Forms.Label()
        Me.rLb_13 = New System.Windows.Forms.Label()
        Me.CB_39 = New System.Windows.Forms.ComboBox()
        Me.rLb_39 = New System.Windows.Forms.Label()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = Global.CalvaTo.My.Resources.Resources.LOGO_POS_MOBILE_APP
        Me.PictureBox1.Location = New System.Drawing.Point(666, 394)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(284, 53)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'TextBox52
        '
        Me.TextBox52.AccessibleDescription = ""
        Me.TextBox52.AccessibleName = ""
        Me.TextBox52.AllowDrop = True
        Me.TextBox52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox52.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox52.Location = New System.Drawing.Point(249, 13)
        Me.TextBox52.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox52.Name = "TextBox52"
        Me.TextBox52.Size = New System.Drawing.Size(80, 26)
        Me.TextBox52.TabIndex = 608
        Me.TextBox52.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Button10
        '
        Me.Button10.BackgroundImage = Global.CalvaTo.My.Resources.Resources.imprimir
        Me.Button10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button10.Location = New System.Drawing.Point(120, 0)
        Me.Button10.Margin = New System.Windows.Forms.Padding(0)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(40, 40)
        Me.Button10.TabIndex = 607
        Me.Button10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Button10.UseVisualStyleBackColor = True
        Me.Button10.Visible = False
        '
        'Button5
        '
        Me.Button5.BackgroundImage = Global.CalvaTo.My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(160, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 40)
        Me.Button5.TabIndex = 606
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button3
        '
        Me.Button3.BackgroundImage = Global.CalvaTo.My.Resources.Resources.anular
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Font = New System.Drawing.Font("Algerian", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(80, 0)
        Me.Button3.Margin = New System.Windows.Forms.Padding(0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 40)
        Me.Button3.TabIndex = 603
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.BackgroundImage = Global.CalvaTo.My.Resources.Resources.limpiar
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Location = New System.Drawing.Point(40, 0)
        Me.Button2.Margin = New System.Windows.Forms.Padding(0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 40)
        Me.Button2.TabIndex = 604
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button1.BackgroundImage = Global.CalvaTo.My.Resources.Resources.recuperar
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Font = New System.Drawing.Font("Algerian", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Green
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 40)
        Me.Button1.TabIndex = 605
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TB_1
        '
        Me.TB_1.AccessibleDescription = ""
        Me.TB_1.AccessibleName = ""
        Me.TB_1.AllowDrop = True
        Me.TB_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_1.Font = New System.Drawing.Font("Arial", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(6, 91)
        Me.TB_1.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(270, 63)
        Me.TB_1.TabIndex = 0
        Me.TB_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'rLb_1
        '
        Me.rLb_1.AccessibleDescription = ""
        Me.rLb_1.AccessibleName = ""
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(6, 72)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(270, 19)
        Me.rLb_1.TabIndex = 624
        Me.rLb_1.Text = "PLACA N°"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_15
        '
        Me.Lb_15.BackColor = System.Drawing.Color.Transparent
        Me.Lb_15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_15.Font = New System.Drawing.Font("Arial", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_15.Location = New System.Drawing.Point(6, 211)
        Me.Lb_15.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_15.Name = "Lb_15"
        Me.Lb_15.Size = New System.Drawing.Size(644, 122)
        Me.Lb_15.TabIndex = 626
        Me.Lb_15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rLb_15
        '
        Me.rLb_15.BackColor = System.Drawing.Color.Transparent
        Me.rLb_15.Font = New System.Drawing.Font("Arial", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_15.Location = New System.Drawing.Point(6, 167)
        Me.rLb_15.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_15.Name = "rLb_15"
        Me.rLb_15.Size = New System.Drawing.Size(644, 44)
        Me.rLb_15.TabIndex = 625
        Me.rLb_15.Text = "TOTAL A PAGAR $"
        Me.rLb_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_18
        '
        Me.rLb_18.AccessibleDescription = ""
        Me.rLb_18.AccessibleName = ""
        Me.rLb_18.BackColor = System.Drawing.Color.Transparent
        Me.rLb_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_18.Location = New System.Drawing.Point(329, 139)
        Me.rLb_18.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_18.Name = "rLb_18"
        Me.rLb_18.Size = New System.Drawing.Size(131, 19)
        Me.rLb_18.TabIndex = 628
        Me.rLb_18.Text = "IMPUESTO $"
        Me.rLb_18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_18
        '
        Me.Lb_18.BackColor = System.Drawing.Color.Transparent
        Me.Lb_18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_18.Location = New System.Drawing.Point(460, 129)
        Me.Lb_18.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_18.Name = "Lb_18"
        Me.Lb_18.Size = New System.Drawing.Size(190, 38)
        Me.Lb_18.TabIndex = 627
        Me.Lb_18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lb_13
        '
        Me.Lb_13.BackColor = System.Drawing.Color.Transparent
        Me.Lb_13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_13.Location = New System.Drawing.Point(460, 91)
        Me.Lb_13.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_13.Name = "Lb_13"
        Me.Lb_13.Size = New System.Drawing.Size(190, 38)
        Me.Lb_13.TabIndex = 630
        Me.Lb_13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rLb_13
        '
        Me.rLb_13.BackColor = System.Drawing.Color.Transparent
        Me.rLb_13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_13.Location = New System.Drawing.Point(304, 94)
        Me.rLb_13.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_13.Name = "rLb_13"
        Me.rLb_13.Size = New System.Drawing.Size(156, 19)
        Me.rLb_13.TabIndex = 629
        Me.rLb_13.Text = "SUBTOTAL $"
        Me.rLb_13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CB_39
        '
        Me.CB_39.CausesValidation = False
        Me.CB_39.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_39.FormattingEnabled = True
        Me.CB_39.Location = New System.Drawing.Point(602, 28)
        Me.CB_39.MaxLength = 25
        Me.CB_39.Name = "CB_39"
        Me.CB_39.Size = New System.Drawing.Size(48, 26)
        Me.CB_39.TabIndex = 632
        '
        'rLb_39
        '
        Me.rLb_39.AccessibleDescription = ""
        Me.rLb_39.AccessibleName = ""
        Me.rLb_39.BackColor = System.Drawing.Color.Transparent
        Me.rLb_39.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_39.Location = New System.Drawing.Point(602, 6)
        Me.rLb_39.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_39.Name = "rLb_39"
        Me.rLb_39.Size = New System.Drawing.Size(48, 19)
        Me.rLb_39.TabIndex = 631
        Me.rLb_39.Text = "TC"
        Me.rLb_39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintDocument1
        '
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.AllowDrop = True
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(6, 366)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(644, 81)
        Me.TB_10.TabIndex = 633
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(6, 347)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(644, 19)
        Me.rLb_10.TabIndex = 634
        Me.rLb_10.Text = "OBSERVACIONES"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PLACA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 459)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.CB_39)
        Me.Controls.Add(Me.rLb_39)
        Me.Controls.Add(Me.Lb_13)
        Me.Controls.Add(Me.rLb_13)
        Me.Controls.Add(Me.rLb_18)
        Me.Controls.Add(Me.Lb_18)
        Me.Controls.Add(Me.Lb_15)
        Me.Controls.Add(Me.rLb_15)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.TextBox52)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "PLACA"
        Me.Text = "PLACA"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
