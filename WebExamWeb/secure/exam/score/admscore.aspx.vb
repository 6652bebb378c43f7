' Lists the signed-in user's ended exams in a paged grid and lets each one be deleted. Page_Load
' sends anonymous users to the logon page and otherwise binds myEndExamDS for the user id. The
' paging and delete handlers fetch the same dataset again and rebind, because the grid keeps no
' data source across postbacks. ItemCreated adds a confirmdel() prompt to each row's delete link,
' so a delete posts back only after the user confirms.
Imports WebExam.DAL
Imports WebExam.BLL
Imports WebExam.BLL.Exam
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class exam_score_admscore
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then

            Dim userName = Me.User.Identity.Name
            ' Len returns 0 for both Nothing and an empty string, so either one redirects.
            If Len(userName) = 0 Then
                Me.Response.Redirect("~/secure/logon.aspx")
            Else
                Dim userid As String
                userid = getUserId
                Dim ds As Data.DataSet = exam_dal.myEndExamDS(userid)
                DataGrid2.DataSource = ds
                DataGrid2.DataBind()
            End If
        End If
    End Sub

    Private Sub DataGrid2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid2.PageIndexChanged
        If DataGrid2.CurrentPageIndex >= 0 And DataGrid2.CurrentPageIndex < DataGrid2.PageCount Then
            Dim userid As String
            userid = getUserId
            Dim ds As Data.DataSet = exam_dal.myEndExamDS(userid)
            DataGrid2.DataSource = ds
            ' The new index is set before DataBind, so the grid slices the freshly fetched dataset
            ' to the requested page.
            DataGrid2.CurrentPageIndex = e.NewPageIndex
            DataGrid2.DataBind()

        End If
    End Sub

    Private Sub DataGrid2_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid2.DeleteCommand
        '删除考试
        If e.Item.ItemIndex < DataGrid2.DataKeys.Count Then
            Dim examid As String = DataGrid2.DataKeys(e.Item.ItemIndex).ToString
            ExamSystem.delExam(examid, getUserId, "")


            Dim userid As String
            userid = getUserId
            Dim ds As Data.DataSet = exam_dal.myEndExamDS(userid)
            DataGrid2.DataSource = ds
            ' Going back to page 0 avoids binding to a page that no longer exists, for example
            ' after deleting the only row on the last page.
            DataGrid2.CurrentPageIndex = 0
            DataGrid2.DataBind()

        End If
    End Sub

    Private Sub DataGrid2_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid2.ItemCreated
        Dim deleteButton As LinkButton           '生成一个Linkbutton变量

        Select Case e.Item.ItemType
            ' Header, footer and pager items are skipped because they have no delete link in cell
            ' 5.
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem

                deleteButton = CType(e.Item.Cells(5).Controls(0), LinkButton)
                '添加一个confirm
                deleteButton.Attributes.Add("onclick", "return confirmdel();")

        End Select


    End Sub


End Class
