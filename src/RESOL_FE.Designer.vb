<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RESOL_FE
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.Lb_1 = New System.Windows.Forms.Label()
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
        Me.rLb_7 = New System.Windows.Forms.Label()
        Me.TB_7 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rLb_1
        '
        Me.rLb_1.BackColor = System.Drawing.Color.Transparent
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(12, 20)
        Me.rLb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(300, 19)
        Me.rLb_1.Text = "PREFIJO"
        Me.rLb_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_1
        '
        Me.Lb_1.BackColor = System.Drawing.Color.Transparent
        Me.Lb_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lb_1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_1.Location = New System.Drawing.Point(12, 39)
        Me.Lb_1.Margin = New System.Windows.Forms.Padding(0)
        Me.Lb_1.Name = "Lb_1"
        Me.Lb_1.Size = New System.Drawing.Size(300, 26)
        Me.Lb_1.Text = ""
        Me.Lb_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rLb_2
        '
        Me.rLb_2.BackColor = System.Drawing.Color.Transparent
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(12, 80)
        Me.rLb_2.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(300, 19)
        Me.rLb_2.Text = "RESOLUCIÓN"
        Me.rLb_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_2
        '
        Me.TB_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_2.Location = New System.Drawing.Point(12, 99)
        Me.TB_2.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_2.MaxLength = 50
        Me.TB_2.Name = "TB_2"
        Me.TB_2.Size = New System.Drawing.Size(300, 26)
        Me.TB_2.TabIndex = 1
        '
        'rLb_3
        '
        Me.rLb_3.BackColor = System.Drawing.Color.Transparent
        Me.rLb_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_3.Location = New System.Drawing.Point(12, 140)
        Me.rLb_3.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_3.Name = "rLb_3"
        Me.rLb_3.Size = New System.Drawing.Size(300, 19)
        Me.rLb_3.Text = "FECHA RESOLUCIÓN (AAAA-MM-DD)"
        Me.rLb_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_3
        '
        Me.TB_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_3.Location = New System.Drawing.Point(12, 159)
        Me.TB_3.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_3.MaxLength = 10
        Me.TB_3.Name = "TB_3"
        Me.TB_3.Size = New System.Drawing.Size(300, 26)
        Me.TB_3.TabIndex = 2
        '
        'rLb_4
        '
        Me.rLb_4.BackColor = System.Drawing.Color.Transparent
        Me.rLb_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_4.Location = New System.Drawing.Point(320, 140)
        Me.rLb_4.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_4.Name = "rLb_4"
        Me.rLb_4.Size = New System.Drawing.Size(300, 19)
        Me.rLb_4.Text = "VIGENTE HASTA (AAAA-MM-DD)"
        Me.rLb_4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_4
        '
        Me.TB_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_4.Location = New System.Drawing.Point(320, 159)
        Me.TB_4.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_4.MaxLength = 10
        Me.TB_4.Name = "TB_4"
        Me.TB_4.Size = New System.Drawing.Size(300, 26)
        Me.TB_4.TabIndex = 3
        '
        'rLb_5
        '
        Me.rLb_5.BackColor = System.Drawing.Color.Transparent
        Me.rLb_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_5.Location = New System.Drawing.Point(12, 200)
        Me.rLb_5.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_5.Name = "rLb_5"
        Me.rLb_5.Size = New System.Drawing.Size(300, 19)
        Me.rLb_5.Text = "DESDE"
        Me.rLb_5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_5
        '
        Me.TB_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_5.Location = New System.Drawing.Point(12, 219)
        Me.TB_5.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_5.MaxLength = 15
        Me.TB_5.Name = "TB_5"
        Me.TB_5.Size = New System.Drawing.Size(300, 26)
        Me.TB_5.TabIndex = 4
        '
        'rLb_6
        '
        Me.rLb_6.BackColor = System.Drawing.Color.Transparent
        Me.rLb_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_6.Location = New System.Drawing.Point(320, 200)
        Me.rLb_6.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_6.Name = "rLb_6"
        Me.rLb_6.Size = New System.Drawing.Size(300, 19)
        Me.rLb_6.Text = "HASTA"
        Me.rLb_6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_6
        '
        Me.TB_6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_6.Location = New System.Drawing.Point(320, 219)
        Me.TB_6.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_6.MaxLength = 15
        Me.TB_6.Name = "TB_6"
        Me.TB_6.Size = New System.Drawing.Size(300, 26)
        Me.TB_6.TabIndex = 5
        '
        'rLb_7
        '
        Me.rLb_7.BackColor = System.Drawing.Color.Transparent
        Me.rLb_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_7.Location = New System.Drawing.Point(12, 260)
        Me.rLb_7.Margin = New System.Windows.Forms.Padding(0)
        Me.rLb_7.Name = "rLb_7"
        Me.rLb_7.Size = New System.Drawing.Size(608, 19)
        Me.rLb_7.Text = "CLAVE TÉCNICA"
        Me.rLb_7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_7
        '
        Me.TB_7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_7.Location = New System.Drawing.Point(12, 279)
        Me.TB_7.Margin = New System.Windows.Forms.Padding(0)
        Me.TB_7.MaxLength = 100
        Me.TB_7.Name = "TB_7"
        Me.TB_7.Size = New System.Drawing.Size(608, 26)
        Me.TB_7.TabIndex = 6
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Transparent
        Me.Button4.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Button4.Location = New System.Drawing.Point(220, 320)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(200, 39)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "GRABAR (ALT+A)"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'RESOL_FE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(640, 375)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TB_7)
        Me.Controls.Add(Me.rLb_7)
        Me.Controls.Add(Me.TB_6)
        Me.Controls.Add(Me.rLb_6)
        Me.Controls.Add(Me.TB_5)
        Me.Controls.Add(Me.rLb_5)
        Me.Controls.Add(Me.TB_4)
        Me.Controls.Add(Me.rLb_4)
        Me.Controls.Add(Me.TB_3)
        Me.Controls.Add(Me.rLb_3)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.Lb_1)
        Me.Controls.Add(Me.rLb_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "RESOL_FE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RESOL_FE"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rLb_1 As Label
    Friend WithEvents Lb_1 As Label
    Friend WithEvents rLb_2 As Label
    Friend WithEvents TB_2 As TextBox
    Friend WithEvents rLb_3 As Label
    Friend WithEvents TB_3 As TextBox
    Friend WithEvents rLb_4 As Label
    Friend WithEvents TB_4 As TextBox
    Friend WithEvents rLb_5 As Label
    Friend WithEvents TB_5 As TextBox
    Friend WithEvents rLb_6 As Label
    Friend WithEvents TB_6 As TextBox
    Friend WithEvents rLb_7 As Label
    Friend WithEvents TB_7 As TextBox
    Friend WithEvents Button4 As Button
End Class
