Partial Class AboutMainForm
    Inherits System.Windows.Forms.Form

End Class
