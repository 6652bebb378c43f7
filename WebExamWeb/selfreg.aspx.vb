' Lists the departments open to self-registration, fifteen per page. Paging goes through bound,
' called on the first load and on each pager change.
Partial Public Class selfreg
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.Page.IsPostBack = False Then
            Call bound(1)
            ' The pager starts at page 1 on the first request. Later requests keep its number, so
            ' only the change event rebinds.
            Me.PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        Call bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub

    ''' <summary>开放自助注册的部门的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer)
        ' The pager counts from 1 and PagedDataSource from 0, so page 2 gives index 1 and shows
        ' items 16 to 30.
        Dim pds As New PagedDataSource With {.DataSource = WebExam.BLL.DepartmentSystem.selfRegDeparts(), .AllowPaging = True, .PageSize = 15, .CurrentPageIndex = page - 1}
        ' The page count is refreshed on each bind, so the pager follows the current department
        ' list.
        PageNumbersPager1.PageCount = pds.PageCount
        R_departList.DataSource = pds
        R_departList.DataBind()
    End Sub
End Class
