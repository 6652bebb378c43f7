''' <summary>
''' 框架左侧的菜单页（toolbar.aspx）：各部分的入口链接写在页面中。
''' </summary>
Partial Public Class Toolbar
    Inherits System.Web.UI.Page
End Class
