Imports System.Web.UI.WebControls

Partial Class secure_storage_testadmin
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load is wired here instead of with Handles, so it runs on every request, postbacks
    ''' included, and rebinds the grid each time.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>科目（?subject=编号）的名称与其题库管理员。</summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A subject value that is not a number makes CLng throw, so the page fails instead of
        ' showing an empty list.
        Dim subjectId As Long = CLng(Request.QueryString("subject"))
        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(subjectId)
        ' When no subject matches, the name label is left as it is, but the grid is still bound
        ' for that id.
        If subject IsNot Nothing Then L_subjectName.Text = subject.fullName
        GridView1.DataSource = WebExam.BLL.User.UserRoleSystem.getRoleUsers(WebExam.DAL.UserRolesTable.RoleEnumData.testManager, subjectId)
        GridView1.DataBind()
    End Sub

    ''' <summary>把 TB_User 中的用户加为本科目的题库管理员。</summary>
    Protected Sub Btn_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_add.Click
        changeRole(TB_User.Text, True)
    End Sub

    ''' <summary>去掉该行用户在本科目的题库管理员角色。</summary>
    Protected Sub GridView1_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles GridView1.RowDeleting
        ' The first cell's text is taken as the user name, so the first column must show the user
        ' name.
        changeRole(GridView1.Rows(e.RowIndex).Cells(0).Text, False)
    End Sub

    Private Sub changeRole(ByVal userName As String, ByVal add As Boolean)
        Dim subjectId As Long = CLng(Request.QueryString("subject"))
        ' The signed-in user is passed to AddRole and RemoveRole as the one making the change.
        Dim doer As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(Page.User.Identity.Name)
        Dim user As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(userName)
        Dim msg As String = Resources.globalization.success
        ' An unknown user name only sets the message, and no role changes.
        If user Is Nothing Then
            msg = Resources.globalization.userIsNotExsits
        ElseIf add Then
            ' msg goes in holding the success text, and the label shows whatever it holds after
            ' the call.
            user.AddRole(doer, WebExam.DAL.UserRolesTable.RoleEnumData.testManager, subjectId, msg)
        Else
            user.RemoveRole(doer, WebExam.DAL.UserRolesTable.RoleEnumData.testManager, subjectId, msg)
        End If
        L_exMsg.Text = msg
        ' Page_Load bound the grid before this handler ran, so it is bound again to show the
        ' changed list.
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
            Dim column As TableCell = e.Row.Cells(2)
            Dim btn As LinkButton = CType(column.Controls(0), LinkButton)
            UI.Utilities.ClientAPI.AddButtonConfirm(btn, Resources.globalization.confirmDelete)
        End If
    End Sub

End Class
