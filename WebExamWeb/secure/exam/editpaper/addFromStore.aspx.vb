Partial Class exam_editpaper_addFromStore
    Inherits PageBase

End Class
