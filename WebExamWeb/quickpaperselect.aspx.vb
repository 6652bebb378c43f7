Partial Public Class quickpaperselect
    Inherits PageBase
End Class
