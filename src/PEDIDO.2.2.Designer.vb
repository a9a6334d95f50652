Partial Class PEDIDO
    Inherits System.Windows.Forms.Form

End Class
