<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CODIGOS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CODIGOS))
        Me.rLbx_2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TB_37 = New System.Windows.Forms.TextBox()
        Me.rLb_37 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.rChB_1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rLbx_2
        '
        Me.rLbx_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rLbx_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rLbx_2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader2})
        Me.rLbx_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLbx_2.FullRowSelect = True
        Me.rLbx_2.HideSelection = False
        Me.rLbx_2.Location = New System.Drawing.Point(0, 59)
        Me.rLbx_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLbx_2.MultiSelect = False
        Me.rLbx_2.Name = "rLbx_2"
        Me.rLbx_2.ShowItemToolTips = True
        Me.rLbx_2.Size = New System.Drawing.Size(921, 339)
        Me.rLbx_2.TabIndex = 152
        Me.rLbx_2.UseCompatibleStateImageBehavior = False
        Me.rLbx_2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ITEM"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "CÓDIGO DE BARRAS"
        Me.ColumnHeader2.Width = 606
        '
        'TB_37
        '
        Me.TB_37.AllowDrop = True
        Me.TB_37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_37.Location = New System.Drawing.Point(669, 19)
        Me.TB_37.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_37.MaxLength = 200
        Me.TB_37.Name = "TB_37"
        Me.TB_37.Size = New System.Drawing.Size(252, 26)
        Me.TB_37.TabIndex = 154
        Me.TB_37.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rLb_37
        '
        Me.rLb_37.BackColor = System.Drawing.Color.Transparent
        Me.rLb_37.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_37.Location = New System.Drawing.Point(669, 0)
        Me.rLb_37.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_37.Name = "rLb_37"
        Me.rLb_37.Size = New System.Drawing.Size(252, 19)
        Me.rLb_37.TabIndex = 155
        Me.rLb_37.Text = "N° CÓDIGOS DE BARRA"
        Me.rLb_37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.BackgroundImage = My.Resources.Resources.grabar
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.Location = New System.Drawing.Point(0, 0)
        Me.Button4.Margin = New System.Windows.Forms.Padding(0)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 40)
        Me.Button4.TabIndex = 159
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 40)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(668, 19)
        Me.Label1.TabIndex = 155
        Me.Label1.Text = "DESCRIPCIÓN DEL PRODUCTO"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Button3.TabIndex = 160
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackgroundImage = My.Resources.Resources.ayuda
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.Location = New System.Drawing.Point(80, 0)
        Me.Button5.Margin = New System.Windows.Forms.Padding(0)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 40)
        Me.Button5.TabIndex = 163
        Me.Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button5.UseVisualStyleBackColor = True
        '
        'rChB_1
        '
        Me.rChB_1.AutoSize = True
        Me.rChB_1.BackColor = System.Drawing.Color.Transparent
        Me.rChB_1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rChB_1.Location = New System.Drawing.Point(361, 0)
        Me.rChB_1.Name = "rChB_1"
        Me.rChB_1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.rChB_1.Size = New System.Drawing.Size(305, 17)
        Me.rChB_1.TabIndex = 604
        Me.rChB_1.Text = "Revisar si el código existe actualmente en la base de datos"
        Me.rChB_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rChB_1.UseVisualStyleBackColor = False
        Me.rChB_1.Visible = False
        '
        'Button1
        '
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(120, 0)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(204, 40)
        Me.Button1.TabIndex = 163
        Me.Button1.Text = "Traer Códigos Guardados"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CODIGOS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(922, 406)
        Me.Controls.Add(Me.rChB_1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TB_37)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rLb_37)
        Me.Controls.Add(Me.rLbx_2)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "CODIGOS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CODIGOS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rLbx_2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TB_37 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_37 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents rChB_1 As CheckBox
    Friend WithEvents Button1 As Button
End Class
