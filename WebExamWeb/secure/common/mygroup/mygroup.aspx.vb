Imports WebExam.BLL.User

''' <summary>
''' 我的用户组（secure/common/mygroup/mygroup.aspx）：列出我的用户组及其组号与成员，用以逗号分隔的用户名建组，删除组。
''' 组号用于考生名单的“加入用户组”。
''' </summary>
Partial Public Class common_mygroup_mygroup
    Inherits PageBase

    Protected WithEvents GridView1 As GridView
    Protected WithEvents TB_users As TextBox
    Protected WithEvents Btn_add As Button
    Protected WithEvents L_msg As Label

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding only on first load is enough because the grid keeps its rows in view state
        ' across postbacks; each handler that changes groups calls bind again itself.
        If Not IsPostBack Then bind()
    End Sub

    Private Sub bind()
        GridView1.DataSource = UserGroupSystem.myGroups(getUserId)
        GridView1.DataBind()
    End Sub

    Protected Sub Btn_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_add.Click
        Dim msg As String = Nothing
        ' The raw text box content is passed to addGroup, which splits the names. On failure the
        ' text is left in place for correction and addGroup's reason is shown in L_msg.
        If UserGroupSystem.addGroup(getUserId, TB_users.Text, msg) Then
            TB_users.Text = ""
            bind()
        Else
            L_msg.Text = msg
        End If
    End Sub

    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles GridView1.RowCommand
        If e.CommandName <> "del" Then Exit Sub
        ' CommandArgument is read as the row index, which selects that row's data key as the group
        ' to delete. The result of deleteGroup is not checked, and the grid is rebound either way.
        UserGroupSystem.deleteGroup(getUserId, GridView1.DataKeys(CInt(e.CommandArgument)).Value)
        bind()
    End Sub
End Class
