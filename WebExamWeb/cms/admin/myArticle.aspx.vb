' Lists the signed-in user's articles in a paged grid and lets the user delete selected ones.
' Page_Load binds page 1 on the first request; bound pulls the user's content of the given kind
' from BLL.Content.myList and hands its DefaultView to the pager, which fills GridView1.
' RowDataBound sets a status icon on each data row. Btn_Delete_Click deletes the posted ids one by
' one, rebinding after each success.
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Partial Public Class cms_admin_myArticle
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Shadows ReadOnly Property Master() As WebExam.Web.Page
        Get
            Return CType(MyBase.Master, WebExam.Web.Page)
        End Get
    End Property

    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents PageNumbersPager1 As Global.WebExam.WebControls.Pagers.PageNumbersPager
    Protected WithEvents Btn_Delete As Global.System.Web.UI.WebControls.Button

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' The second cell's label holds a status code and the third cell's image shows it: "0"
            ' waiting, "1" error, "2" ok; any other value, or an empty label, leaves the image as
            ' bound.
            Dim Label1 As Label = e.Row.Cells(1).Controls(1)
            Dim v As String = Label1.Text
            If String.IsNullOrEmpty(v) = False Then
                Dim img As Image = e.Row.Cells(2).Controls(0)
                Select Case v
                    Case "0"
                        img.ImageUrl = "~/images/waiting.gif"
                    Case "1"
                        img.ImageUrl = "~/images/standard_msg_error.gif"
                    Case "2"
                        img.ImageUrl = "~/images/standard_msg_ok.gif"
                End Select
            End If
        End If
    End Sub


    Protected Sub Btn_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Delete.Click
        ' The form field "select" is read as a comma-separated id list, so "12,15" is split into
        ' 12 and 15; a missing or empty value ends the click.
        Dim selected As String = Request.Form("select")

        If String.IsNullOrEmpty(selected) Then
            Return
        End If

        Dim userName As String = User.Identity.Name
        ' Content.delete needs the role-bearing user object for the current login; if there is
        ' none, a message is shown and nothing is deleted.
        Dim myUser As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userName)
        If myUser Is Nothing Then
            Master.displayMsg(Resources.globalization.userIsNotExsits, WebExam.Web.Page.iconType.inofrmation, Nothing, WebExam.Web.Page.buttonType.ok)
            Return
        End If

        ' Ids are handled in order and the loop stops at the first unconvertible id, missing item
        ' or refused delete; deletions already done stay done.
        For Each id As String In selected.Split(","c)
            Dim contentId As Long = -1
            Try
                contentId = id
            Catch ex As Exception
                Exit For
            End Try

            Dim outMsg As String = Nothing
            Dim myContent As BLL.Content = BLL.Content.getInstance(contentId, outMsg)

            If myContent Is Nothing Then
                Master.displayMsg(Resources.globalization.objnotexist, WebExam.Web.Page.iconType.inofrmation, Nothing, WebExam.Web.Page.buttonType.ok)
                Exit For
            Else
                If myContent.delete(myUser, outMsg) = True Then

                    ' Rebinding after every success keeps the grid on the pager's current page.
                    bound(PageNumbersPager1.CurrentPageNumber, BLL.Content.contentEnum.Article)

                Else
                    Master.displayMsg(outMsg, WebExam.Web.Page.iconType.inofrmation, Nothing, WebExam.Web.Page.buttonType.ok)
                    Exit For
                End If
            End If
        Next
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            bound(1, BLL.Content.contentEnum.Article)
            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub

    ''' <summary>当前用户的 kind 内容的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer, ByVal kind As BLL.Content.contentEnum)
        PageNumbersPager1.bind(GridView1, BLL.Content.myList(User.Identity.Name, kind).DefaultView, page)
    End Sub
End Class
