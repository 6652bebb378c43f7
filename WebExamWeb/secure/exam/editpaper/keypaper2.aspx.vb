Partial Class exam_editpaper_keypaper2
    Inherits System.Web.UI.Page

End Class
