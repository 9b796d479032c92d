Partial Friend Class FormAdapter
    Inherits System.Windows.Forms.UserControl

End Class
