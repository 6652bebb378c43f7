Partial Public Class submit

    '''<summary>
    '''Head1 控件。
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
End Class
