<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ABLEGAL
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
        Me.Lb_1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lb_1
        '
        Me.Lb_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.Lb_1.Name = "Lb_1"
        Me.Lb_1.Padding = New System.Windows.Forms.Padding(10)
        Me.Lb_1.TabIndex = 0
        Me.Lb_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ABLEGAL
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(520, 110)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lb_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ABLEGAL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalvaTo"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lb_1 As Label
End Class
