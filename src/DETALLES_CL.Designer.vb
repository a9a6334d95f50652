<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DETALLES_CL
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DETALLES_CL))
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.rLb_3 = New System.Windows.Forms.Label()
        Me.TB_3 = New System.Windows.Forms.TextBox()
        Me.rLb_4 = New System.Windows.Forms.Label()
        Me.TB_4 = New System.Windows.Forms.TextBox()
        Me.rLb_5 = New System.Windows.Forms.Label()
        Me.TB_5 = New System.Windows.Forms.TextBox()
        Me.rLb_6 = New System.Windows.Forms.Label()
        Me.TB_6 = New System.Windows.Forms.TextBox()
        Me.rrLbx_3 = New System.Windows.Forms.ListView()
        Me.rLb_7 = New System.Windows.Forms.Label()
        Me.TB_7 = New System.Windows.Forms.TextBox()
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
        'rLbx_2
        '
        Me.rLbx_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(0, 198)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.MultiSelect = False
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(752, 265)
        Me.rLbx_2.TabIndex = 190
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        Me.rLbx_2.Visible = False
        '
        'TB_1
        '
        Me.TB_1.AccessibleDescription = ""
        Me.TB_1.AccessibleName = ""
        Me.TB_1.AllowDrop = True
        Me.TB_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_1.Location = New System.Drawing.Point(9, 69)
        Me.TB_1.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(85, 26)
        Me.TB_1.TabIndex = 191
        Me.TB_1.Visible = False
        '
        'rLb_1
        '
        Me.rLb_1.AccessibleDescription = ""
        Me.rLb_1.AccessibleName = ""
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(9, 50)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(85, 19)
        Me.rLb_1.TabIndex = 192
        Me.rLb_1.Text = "DATO1"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_1.Visible = False
        '
        'rLb_2
        '
        Me.rLb_2.AccessibleDescription = ""
        Me.rLb_2.AccessibleName = ""
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(104, 50)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(85, 19)
        Me.rLb_2.TabIndex = 192
        Me.rLb_2.Text = "DATO1"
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
        Me.TB_2.Location = New System.Drawing.Point(104, 69)
        Me.TB_2.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_2.Name = "TB_2"
        Me.TB_2.Size = New System.Drawing.Size(85, 26)
        Me.TB_2.TabIndex = 191
        Me.TB_2.Visible = False
        '
        'rLb_3
        '
        Me.rLb_3.AccessibleDescription = ""
        Me.rLb_3.AccessibleName = ""
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(206, 50)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(85, 19)
        Me.rLb_3.TabIndex = 192
        Me.rLb_3.Text = "DATO1"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rLb_3.Visible = False
        '
        'TB_3
        '
        Me.TB_3.AccessibleDescription = ""
        Me.TB_3.AccessibleName = ""
        Me.TB_3.AllowDrop = True
        Me.TB_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_3.Location = New System.Drawing.Point(206, 69)
        Me.TB_3.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_3.Name = "TB_3"
        Me.TB_3.Size = New System.Drawing.Size(85, 26)
        Me.TB_3.TabIndex = 191
        Me.TB_3.Visible = False
        '
        'rLb_4
        '
        Me.rLb_4.AccessibleDescription = ""
        Me.rLb_4.AccessibleName = ""
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(300, 50)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(85, 19)
        Me.rLb_4.TabIndex = 192
        Me.rLb_4.Text = "DATO1"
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
        Me.TB_4.Location = New System.Drawing.Point(300, 69)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(85, 26)
        Me.TB_4.TabIndex = 191
        Me.TB_4.Visible = False
        '
        'rLb_5
        '
        Me.rLb_5.AccessibleDescription = ""
        Me.rLb_5.AccessibleName = ""
        Me.rLb_5.BackColor = System.Drawing.Color.Transparent
        Me.rLb_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_5.Location = New System.Drawing.Point(394, 50)
        Me.rLb_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_5.Name = "rLb_5"
        Me.rLb_5.Size = New System.Drawing.Size(85, 19)
        Me.rLb_5.TabIndex = 192
        Me.rLb_5.Text = "DATO1"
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
        Me.TB_5.Location = New System.Drawing.Point(394, 69)
        Me.TB_5.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_5.Name = "TB_5"
        Me.TB_5.Size = New System.Drawing.Size(85, 26)
        Me.TB_5.TabIndex = 191
        Me.TB_5.Visible = False
        '
        'rLb_6
        '
        Me.rLb_6.AccessibleDescription = ""
        Me.rLb_6.AccessibleName = ""
        Me.rLb_6.BackColor = System.Drawing.Color.Transparent
        Me.rLb_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_6.Location = New System.Drawing.Point(490, 50)
        Me.rLb_6.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_6.Name = "rLb_6"
        Me.rLb_6.Size = New System.Drawing.Size(139, 19)
        Me.rLb_6.TabIndex = 192
        Me.rLb_6.Text = "notas lineas"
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
        Me.TB_6.Location = New System.Drawing.Point(490, 69)
        Me.TB_6.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_6.Name = "TB_6"
        Me.TB_6.Size = New System.Drawing.Size(139, 26)
        Me.TB_6.TabIndex = 191
        Me.TB_6.Visible = False
        '
        'rrLbx_3
        '
        Me.rrLbx_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rrLbx_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rrLbx_3.FullRowSelect = True
        Me.rrLbx_3.HideSelection = False
        Me.rrLbx_3.Location = New System.Drawing.Point(9, 198)
        Me.rrLbx_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rrLbx_3.MultiSelect = False
        Me.rrLbx_3.Name = "rrLbx_3"
        Me.rrLbx_3.ShowItemToolTips = True
        Me.rrLbx_3.Size = New System.Drawing.Size(422, 279)
        Me.rrLbx_3.TabIndex = 193
        Me.rrLbx_3.UseCompatibleStateImageBehavior = False
        Me.rrLbx_3.View = System.Windows.Forms.View.Details
        Me.rrLbx_3.Visible = False
        '
        'rLb_7
        '
        Me.rLb_7.AccessibleDescription = ""
        Me.rLb_7.AccessibleName = ""
        Me.rLb_7.BackColor = System.Drawing.Color.Transparent
        Me.rLb_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_7.Location = New System.Drawing.Point(660, 90)
        Me.rLb_7.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_7.Name = "rLb_7"
        Me.rLb_7.Size = New System.Drawing.Size(85, 19)
        Me.rLb_7.TabIndex = 192
        Me.rLb_7.Text = "CIUDAD"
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
        Me.TB_7.Location = New System.Drawing.Point(660, 109)
        Me.TB_7.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_7.Name = "TB_7"
        Me.TB_7.Size = New System.Drawing.Size(85, 26)
        Me.TB_7.TabIndex = 191
        Me.TB_7.Visible = False
        '
        'DETALLES_CL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 472)
        Me.Controls.Add(Me.rrLbx_3)
        Me.Controls.Add(Me.TB_6)
        Me.Controls.Add(Me.rLb_6)
        Me.Controls.Add(Me.TB_7)
        Me.Controls.Add(Me.rLb_7)
        Me.Controls.Add(Me.TB_5)
        Me.Controls.Add(Me.rLb_5)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.TB_3)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.rLbx_2)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "DETALLES_CL"
        Me.Text = "DETALLES_CL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rLbx_2 As System.Windows.Forms.ListView
    Friend WithEvents TB_1 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_1 As System.Windows.Forms.Label
    Friend WithEvents rLb_2 As System.Windows.Forms.Label
    Friend WithEvents TB_2 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_3 As System.Windows.Forms.Label
    Friend WithEvents TB_3 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_4 As System.Windows.Forms.Label
    Friend WithEvents TB_4 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_5 As System.Windows.Forms.Label
    Friend WithEvents TB_5 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_6 As System.Windows.Forms.Label
    Friend WithEvents TB_6 As System.Windows.Forms.TextBox
    Friend WithEvents rrLbx_3 As System.Windows.Forms.ListView
    Friend WithEvents rLb_7 As System.Windows.Forms.Label
    Friend WithEvents TB_7 As System.Windows.Forms.TextBox
End Class
