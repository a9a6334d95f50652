<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PRICES_CLIENT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PRICES_CLIENT))
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TB_16 = New System.Windows.Forms.TextBox()
        Me.rLb_16 = New System.Windows.Forms.Label()
        Me.TB_9 = New System.Windows.Forms.TextBox()
        Me.rLb_9 = New System.Windows.Forms.Label()
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.rrLbx_3 = New System.Windows.Forms.ListView()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'Button5
        '
        Me.Button5.BackgroundImage = Global.CalvaTo.My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(80, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 40)
        Me.Button5.TabIndex = 166
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackgroundImage = Global.CalvaTo.My.Resources.Resources.anular
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Font = New System.Drawing.Font("Algerian", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(40, 0)
        Me.Button3.Margin = New System.Windows.Forms.Padding(0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 40)
        Me.Button3.TabIndex = 165
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImage = Global.CalvaTo.My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(0, 0)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button4.TabIndex = 164
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TB_16
        '
        Me.TB_16.AccessibleDescription = ""
        Me.TB_16.AccessibleName = ""
        Me.TB_16.AllowDrop = True
        Me.TB_16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_16.Location = New System.Drawing.Point(0, 59)
        Me.TB_16.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_16.Name = "TB_16"
        Me.TB_16.Size = New System.Drawing.Size(619, 26)
        Me.TB_16.TabIndex = 0
        '
        'rLb_16
        '
        Me.rLb_16.AccessibleDescription = ""
        Me.rLb_16.AccessibleName = ""
        Me.rLb_16.BackColor = System.Drawing.Color.Transparent
        Me.rLb_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_16.Location = New System.Drawing.Point(0, 40)
        Me.rLb_16.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_16.Name = "rLb_16"
        Me.rLb_16.Size = New System.Drawing.Size(619, 19)
        Me.rLb_16.TabIndex = 186
        Me.rLb_16.Text = "PRODUCTO"
        Me.rLb_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_9
        '
        Me.TB_9.AccessibleDescription = ""
        Me.TB_9.AccessibleName = ""
        Me.TB_9.AllowDrop = True
        Me.TB_9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_9.Location = New System.Drawing.Point(619, 59)
        Me.TB_9.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_9.MaxLength = 13
        Me.TB_9.Name = "TB_9"
        Me.TB_9.Size = New System.Drawing.Size(133, 26)
        Me.TB_9.TabIndex = 1
        Me.TB_9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_9
        '
        Me.rLb_9.AccessibleDescription = ""
        Me.rLb_9.AccessibleName = ""
        Me.rLb_9.BackColor = System.Drawing.Color.Transparent
        Me.rLb_9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_9.Location = New System.Drawing.Point(619, 40)
        Me.rLb_9.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_9.Name = "rLb_9"
        Me.rLb_9.Size = New System.Drawing.Size(133, 19)
        Me.rLb_9.TabIndex = 188
        Me.rLb_9.Text = "VALOR"
        Me.rLb_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLbx_2
        '
        Me.rLbx_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader2, Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader5})
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(0, 178)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.MultiSelect = False
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(752, 265)
        Me.rLbx_2.TabIndex = 189
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ITEM"
        Me.ColumnHeader4.Width = 50
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "CÓDIGO"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "PRODUCTO"
        Me.ColumnHeader1.Width = 330
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "VALOR"
        Me.ColumnHeader3.Width = 120
        '
        'rrLbx_3
        '
        Me.rrLbx_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_3.FullRowSelect = True
        Me.rrLbx_3.HideSelection = False
        Me.rrLbx_3.Location = New System.Drawing.Point(19, 119)
        Me.rrLbx_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_3.MultiSelect = False
        Me.rrLbx_3.Name = "rrLbx_3"
        Me.rrLbx_3.ShowItemToolTips = True
        Me.rrLbx_3.Size = New System.Drawing.Size(211, 155)
        Me.rrLbx_3.TabIndex = 190
        Me.rrLbx_3.UseCompatibleStateImageBehavior = False
        Me.rrLbx_3.View = System.Windows.Forms.View.Details
        Me.rrLbx_3.Visible = False
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.AllowDrop = True
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(0, 104)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.MaxLength = 200
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(752, 74)
        Me.TB_10.TabIndex = 197
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(0, 85)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(752, 19)
        Me.rLb_10.TabIndex = 198
        Me.rLb_10.Text = "OBSERVACIONES"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "OBSERVACIÓN"
        Me.ColumnHeader5.Width = 160
        '
        'PRICES_CLIENT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.CalvaTo.My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(754, 472)
        Me.Controls.Add(Me.rrLbx_3)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.rLbx_2)
        Me.Controls.Add(Me.TB_9)
        Me.Controls.Add(Me.rLb_9)
        Me.Controls.Add(Me.TB_16)
        Me.Controls.Add(Me.rLb_16)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "PRICES_CLIENT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PRICES_CLIENT"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
