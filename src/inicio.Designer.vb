Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class inicio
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(inicio))
        Me.CBTf3 = New System.Windows.Forms.Button()
        Me.CBTf13 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CBTf2 = New System.Windows.Forms.Button()
        Me.CBTf4 = New System.Windows.Forms.Button()
        Me.CBTf5 = New System.Windows.Forms.Button()
        Me.CBTf7 = New System.Windows.Forms.Button()
        Me.CBTf16 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CBTf21 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PB_on = New System.Windows.Forms.PictureBox()
        Me.PB_off = New System.Windows.Forms.PictureBox()
        Me.PB_hlp1 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp7 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp4 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp2 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp3 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp5 = New System.Windows.Forms.PictureBox()
        Me.PB_hlp6 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.CBTf8 = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_on, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_off, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_hlp6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CBTf3
        '
        resources.ApplyResources(Me.CBTf3, "CBTf3")
        Me.CBTf3.BackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf3.FlatAppearance.BorderSize = 0
        Me.CBTf3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf3.ForeColor = System.Drawing.Color.Black
        Me.CBTf3.Name = "CBTf3"
        Me.CBTf3.UseVisualStyleBackColor = False
        '
        'CBTf13
        '
        resources.ApplyResources(Me.CBTf13, "CBTf13")
        Me.CBTf13.BackColor = System.Drawing.Color.Transparent
        Me.CBTf13.BackgroundImage = My.Resources.Resources.Control10100
        Me.CBTf13.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf13.FlatAppearance.BorderSize = 0
        Me.CBTf13.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf13.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf13.ForeColor = System.Drawing.Color.Black
        Me.CBTf13.Name = "CBTf13"
        Me.CBTf13.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.LOGO_POS_MOBILE_APP
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
        '
        'CBTf2
        '
        resources.ApplyResources(Me.CBTf2, "CBTf2")
        Me.CBTf2.BackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf2.FlatAppearance.BorderSize = 0
        Me.CBTf2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf2.ForeColor = System.Drawing.Color.Black
        Me.CBTf2.Name = "CBTf2"
        Me.CBTf2.UseVisualStyleBackColor = False
        '
        'CBTf4
        '
        resources.ApplyResources(Me.CBTf4, "CBTf4")
        Me.CBTf4.BackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf4.FlatAppearance.BorderSize = 0
        Me.CBTf4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf4.ForeColor = System.Drawing.Color.Black
        Me.CBTf4.Name = "CBTf4"
        Me.CBTf4.UseVisualStyleBackColor = False
        '
        'CBTf5
        '
        resources.ApplyResources(Me.CBTf5, "CBTf5")
        Me.CBTf5.BackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf5.FlatAppearance.BorderSize = 0
        Me.CBTf5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf5.ForeColor = System.Drawing.Color.Black
        Me.CBTf5.Name = "CBTf5"
        Me.CBTf5.UseVisualStyleBackColor = False
        '
        'CBTf7
        '
        Me.CBTf7.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.CBTf7, "CBTf7")
        Me.CBTf7.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf7.FlatAppearance.BorderSize = 0
        Me.CBTf7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf7.ForeColor = System.Drawing.Color.Black
        Me.CBTf7.Name = "CBTf7"
        Me.CBTf7.UseVisualStyleBackColor = False
        '
        'CBTf16
        '
        resources.ApplyResources(Me.CBTf16, "CBTf16")
        Me.CBTf16.BackColor = System.Drawing.Color.Transparent
        Me.CBTf16.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf16.FlatAppearance.BorderSize = 0
        Me.CBTf16.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf16.ForeColor = System.Drawing.Color.Black
        Me.CBTf16.Name = "CBTf16"
        Me.CBTf16.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Image = My.Resources.Resources.labelimg9
        Me.Label1.Name = "Label1"
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Tag = "Siganos en twitter"
        Me.ToolTip1.SetToolTip(Me.PictureBox2, resources.GetString("PictureBox2.ToolTip"))
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.Tag = "Suscribete a nuestro canal"
        Me.ToolTip1.SetToolTip(Me.PictureBox4, resources.GetString("PictureBox4.ToolTip"))
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Tag = "Suscribete a nuestro canal"
        Me.ToolTip1.SetToolTip(Me.PictureBox3, resources.GetString("PictureBox3.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Name = "Label2"
        '
        'CBTf21
        '
        resources.ApplyResources(Me.CBTf21, "CBTf21")
        Me.CBTf21.BackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf21.FlatAppearance.BorderSize = 0
        Me.CBTf21.FlatAppearance.CheckedBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf21.ForeColor = System.Drawing.Color.Black
        Me.CBTf21.Name = "CBTf21"
        Me.CBTf21.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'PictureBox5
        '
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.BackgroundImage = My.Resources.Resources.ic_launcher
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.BackColor = System.Drawing.Color.DarkRed
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkGray
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Name = "Label4"
        '
        'PB_on
        '
        resources.ApplyResources(Me.PB_on, "PB_on")
        Me.PB_on.BackColor = System.Drawing.Color.Transparent
        Me.PB_on.Name = "PB_on"
        Me.PB_on.TabStop = False
        '
        'PB_off
        '
        resources.ApplyResources(Me.PB_off, "PB_off")
        Me.PB_off.BackColor = System.Drawing.Color.Transparent
        Me.PB_off.Name = "PB_off"
        Me.PB_off.TabStop = False
        '
        'PB_hlp1
        '
        resources.ApplyResources(Me.PB_hlp1, "PB_hlp1")
        Me.PB_hlp1.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp1.Name = "PB_hlp1"
        Me.PB_hlp1.TabStop = False
        '
        'PB_hlp7
        '
        resources.ApplyResources(Me.PB_hlp7, "PB_hlp7")
        Me.PB_hlp7.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp7.Name = "PB_hlp7"
        Me.PB_hlp7.TabStop = False
        '
        'PB_hlp4
        '
        resources.ApplyResources(Me.PB_hlp4, "PB_hlp4")
        Me.PB_hlp4.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp4.Name = "PB_hlp4"
        Me.PB_hlp4.TabStop = False
        '
        'PB_hlp2
        '
        resources.ApplyResources(Me.PB_hlp2, "PB_hlp2")
        Me.PB_hlp2.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp2.Name = "PB_hlp2"
        Me.PB_hlp2.TabStop = False
        '
        'PB_hlp3
        '
        resources.ApplyResources(Me.PB_hlp3, "PB_hlp3")
        Me.PB_hlp3.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp3.Name = "PB_hlp3"
        Me.PB_hlp3.TabStop = False
        '
        'PB_hlp5
        '
        resources.ApplyResources(Me.PB_hlp5, "PB_hlp5")
        Me.PB_hlp5.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp5.Name = "PB_hlp5"
        Me.PB_hlp5.TabStop = False
        '
        'PB_hlp6
        '
        resources.ApplyResources(Me.PB_hlp6, "PB_hlp6")
        Me.PB_hlp6.BackColor = System.Drawing.Color.Transparent
        Me.PB_hlp6.Name = "PB_hlp6"
        Me.PB_hlp6.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Name = "Label5"
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.BackgroundImage = My.Resources.Resources.click_settings2
        Me.Button3.ForeColor = System.Drawing.Color.Green
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.RichTextBox1, "RichTextBox1")
        Me.RichTextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        '
        'CBTf8
        '
        resources.ApplyResources(Me.CBTf8, "CBTf8")
        Me.CBTf8.BackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CBTf8.FlatAppearance.BorderSize = 0
        Me.CBTf8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CBTf8.ForeColor = System.Drawing.Color.Black
        Me.CBTf8.Name = "CBTf8"
        Me.CBTf8.UseVisualStyleBackColor = False
        '
        'inicio
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = My.Resources.Resources.fondo2
        Me.Controls.Add(Me.CBTf8)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.PB_hlp5)
        Me.Controls.Add(Me.PB_hlp6)
        Me.Controls.Add(Me.PB_hlp2)
        Me.Controls.Add(Me.PB_hlp3)
        Me.Controls.Add(Me.PB_hlp4)
        Me.Controls.Add(Me.PB_hlp7)
        Me.Controls.Add(Me.PB_hlp1)
        Me.Controls.Add(Me.PB_off)
        Me.Controls.Add(Me.PB_on)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.CBTf3)
        Me.Controls.Add(Me.CBTf7)
        Me.Controls.Add(Me.CBTf16)
        Me.Controls.Add(Me.CBTf21)
        Me.Controls.Add(Me.CBTf4)
        Me.Controls.Add(Me.CBTf5)
        Me.Controls.Add(Me.CBTf2)
        Me.Controls.Add(Me.CBTf13)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Name = "inicio"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_on, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_off, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_hlp6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CBTf3 As System.Windows.Forms.Button
    Friend WithEvents CBTf13 As System.Windows.Forms.Button
    Friend WithEvents CBTf2 As System.Windows.Forms.Button
    Friend WithEvents CBTf4 As System.Windows.Forms.Button
    Friend WithEvents CBTf5 As System.Windows.Forms.Button
    Friend WithEvents CBTf7 As System.Windows.Forms.Button
    Friend WithEvents CBTf16 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBTf21 As System.Windows.Forms.Button
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PB_on As System.Windows.Forms.PictureBox
    Friend WithEvents PB_off As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp7 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp4 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp2 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp3 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp5 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_hlp6 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents CBTf8 As Button
End Class
