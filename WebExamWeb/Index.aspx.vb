' Binds published news to the home page repeater on every load and sends the form's submissions to
' Default.htm.
Partial Public Class Index
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
        ' Page_Load has no Handles clause, so this line is its only wiring; without it the news
        ' never binds.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>首页的新闻：已发布的新闻，新的在前。</summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Repeater_news.DataSource = WebExam.BLL.News.publicList()
        Repeater_news.DataBind()
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Form.Action = "Default.htm"
    End Sub
End Class
