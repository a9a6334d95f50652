<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SINC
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SINC))
        Me.CBTf5 = New System.Windows.Forms.Button()
        Me.CBTf3 = New System.Windows.Forms.Button()
        Me.CBTf2 = New System.Windows.Forms.Button()
        Me.CBTf6 = New System.Windows.Forms.Button()
        Me.CBTf4 = New System.Windows.Forms.Button()
        Me.CBTf1 = New System.Windows.Forms.Button()
        Me.CBTf7 = New System.Windows.Forms.Button()
        Me.CBTf8 = New System.Windows.Forms.Button()
        Me.CBTf9 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CBTf5
        '
        Me.CBTf5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf5.BackColor = System.Drawing.Color.Transparent
        Me.CBTf5.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf5.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf5.FlatAppearance.BorderSize = 0
        Me.CBTf5.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf5.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf5.ForeColor = System.Drawing.Color.Black
        Me.CBTf5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf5.Location = New System.Drawing.Point(220, 262)
        Me.CBTf5.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf5.Name = "CBTf5"
        Me.CBTf5.Size = New System.Drawing.Size(400, 39)
        Me.CBTf5.TabIndex = 29
        Me.CBTf5.Text = "SINCRONIZA TODOS"
        Me.CBTf5.UseVisualStyleBackColor = False
        '
        'CBTf3
        '
        Me.CBTf3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf3.BackColor = System.Drawing.Color.Transparent
        Me.CBTf3.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf3.FlatAppearance.BorderSize = 0
        Me.CBTf3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf3.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf3.ForeColor = System.Drawing.Color.Black
        Me.CBTf3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf3.Location = New System.Drawing.Point(220, 145)
        Me.CBTf3.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf3.Name = "CBTf3"
        Me.CBTf3.Size = New System.Drawing.Size(400, 39)
        Me.CBTf3.TabIndex = 29
        Me.CBTf3.Text = "SINCRONIZA BANCOS"
        Me.CBTf3.UseVisualStyleBackColor = False
        '
        'CBTf2
        '
        Me.CBTf2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf2.BackColor = System.Drawing.Color.Transparent
        Me.CBTf2.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf2.FlatAppearance.BorderSize = 0
        Me.CBTf2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf2.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf2.ForeColor = System.Drawing.Color.Black
        Me.CBTf2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf2.Location = New System.Drawing.Point(220, 88)
        Me.CBTf2.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf2.Name = "CBTf2"
        Me.CBTf2.Size = New System.Drawing.Size(400, 39)
        Me.CBTf2.TabIndex = 29
        Me.CBTf2.Text = "SINCRONIZA CLIENTES"
        Me.CBTf2.UseVisualStyleBackColor = False
        '
        'CBTf6
        '
        Me.CBTf6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf6.BackColor = System.Drawing.Color.Transparent
        Me.CBTf6.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf6.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf6.FlatAppearance.BorderSize = 0
        Me.CBTf6.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf6.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf6.ForeColor = System.Drawing.Color.Black
        Me.CBTf6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf6.Location = New System.Drawing.Point(220, 504)
        Me.CBTf6.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf6.Name = "CBTf6"
        Me.CBTf6.Size = New System.Drawing.Size(400, 39)
        Me.CBTf6.TabIndex = 29
        Me.CBTf6.Text = "CANCELAR"
        Me.CBTf6.UseVisualStyleBackColor = False
        '
        'CBTf4
        '
        Me.CBTf4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf4.BackColor = System.Drawing.Color.Transparent
        Me.CBTf4.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf4.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf4.FlatAppearance.BorderSize = 0
        Me.CBTf4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf4.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf4.ForeColor = System.Drawing.Color.Black
        Me.CBTf4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf4.Location = New System.Drawing.Point(220, 204)
        Me.CBTf4.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf4.Name = "CBTf4"
        Me.CBTf4.Size = New System.Drawing.Size(400, 39)
        Me.CBTf4.TabIndex = 29
        Me.CBTf4.Text = "SINCRONIZA TIP CONSECUTIVOS"
        Me.CBTf4.UseVisualStyleBackColor = False
        '
        'CBTf1
        '
        Me.CBTf1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf1.BackColor = System.Drawing.Color.Transparent
        Me.CBTf1.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf1.FlatAppearance.BorderSize = 0
        Me.CBTf1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf1.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf1.ForeColor = System.Drawing.Color.Black
        Me.CBTf1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf1.Location = New System.Drawing.Point(220, 30)
        Me.CBTf1.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf1.Name = "CBTf1"
        Me.CBTf1.Size = New System.Drawing.Size(400, 39)
        Me.CBTf1.TabIndex = 29
        Me.CBTf1.Text = "SINCRONIZA PRODUCTOS"
        Me.CBTf1.UseVisualStyleBackColor = False
        '
        'CBTf7
        '
        Me.CBTf7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf7.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf7.BackColor = System.Drawing.Color.Transparent
        Me.CBTf7.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf7.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf7.FlatAppearance.BorderSize = 0
        Me.CBTf7.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf7.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf7.ForeColor = System.Drawing.Color.Black
        Me.CBTf7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf7.Location = New System.Drawing.Point(220, 320)
        Me.CBTf7.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf7.Name = "CBTf7"
        Me.CBTf7.Size = New System.Drawing.Size(400, 39)
        Me.CBTf7.TabIndex = 30
        Me.CBTf7.Text = "RESOLUCIÓN FACTURA ELECTRÓNICA"
        Me.CBTf7.UseVisualStyleBackColor = False
        '
        'CBTf8
        '
        Me.CBTf8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf8.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf8.BackColor = System.Drawing.Color.Transparent
        Me.CBTf8.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf8.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf8.FlatAppearance.BorderSize = 0
        Me.CBTf8.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf8.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf8.ForeColor = System.Drawing.Color.Black
        Me.CBTf8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf8.Location = New System.Drawing.Point(220, 380)
        Me.CBTf8.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf8.Name = "CBTf8"
        Me.CBTf8.Size = New System.Drawing.Size(400, 39)
        Me.CBTf8.TabIndex = 30
        Me.CBTf8.Text = "RESOLUCIÓN DOC SOPORTE"
        Me.CBTf8.UseVisualStyleBackColor = False
        '
        'CBTf9
        '
        Me.CBTf9.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CBTf9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CBTf9.BackColor = System.Drawing.Color.Transparent
        Me.CBTf9.BackgroundImage = Global.CalvaTo.My.Resources.Resources.Control10100
        Me.CBTf9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CBTf9.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf9.FlatAppearance.BorderSize = 0
        Me.CBTf9.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf9.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf9.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBTf9.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.CBTf9.ForeColor = System.Drawing.Color.Black
        Me.CBTf9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CBTf9.Location = New System.Drawing.Point(220, 436)
        Me.CBTf9.Margin = New System.Windows.Forms.Padding(4)
        Me.CBTf9.Name = "CBTf9"
        Me.CBTf9.Size = New System.Drawing.Size(400, 39)
        Me.CBTf9.TabIndex = 30
        Me.CBTf9.Text = "HABILITAR NÓMINA ELECTRÓNICA"
        Me.CBTf9.UseVisualStyleBackColor = False
        '
        'SINC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 556)
        Me.Controls.Add(Me.CBTf9)
        Me.Controls.Add(Me.CBTf8)
        Me.Controls.Add(Me.CBTf7)
        Me.Controls.Add(Me.CBTf4)
        Me.Controls.Add(Me.CBTf1)
        Me.Controls.Add(Me.CBTf2)
        Me.Controls.Add(Me.CBTf6)
        Me.Controls.Add(Me.CBTf3)
        Me.Controls.Add(Me.CBTf5)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "SINC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SINC"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CBTf5 As Windows.Forms.Button
    Friend WithEvents CBTf3 As Windows.Forms.Button
    Friend WithEvents CBTf2 As Windows.Forms.Button
    Friend WithEvents CBTf6 As Windows.Forms.Button
    Friend WithEvents CBTf4 As Windows.Forms.Button
    Friend WithEvents CBTf1 As Windows.Forms.Button
    Friend WithEvents CBTf7 As Windows.Forms.Button
    Friend WithEvents CBTf8 As Windows.Forms.Button
    Friend WithEvents CBTf9 As Windows.Forms.Button
End Class
