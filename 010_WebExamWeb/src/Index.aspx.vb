Partial Public Class Index
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>首页的新闻列表随内容管理部分绑定。</summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The form posts to Default.htm instead of back to this page.
        Form.Action = "Default.htm"
    End Sub
End Class
