Imports System.Web.UI.WebControls

Partial Class secure_storage_testadmin
    Inherits System.Web.UI.Page

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>科目（?subject=编号）的名称与其题库管理员。</summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim subjectId As Long = CLng(Request.QueryString("subject"))
        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(subjectId)
        If subject IsNot Nothing Then L_subjectName.Text = subject.fullName
        GridView1.DataSource = WebExam.BLL.User.UserRoleSystem.getRoleUsers(WebExam.DAL.UserRolesTable.RoleEnumData.testManager, subjectId)
        GridView1.DataBind()
    End Sub

    ''' <summary>
    ''' RowCreated also runs on postbacks, so the confirmation is attached again on every request.
    ''' </summary>
    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' The cast expects the delete link to be the first control in the third column.
            ' Reordering the columns breaks it.
            Dim column As TableCell = CType(e.Row.Cells(2), TableCell)
            Dim btn As LinkButton = CType(column.Controls(0), LinkButton)
            UI.Utilities.ClientAPI.AddButtonConfirm(btn, Resources.globalization.confirmDelete)
        End If
    End Sub

End Class
