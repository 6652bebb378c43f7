Partial Public Class Toolbar
End Class
