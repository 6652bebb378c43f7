' Lists the content items the signed-in user may review, one pager page at a time, and lets them
' delete, deny or allow the ticked items. Each button handler reads the comma-joined ids posted
' under "select" and looks up the current user as a UserRoleSystem. It then processes the ids in
' order and stops at the first one that fails to parse, load or change. After every successful
' change the current page is rebound through bound, so the grid shows the new state. The row-bound
' handler turns each row's status code into an icon.
#Region "Imports statement"
Imports WebExam
Imports System.Web.UI.WebControls
Imports System.Data
Imports Microsoft.Practices.EnterpriseLibrary.Data
Imports System.Data.Common
Imports WebExam.WebControls.Pagers
Imports System.Web.UI
Imports WebExam.BLL.User
Imports WebExam.BLL
#End Region

Partial Class cms_admin_checkupCMS
    Inherits System.Web.UI.Page
#Region "Page_Load"
    ''' <summary>
    ''' On postbacks nothing is rebound here. The grid changes only when the pager or a button
    ''' handler calls bound.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then '第一次加载页面时
            bound(1)
            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub
#End Region
#Region "PageNumbersPager1_PageNumberChanged"
    ''' <summary>
    ''' Rebinds at CurrentPageNumber, the same value the button handlers reuse after each successful
    ''' change.
    ''' </summary>
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub
#End Region
#Region "GridView1_RowDataBound"
    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' The status text is the second child control of cell 1, and the image is the first
            ' child of cell 2. These indexes follow the column template's order, so reordering the
            ' template breaks the casts.
            Dim statLab As Label = CType(e.Row.Cells(1).Controls(1), Label)
            Dim stat As String = statLab.Text
            ' An empty status leaves the row's image as the template set it.
            If Not String.IsNullOrEmpty(stat) Then
                Dim statImage As Image = CType(e.Row.Cells(2).Controls(0), Image)
                ' "0" shows the waiting icon, "1" the error icon and "2" the ok icon. Any other
                ' text leaves the image unchanged.
                Select Case stat
                    Case "0"
                        statImage.ImageUrl = "~/images/waiting.gif"
                    Case "1"
                        statImage.ImageUrl = "~/images/standard_msg_error.gif"
                    Case "2"
                        statImage.ImageUrl = "~/images/standard_msg_ok.gif"
                End Select
            End If
        End If
    End Sub
#End Region
#Region "Btn_Delete_Click"
    Protected Sub Btn_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Delete.Click
        ' Checkboxes that share the name "select" post their checked values as one comma-separated
        ' string such as "5,9,12". If nothing is ticked the value is empty and the click does
        ' nothing.
        Dim selectlist As String = Request.Form("select")
        If String.IsNullOrEmpty(selectlist) Then
            Exit Sub
        Else
            Dim username As String = User.Identity.Name
            ' The acting user is looked up once by login name and passed to each item's delete.
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(username)
            If doer Is Nothing Then
                Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            Else
                ' Ids are handled left to right, and earlier successes stay applied when the loop
                ' stops. For "5,abc,7", item 5 is deleted, "abc" fails to convert and silently
                ' ends the loop, and 7 is left untouched.
                For Each s As String In selectlist.Split(",")
                    Dim contentId As Long = -1
                    Try
                        contentId = CType(s, Long)
                    Catch ex As Exception
                        Exit For
                    End Try
                    Dim errMsg As String = Nothing
                    ' If getInstance returns Nothing for an id, the loop stops with the fixed
                    ' not-exists message.
                    Dim con As BLL.Content = BLL.Content.getInstance(contentId, errMsg)
                    If Not con Is Nothing Then
                        If con.delete(doer, errMsg) Then
                            ' Rebinding after every successful item, rather than once after the
                            ' loop, keeps the grid current even when a later item stops the loop.
                            bound(PageNumbersPager1.CurrentPageNumber)
                        Else
                            Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                            Exit For
                        End If
                    Else
                        Master.displayMsg(Resources.globalization.objnotexist, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub
#End Region
#Region "Btn_Deny_Click"
    ''' <summary>
    ''' Follows the same flow as Btn_Delete_Click, but each loaded item's status is set to denied
    ''' instead of the item being deleted.
    ''' </summary>
    Protected Sub Btn_Deny_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Deny.Click
        Dim selectlist As String = Request.Form("select")
        If String.IsNullOrEmpty(selectlist) Then
            Exit Sub
        Else
            Dim username As String = User.Identity.Name
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(username)
            If doer Is Nothing Then
                Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            Else
                For Each s As String In selectlist.Split(",")
                    Dim contentId As Long = -1
                    Try
                        contentId = CType(s, Long)
                    Catch ex As Exception
                        Exit For
                    End Try
                    Dim errMsg As String = Nothing
                    Dim con As BLL.Content = BLL.Content.getInstance(contentId, errMsg)
                    If Not con Is Nothing Then
                        If con.setStatus(doer, WebExam.DAL.ContentTable.statusEnum.denied, errMsg) Then
                            bound(PageNumbersPager1.CurrentPageNumber)
                        Else
                            Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                            Exit For
                        End If
                    Else
                        ' Here the message shown is whatever getInstance left in errMsg, not a
                        ' fixed resource string.
                        Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
#End Region
#Region "Btn_allow_Click"
    ''' <summary>
    ''' Follows the same flow as Btn_Deny_Click, with each item's status set to allowed.
    ''' </summary>
    Protected Sub Btn_allow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_allow.Click
        Dim selectlist As String = Request.Form("select")
        If String.IsNullOrEmpty(selectlist) Then
            Exit Sub
        Else
            Dim username As String = User.Identity.Name
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(username)
            If doer Is Nothing Then
                Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            Else
                For Each s As String In selectlist.Split(",")
                    Dim contentId As Long = -1
                    Try
                        contentId = CType(s, Long)
                    Catch ex As Exception
                        Exit For
                    End Try
                    Dim errMsg As String = Nothing
                    Dim con As BLL.Content = BLL.Content.getInstance(contentId, errMsg)
                    If Not con Is Nothing Then
                        If con.setStatus(doer, WebExam.DAL.ContentTable.statusEnum.allowed, errMsg) Then
                            bound(PageNumbersPager1.CurrentPageNumber)
                        Else
                            Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                            Exit For
                        End If
                    Else
                        Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub
#End Region

    ''' <summary>当前用户可以审核的内容的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer)
        ' The review list is fetched anew for the current user name on every call. Its DefaultView
        ' goes to the pager together with the requested page number, and the pager fills
        ' GridView1.
        PageNumbersPager1.bind(GridView1, BLL.Content.reviewList(User.Identity.Name).DefaultView, page)
    End Sub

End Class
