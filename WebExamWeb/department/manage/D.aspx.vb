' Lists the users who hold a role on one object and lets the signed-in user grant or revoke that
' role for a batch of user names. The object id and the role value come from the query string "id"
' and "role", and every handler checks both before doing anything. The add button reads
' comma-separated names from TB_user, and the delete button reads them from the posted field
' tb_selectUser. Each name is looked up and passed to AddRole or RemoveRole, with the current user
' as the acting user. Every path that reaches the end rebinds Repeater1 through bound so the list
' shows the current holders.
Imports WebExam.DAL

Partial Public Class department_manage_D
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding runs on every request, postbacks included. A request missing either query value
        ' renders an empty list.
        Dim idStr As String = Request.QueryString("id")
        If String.IsNullOrEmpty(idStr) Then
            Return
        End If
        Dim id As Long = -1
        Try
            ' This relies on implicit string-to-Long conversion. Text such as "abc" throws, the
            ' exception is swallowed and id stays -1, so -1 acts as the "invalid" sentinel. A
            ' literal id=-1 is therefore also rejected.
            id = idStr
        Catch ex As Exception
        End Try
        If id = -1 Then Return
        Dim role As Integer = -1
        Try
            ' Same pattern as id: an unparsable role leaves the sentinel -1 and the page stops
            ' without binding.
            role = Request.QueryString("role")
        Catch ex As Exception
        End Try
        If role = -1 Then Return
        ' Only reached when both values parsed, so bound never receives a sentinel.
        bound(id, role)
    End Sub

    Protected Sub Btn_addUsers_Click(sender As Object, e As EventArgs) Handles Btn_addUsers.Click
        Dim names As String = TB_user.Text
        If String.IsNullOrEmpty(names) Then
            Return
        End If

        ' Entries are not trimmed, so "a, b" yields "a" and " b", and an input such as "a,,b"
        ' yields an empty entry; each entry goes to getInstance as is.
        Dim New_userList As String() = names.Split(","c)
        Dim idStr As String = Request.QueryString("id")
        If String.IsNullOrEmpty(idStr) Then
            Return
        End If
        Dim id As Long = -1
        Try
            id = idStr
        Catch ex As Exception
        End Try
        If id = -1 Then Return
        Dim role As Integer = -1
        Try
            role = Request.QueryString("role")
        Catch ex As Exception
        End Try
        If role = -1 Then Return

        ' The authenticated name identifies who performs the change. If it cannot be resolved, the
        ' handler returns before changing anything or rebinding, leaving the list bound by
        ' Page_Load.
        Dim super_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(Page.User.Identity.Name)
        If super_user Is Nothing Then
            Return
        End If

        ' One msg variable is reused across all names. It is shown only when AddRole or RemoveRole
        ' returns False.
        Dim msg As String = Nothing

        ' The four cases differ only in the role constant passed on. A role value matching none of
        ' them changes nothing but still falls through to the rebind.
        Select Case role
            Case UserRolesTable.RoleEnumData.Department
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        ' Exit For stops at the first unknown name. Names earlier in the list have
                        ' already been granted and are not rolled back. For example, with "a,x,b"
                        ' where x is unknown, a keeps the role and b is never tried.
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    ' A False return also ends the loop, and the refusal text in msg is shown on
                    ' the master page.
                    If (Not new_user.AddRole(super_user, UserRolesTable.RoleEnumData.Department, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

            Case UserRolesTable.RoleEnumData.Course
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.AddRole(super_user, UserRolesTable.RoleEnumData.Course, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

            Case UserRolesTable.RoleEnumData.User
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.AddRole(super_user, UserRolesTable.RoleEnumData.User, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

            Case UserRolesTable.RoleEnumData.Paper
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.AddRole(super_user, UserRolesTable.RoleEnumData.Paper, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

        End Select



        ' Rebinding is needed because Page_Load bound the list before this handler ran, which was
        ' before the role changes.
        bound(id, role)



    End Sub

    Protected Sub btn_del_Click(sender As Object, e As EventArgs) Handles btn_del.Click
        ' The names come from the raw form collection rather than a server control. They arrive
        ' only if the page markup posts a field named tb_selectUser.
        Dim names As String = Request.Form("tb_selectUser")
        If String.IsNullOrEmpty(names) Then
            Return
        End If

        Dim New_userList As String() = names.Split(","c)
        Dim idStr As String = Request.QueryString("id")
        If String.IsNullOrEmpty(idStr) Then
            Return
        End If
        Dim id As Long = -1
        Try
            id = idStr
        Catch ex As Exception
        End Try
        If id = -1 Then Return
        Dim role As Integer = -1
        Try
            role = Request.QueryString("role")
        Catch ex As Exception
        End Try
        If role = -1 Then Return

        Dim super_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(Page.User.Identity.Name)
        If super_user Is Nothing Then
            Return
        End If

        Dim msg As String = Nothing

        Select Case role
            Case UserRolesTable.RoleEnumData.Department
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    ' Mirrors the add path: the acting user, role constant and object id are
                    ' passed to RemoveRole. The first failure stops the loop, and any earlier
                    ' removals stay in effect.
                    If (Not new_user.RemoveRole(super_user, UserRolesTable.RoleEnumData.Department, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

            Case UserRolesTable.RoleEnumData.Course
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.RemoveRole(super_user, UserRolesTable.RoleEnumData.Course, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next


            Case UserRolesTable.RoleEnumData.User
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.RemoveRole(super_user, UserRolesTable.RoleEnumData.User, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next

            Case UserRolesTable.RoleEnumData.Paper
                For Each name As String In New_userList
                    Dim new_user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
                    If new_user Is Nothing Then
                        Me.Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.Error)
                        Exit For
                    End If
                    If (Not new_user.RemoveRole(super_user, UserRolesTable.RoleEnumData.Paper, id, msg)) Then
                        Me.Master.displayMsg(msg, Frame.iconType.Error)
                        Exit For
                    End If
                Next
        End Select

        ' Rebinds after removals for the same reason as the add handler, even when the loop
        ' stopped early.
        bound(id, role)

    End Sub

    ''' <summary>在对象 id 上担任角色 role 的用户。</summary>
    Private Sub bound(ByVal id As Long, ByVal role As Integer)
        ' getRoleUsers takes role first and id second, the reverse of bound's own parameter order.
        Repeater1.DataSource = BLL.User.UserRoleSystem.getRoleUsers(role, id)
        Repeater1.DataBind()
    End Sub
End Class
