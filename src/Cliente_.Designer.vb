Partial Class CLIENTE
    Inherits System.Windows.Forms.Form

End Class
