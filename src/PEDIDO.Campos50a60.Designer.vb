Partial Class PEDIDO
    Inherits System.Windows.Forms.Form

    Friend WithEvents CB_50 As System.Windows.Forms.ComboBox
    Friend WithEvents CB_51 As System.Windows.Forms.ComboBox
    Friend WithEvents rLb_51 As System.Windows.Forms.Label
    Friend WithEvents Lb_38 As System.Windows.Forms.Label
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents TB_52 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_52 As System.Windows.Forms.Label
    Friend WithEvents rLb_53 As System.Windows.Forms.Label
    Friend WithEvents CB_53 As System.Windows.Forms.ComboBox
    Friend WithEvents TB_54 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_54 As System.Windows.Forms.Label
    Friend WithEvents TB_55 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_55 As System.Windows.Forms.Label
    Friend WithEvents rrLbx_5 As System.Windows.Forms.ListView
    Friend WithEvents Item As System.Windows.Forms.ColumnHeader
    Friend WithEvents Codigo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Cuenta As System.Windows.Forms.ColumnHeader
    Friend WithEvents Observación As System.Windows.Forms.ColumnHeader
    Friend WithEvents Cantidad As System.Windows.Forms.ColumnHeader
    Friend WithEvents Valor_und As System.Windows.Forms.ColumnHeader
    Friend WithEvents Subtotal As System.Windows.Forms.ColumnHeader
    Friend WithEvents Percet As System.Windows.Forms.ColumnHeader
    Friend WithEvents Fecha_ini As System.Windows.Forms.ColumnHeader
    Friend WithEvents Fecha_fin As System.Windows.Forms.ColumnHeader
    Friend WithEvents rLb_56 As System.Windows.Forms.Label
    Friend WithEvents TB_56 As System.Windows.Forms.TextBox
    Friend WithEvents CB_57 As System.Windows.Forms.ComboBox
    Friend WithEvents rLb_57 As System.Windows.Forms.Label
    Friend WithEvents TB_60 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_59 As System.Windows.Forms.Label
    Friend WithEvents rLb_60 As System.Windows.Forms.Label
    Friend WithEvents rLb_58 As System.Windows.Forms.Label
    Friend WithEvents Lb_58 As System.Windows.Forms.Label
    Friend WithEvents CB_59 As System.Windows.Forms.ComboBox
End Class
