' Lists the signed-in user's own exercise content one pager page at a time, shows each item's
' status as an icon, and lets the user delete ticked items. Delete reads the comma-joined ids
' posted under "select" and looks up the user. It then deletes items in order, stops at the first
' id that fails to parse, load or delete, and rebinds the current page after each success. All
' binding goes through bound with the myExercise kind.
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
Partial Class cms_admin_myExercise
    Inherits System.Web.UI.Page


    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' The status text from cell 1's second control picks the icon in cell 2: "0" waiting,
            ' "1" error, "2" ok. Other or empty text leaves the image as the template set it.
            Dim statLab As Label = CType(e.Row.Cells(1).Controls(1), Label)
            Dim stat As String = statLab.Text
            If Not String.IsNullOrEmpty(stat) Then
                Dim statImage As Image = CType(e.Row.Cells(2).Controls(0), Image)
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

    Protected Sub Btn_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Delete.Click
        ' Checked boxes named "select" arrive as one comma-separated string such as "3,8". If none
        ' are ticked, the click does nothing.
        Dim selectlist As String = Request.Form("select")
        If String.IsNullOrEmpty(selectlist) Then
            Exit Sub
        Else
            Dim username As String = User.Identity.Name
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(username)
            If doer Is Nothing Then
                Master.displayMsg(Resources.globalization.userIsNotExsits, Global.WebExam.Web.Page.iconType.error, Nothing, Global.WebExam.Web.Page.buttonType.ok)
            Else
                ' For "3,x,8", item 3 is deleted, "x" fails to convert and ends the loop without a
                ' message, and 8 is not touched.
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
                        If con.delete(doer, errMsg) Then
                            ' The kind passed here matches the one Page_Load uses, so the grid
                            ' keeps showing the same list after a delete.
                            bound(PageNumbersPager1.CurrentPageNumber, BLL.Content.contentEnum.myExercise)
                        Else
                            Master.displayMsg(errMsg, Global.WebExam.Web.Page.iconType.error, Nothing, Global.WebExam.Web.Page.buttonType.ok)
                            Exit For
                        End If
                    Else
                        ' A null result from getInstance stops the loop with the fixed not-exists
                        ' message. Items already deleted stay deleted.
                        Master.displayMsg(Resources.globalization.objnotexist, Global.WebExam.Web.Page.iconType.error, Nothing, Global.WebExam.Web.Page.buttonType.ok)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first request binds here. Later binds come from the delete handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then '第一次加载页面时
            bound(1, BLL.Content.contentEnum.myExercise)
            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub

    ''' <summary>当前用户的 kind 内容的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer, ByVal kind As BLL.Content.contentEnum)
        ' The kind selects which of the user's lists myList returns. The pager then binds the
        ' requested page of its default view into GridView1.
        PageNumbersPager1.bind(GridView1, BLL.Content.myList(User.Identity.Name, kind).DefaultView, page)
    End Sub
End Class
