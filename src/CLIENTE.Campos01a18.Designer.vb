Partial Class CLIENTE
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Lb_3 As System.Windows.Forms.Label
    Friend WithEvents rLb_3 As System.Windows.Forms.Label
    Friend WithEvents rrLbx_3 As System.Windows.Forms.ListView
    Friend WithEvents TB_14 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_14 As System.Windows.Forms.Label
    Friend WithEvents rLb_1 As System.Windows.Forms.Label
    Friend WithEvents TB_1 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_2 As System.Windows.Forms.Label
    Friend WithEvents TB_2 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_4 As System.Windows.Forms.Label
    Friend WithEvents TB_4 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_5 As System.Windows.Forms.Label
    Friend WithEvents TB_5 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_6 As System.Windows.Forms.Label
    Friend WithEvents TB_6 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_7 As System.Windows.Forms.Label
    Friend WithEvents TB_7 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_8 As System.Windows.Forms.Label
    Friend WithEvents TB_8 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_9 As System.Windows.Forms.Label
    Friend WithEvents TB_9 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_10 As System.Windows.Forms.Label
    Friend WithEvents TB_10 As System.Windows.Forms.TextBox
    Friend WithEvents CB_30 As System.Windows.Forms.ComboBox
    Friend WithEvents rLb_30 As System.Windows.Forms.Label
    Friend WithEvents rLb_11 As System.Windows.Forms.Label
    Friend WithEvents TB_11 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_21 As System.Windows.Forms.Label
    Friend WithEvents Lb_21 As System.Windows.Forms.Label
    Friend WithEvents rLb_31 As System.Windows.Forms.Label
    Friend WithEvents CB_31 As System.Windows.Forms.ComboBox
    Friend WithEvents rChB_1 As System.Windows.Forms.CheckBox
    Friend WithEvents rLb_12 As System.Windows.Forms.Label
    Friend WithEvents TB_12 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents rLb_15 As System.Windows.Forms.Label
    Friend WithEvents TB_15 As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents rLb_16 As System.Windows.Forms.Label
    Friend WithEvents TB_16 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_17 As System.Windows.Forms.Label
    Friend WithEvents TB_17 As System.Windows.Forms.TextBox
    Friend WithEvents rLb_18 As System.Windows.Forms.Label
    Friend WithEvents TB_18 As System.Windows.Forms.TextBox

End Class
