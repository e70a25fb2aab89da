Partial Class customer1
    Inherits System.Windows.Forms.Form

End Class
