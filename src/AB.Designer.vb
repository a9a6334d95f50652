<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AB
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
        Me.Lb_T = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rLb_1 = New System.Windows.Forms.Label()
        Me.TB_1 = New System.Windows.Forms.TextBox()
        Me.rLb_2 = New System.Windows.Forms.Label()
        Me.TB_2 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lb_T
        '
        Me.Lb_T.BackColor = System.Drawing.Color.Black
        Me.Lb_T.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_T.ForeColor = System.Drawing.Color.White
        Me.Lb_T.Location = New System.Drawing.Point(0, 0)
        Me.Lb_T.Name = "Lb_T"
        Me.Lb_T.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.Lb_T.Size = New System.Drawing.Size(360, 31)
        Me.Lb_T.TabIndex = 10
        Me.Lb_T.Text = "CalvaTo"
        Me.Lb_T.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DarkRed
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(326, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 31)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "X"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'rLb_1
        '
        Me.rLb_1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_1.Location = New System.Drawing.Point(30, 50)
        Me.rLb_1.Name = "rLb_1"
        Me.rLb_1.Size = New System.Drawing.Size(300, 18)
        Me.rLb_1.TabIndex = 11
        Me.rLb_1.Text = "USUARIO (CORREO)"
        '
        'TB_1
        '
        Me.TB_1.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.TB_1.Location = New System.Drawing.Point(30, 70)
        Me.TB_1.MaxLength = 100
        Me.TB_1.Name = "TB_1"
        Me.TB_1.Size = New System.Drawing.Size(300, 24)
        Me.TB_1.TabIndex = 1
        '
        'rLb_2
        '
        Me.rLb_2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rLb_2.Location = New System.Drawing.Point(30, 106)
        Me.rLb_2.Name = "rLb_2"
        Me.rLb_2.Size = New System.Drawing.Size(300, 18)
        Me.rLb_2.TabIndex = 12
        Me.rLb_2.Text = "CONTRASEÑA"
        '
        'TB_2
        '
        Me.TB_2.Font = New System.Drawing.Font("Arial", 11.0!)
        Me.TB_2.Location = New System.Drawing.Point(30, 126)
        Me.TB_2.MaxLength = 100
        Me.TB_2.Name = "TB_2"
        Me.TB_2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TB_2.Size = New System.Drawing.Size(300, 24)
        Me.TB_2.TabIndex = 2
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Black
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(30, 170)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(300, 34)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "INGRESAR"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'AB
        '
        Me.AcceptButton = Me.Button4
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(360, 230)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TB_2)
        Me.Controls.Add(Me.rLb_2)
        Me.Controls.Add(Me.TB_1)
        Me.Controls.Add(Me.rLb_1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Lb_T)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "AB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalvaTo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lb_T As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents rLb_1 As Label
    Friend WithEvents TB_1 As TextBox
    Friend WithEvents rLb_2 As Label
    Friend WithEvents TB_2 As TextBox
    Friend WithEvents Button4 As Button
End Class
