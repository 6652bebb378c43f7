' Lists the current user's news items in GridView1, paged by PageNumbersPager1, and lets the user
' delete them. Every rebind goes through bound, which fetches the user's list and passes its
' DefaultView and the page number to the pager. RowDeleting performs the whole deletion itself and
' then rebinds the current page.
Imports WebExam.BLL
Imports WebExam.UI.Utilities
Imports WebExam.WebControls
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Class news_admin_mynews
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub PageNumbersPager1_PageNumberChanged(sender As Object, e As Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' bound
            bound(1)
            PageNumbersPager1.CurrentPageNumber = 1
        End If
        Return
    End Sub

    Protected Sub GridView1_RowCreated(sender As Object, e As GridViewRowEventArgs) Handles GridView1.RowCreated
        Select Case e.Row.RowType
            Case DataControlRowType.DataRow
                ' Cells(6) is the seventh column; its first control is taken to be the delete
                ' LinkButton, which gets a client-side confirmation prompt.
                Dim td As TableCell = e.Row.Cells(6)
                Dim btn As LinkButton = td.Controls(0)
                ClientAPI.AddButtonConfirm(btn, Resources.globalization.confirmDelete)

        End Select
    End Sub

    Protected Sub GridView1_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles GridView1.RowDeleting
        Dim _userName As String = Me.User.Identity.Name
        Dim _user As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(_userName)
        If _user Is Nothing Then
            Master.displayMsg(Resources.globalization.userIsNotExsits, Global.WebExam.Web.Page.iconType.alert, Nothing, Global.WebExam.Web.Page.buttonType.none)
            Return
        End If
        ' The row's first data key value is used as the news id.
        Dim pk_id As Long = GridView1.DataKeys(e.RowIndex)(0)
        Dim msg As String = Nothing
        Dim _news As News = News.getInstance(pk_id)
        If _news IsNot Nothing Then
            If _news.delete(_user, msg) = True Then
                bound(PageNumbersPager1.CurrentPageNumber)
            Else
                Master.displayMsg(msg, Global.WebExam.Web.Page.iconType.alert, Nothing, Global.WebExam.Web.Page.buttonType.none)
            End If
        End If
        ' The grid's own delete handling is always cancelled, because the deletion has already
        ' been done or refused above.
        e.Cancel = True
    End Sub

    ''' <summary>当前用户的新闻的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer)
        PageNumbersPager1.bind(GridView1, BLL.Content.myList(User.Identity.Name, BLL.Content.contentEnum.News).DefaultView, page)
    End Sub

End Class
