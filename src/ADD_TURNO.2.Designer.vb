<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ADD_TURNO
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ADD_TURNO))
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.rrLbx_3 = New System.Windows.Forms.ListView()
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TB_16 = New System.Windows.Forms.TextBox()
        Me.rLb_16 = New System.Windows.Forms.Label()
        Me.rLb_14 = New System.Windows.Forms.Label()
        Me.TB_14 = New System.Windows.Forms.TextBox()
        Me.TB_10 = New System.Windows.Forms.TextBox()
        Me.rLb_10 = New System.Windows.Forms.Label()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.Lb_1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button5
        '
        Me.Button5.BackgroundImage = My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(80, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 40)
        Me.Button5.TabIndex = 169
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackgroundImage = My.Resources.Resources.anular
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.Font = New System.Drawing.Font("Algerian", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Location = New System.Drawing.Point(40, 0)
        Me.Button3.Margin = New System.Windows.Forms.Padding(0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 40)
        Me.Button3.TabIndex = 168
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImage = My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(0, 0)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button4.TabIndex = 167
        Me.Button4.UseVisualStyleBackColor = True
        '
        'rrLbx_3
        '
        Me.rrLbx_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_3.FullRowSelect = True
        Me.rrLbx_3.HideSelection = False
        Me.rrLbx_3.Location = New System.Drawing.Point(3, 271)
        Me.rrLbx_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_3.MultiSelect = False
        Me.rrLbx_3.Name = "rrLbx_3"
        Me.rrLbx_3.ShowItemToolTips = True
        Me.rrLbx_3.Size = New System.Drawing.Size(312, 155)
        Me.rrLbx_3.TabIndex = 192
        Me.rrLbx_3.UseCompatibleStateImageBehavior = False
        Me.rrLbx_3.View = System.Windows.Forms.View.Details
        Me.rrLbx_3.Visible = False
        '
        'rLbx_2
        '
        Me.rLbx_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.CheckBoxes = True
        Me.rLbx_2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(0, 223)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(130, 241)
        Me.rLbx_2.TabIndex = 191
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "TURNOS"
        Me.ColumnHeader4.Width = 100
        '
        'TB_16
        '
        Me.TB_16.AccessibleDescription = ""
        Me.TB_16.AccessibleName = ""
        Me.TB_16.AllowDrop = True
        Me.TB_16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_16.Location = New System.Drawing.Point(0, 104)
        Me.TB_16.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_16.Name = "TB_16"
        Me.TB_16.Size = New System.Drawing.Size(502, 26)
        Me.TB_16.TabIndex = 193
        '
        'rLb_16
        '
        Me.rLb_16.AccessibleDescription = ""
        Me.rLb_16.AccessibleName = ""
        Me.rLb_16.BackColor = System.Drawing.Color.Transparent
        Me.rLb_16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_16.Location = New System.Drawing.Point(0, 85)
        Me.rLb_16.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_16.Name = "rLb_16"
        Me.rLb_16.Size = New System.Drawing.Size(502, 19)
        Me.rLb_16.TabIndex = 194
        Me.rLb_16.Text = "PRODUCTO"
        Me.rLb_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_14
        '
        Me.rLb_14.AccessibleDescription = ""
        Me.rLb_14.AccessibleName = ""
        Me.rLb_14.BackColor = System.Drawing.Color.Transparent
        Me.rLb_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_14.Location = New System.Drawing.Point(0, 40)
        Me.rLb_14.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_14.Name = "rLb_14"
        Me.rLb_14.Size = New System.Drawing.Size(619, 19)
        Me.rLb_14.TabIndex = 194
        Me.rLb_14.Text = "CLIENTE"
        Me.rLb_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TB_14
        '
        Me.TB_14.AccessibleDescription = ""
        Me.TB_14.AccessibleName = ""
        Me.TB_14.AllowDrop = True
        Me.TB_14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_14.Location = New System.Drawing.Point(0, 59)
        Me.TB_14.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_14.Name = "TB_14"
        Me.TB_14.Size = New System.Drawing.Size(619, 26)
        Me.TB_14.TabIndex = 193
        '
        'TB_10
        '
        Me.TB_10.AccessibleDescription = ""
        Me.TB_10.AccessibleName = ""
        Me.TB_10.AllowDrop = True
        Me.TB_10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_10.Location = New System.Drawing.Point(0, 149)
        Me.TB_10.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_10.MaxLength = 200
        Me.TB_10.Multiline = True
        Me.TB_10.Name = "TB_10"
        Me.TB_10.Size = New System.Drawing.Size(619, 74)
        Me.TB_10.TabIndex = 195
        '
        'rLb_10
        '
        Me.rLb_10.AccessibleDescription = ""
        Me.rLb_10.AccessibleName = ""
        Me.rLb_10.BackColor = System.Drawing.Color.Transparent
        Me.rLb_10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_10.Location = New System.Drawing.Point(0, 130)
        Me.rLb_10.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_10.Name = "rLb_10"
        Me.rLb_10.Size = New System.Drawing.Size(619, 19)
        Me.rLb_10.TabIndex = 196
        Me.rLb_10.Text = "OBSERVACIONES"
        Me.rLb_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rLb_1
        '
        Me.rLb_1.AccessibleDescription = ""
        Me.rLb_1.AccessibleName = ""
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(502, 85)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(117, 19)
        Me.rLb_1.TabIndex = 194
        Me.rLb_1.Text = "PRECIO"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lb_1
        '
        Me.Lb_1.BackColor = System.Drawing.Color.Transparent
        Me.Lb_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_1.Location = New System.Drawing.Point(502, 104)
        Me.Lb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_1.Name = "Lb_1"
        Me.Lb_1.Size = New System.Drawing.Size(117, 26)
        Me.Lb_1.TabIndex = 197
        Me.Lb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = ""
        Me.Label1.AccessibleName = ""
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(180, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(441, 28)
        Me.Label1.TabIndex = 194
        Me.Label1.Text = "¡¡¡Feliz Cumpleaños!!!"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'ADD_TURNO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 472)
        Me.Controls.Add(Me.Lb_1)
        Me.Controls.Add(Me.TB_10)
        Me.Controls.Add(Me.rLb_10)
        Me.Controls.Add(Me.TB_14)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rLb_14)
        Me.Controls.Add(Me.TB_16)
        Me.Controls.Add(Me.rLb_16)
        Me.Controls.Add(Me.rrLbx_3)
        Me.Controls.Add(Me.rLbx_2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ADD_TURNO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ADD_TURNO"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
