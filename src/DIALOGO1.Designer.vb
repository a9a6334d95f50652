<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DIALOGO1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DIALOGO1))
        Me.CBTf1 = New System.Windows.Forms.Button()
        Me.CBTf2 = New System.Windows.Forms.Button()
        Me.CBTf3 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CBTf1
        '
        Me.CBTf1.BackColor = System.Drawing.Color.Transparent
        Me.CBTf1.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf1.FlatAppearance.BorderSize = 0
        Me.CBTf1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf1.ForeColor = System.Drawing.Color.Black
        Me.CBTf1.Location = New System.Drawing.Point(33, 37)
        Me.CBTf1.Name = "CBTf1"
        Me.CBTf1.Size = New System.Drawing.Size(238, 32)
        Me.CBTf1.TabIndex = 2
        Me.CBTf1.Text = "IMPRIMIR"
        Me.CBTf1.UseVisualStyleBackColor = False
        '
        'CBTf2
        '
        Me.CBTf2.BackColor = System.Drawing.Color.Transparent
        Me.CBTf2.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf2.FlatAppearance.BorderSize = 0
        Me.CBTf2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf2.ForeColor = System.Drawing.Color.Black
        Me.CBTf2.Location = New System.Drawing.Point(33, 93)
        Me.CBTf2.Name = "CBTf2"
        Me.CBTf2.Size = New System.Drawing.Size(238, 32)
        Me.CBTf2.TabIndex = 2
        Me.CBTf2.Text = "GUARDAR PDF"
        Me.CBTf2.UseVisualStyleBackColor = False
        '
        'CBTf3
        '
        Me.CBTf3.BackColor = System.Drawing.Color.Transparent
        Me.CBTf3.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf3.FlatAppearance.BorderSize = 0
        Me.CBTf3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBTf3.ForeColor = System.Drawing.Color.Black
        Me.CBTf3.Location = New System.Drawing.Point(35, 144)
        Me.CBTf3.Name = "CBTf3"
        Me.CBTf3.Size = New System.Drawing.Size(238, 32)
        Me.CBTf3.TabIndex = 2
        Me.CBTf3.Text = "CANCELAR"
        Me.CBTf3.UseVisualStyleBackColor = False
        '
        'DIALOGO1
        '
        Me.AcceptButton = Me.CBTf1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(297, 211)
        Me.Controls.Add(Me.CBTf3)
        Me.Controls.Add(Me.CBTf2)
        Me.Controls.Add(Me.CBTf1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "DIALOGO1"
        Me.Opacity = 0.9R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SELECT THE OPTION"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CBTf1 As Button
    Friend WithEvents CBTf2 As Button
    Friend WithEvents CBTf3 As Button
End Class
