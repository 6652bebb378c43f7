Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports Resources

Public Partial Class manageUserRole
    Inherits PageBase
    Implements IRequiresSessionState

    ''' <summary>
    ''' Shows a read-only grid of the roles held by the user whose id arrives in the "userid" query
    ''' string. On the first request, Page_Load checks the id and either shows an error message or
    ''' calls boundingRole, which loads the role list and binds it to GV_roles. Binding raises
    ''' GV_roles_RowDataBound once per row; it turns the stored role type into a localized role name
    ''' and the stored range id into a department or subject name. FindNodeByID is a separate
    ''' recursive helper for TreeNodeCollections. userId is re-read from the query string on every
    ''' load, including postbacks.
    ''' </summary>
    Private userId As String = Nothing
    ''' <summary>
    ''' Writes a plain message and ends the response if no role object exists for the id, so the
    ''' rest of the page is never rendered.
    ''' </summary>
    Private Sub boundingRole(ByVal userId As String)
        Dim sysUserRole As WebExam.BLL.User.UserRoleSystem
        sysUserRole = WebExam.BLL.User.UserRoleSystem.getInstance(userId)
        If sysUserRole Is Nothing Then
            Me.Response.Write(globalization.userIsNotExsits)
            Me.Response.End()
        Else
            Dim roles As List(Of WebExam.DAL.UserRolesTable.UserRoleData) = sysUserRole.GetRolesForUser()
            Me.GV_roles.DataSource = roles
            Me.GV_roles.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' The grid is bound only on the first request. Postbacks rely on the GridView's view state to
    ''' redisplay the rows.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        userId = Me.Request.QueryString("userid")
        If Not Page.IsPostBack Then
            ' Len treats a missing parameter (Nothing) and an empty string alike, both giving 0.
            If Len(userId) = 0 Then
                Master.displayMsg(globalization.dataerror, Frame.iconType.errorLog, Nothing, Frame.buttonType.none)
            Else
                Call boundingRole(userId)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that checks every node whose value ends, after the last comma, with
    ''' findID; "a,b,7" matches findID "7". Exit Sub leaves only the current level, so the caller's
    ''' loop goes on and matches in other branches are also checked.
    ''' </summary>
    Private Sub FindNodeByID(ByVal tnc As TreeNodeCollection, ByVal findID As String)
        For Each tn As TreeNode In tnc
            Dim arString As String() = tn.Value.Split(","c)
            If arString(arString.Length - 1) = findID Then
                tn.Checked = True
                Exit Sub
            Else
                ' Leaf nodes have nothing to search below them. The recursion only descends into
                ' nodes that have children.
                If tn.ChildNodes.Count = 0 Then
                Else
                    Call FindNodeByID(tn.ChildNodes, findID)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Header and footer rows are skipped. Labels are found by fixed cell index and control id, so
    ''' these must match the grid's template columns.
    ''' </summary>
    Protected Sub GV_roles_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GV_roles.RowDataBound
        Select Case e.Row.RowType
            Case DataControlRowType.DataRow
                Dim L_roletype As Label = CType(e.Row.Cells(0).FindControl("L_roleData"), Label)
                '获取到行中 角色范围的lable
                Dim L_range_value As Label = CType(e.Row.Cells(1).FindControl("L_rangeData"), Label)

                '获取到行中 角色范围名称的 lable
                Dim L_range As Label = CType(e.Row.Cells(3).FindControl("L_range"), Label)
                '获取到行中 角色名称的 lable
                Dim L_rolename As Label = CType(e.Row.Cells(2).FindControl("L_role"), Label)

                '根据角色的不同 获取不同的名称,  如果是部门经理 查询部门名称 ，是科目负责人 查询科目名称

                Select Case L_roletype.Text
                    ' Role types are matched by enum member name. Department-scoped roles (this
                    ' one and teacher) resolve the range id through DepartmentSystem.
                    Case UserRolesTable.RoleEnumData.departmentManager.ToString
                        L_rolename.Text = globalization.roleNameDepartManager
                        Dim dep As WebExam.BLL.DepartmentSystem = WebExam.BLL.DepartmentSystem.getInstance(L_range_value.Text)
                        If Not dep Is Nothing Then
                            L_range.Text = dep.fullName
                        Else
                            ' The lookup returned Nothing for this range id, so a fixed
                            ' placeholder is shown instead of failing.
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.teacher.ToString
                        L_rolename.Text = globalization.roleNameTeacher
                        Dim dep As WebExam.BLL.DepartmentSystem = WebExam.BLL.DepartmentSystem.getInstance(L_range_value.Text)
                        If Not dep Is Nothing Then
                            L_range.Text = dep.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    ' Subject-scoped roles (testManager and cmsManager) resolve the range id
                    ' through SubjectSystem instead.
                    Case UserRolesTable.RoleEnumData.testManager.ToString
                        L_rolename.Text = globalization.testManager

                        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(L_range_value.Text)
                        If Not subject Is Nothing Then
                            L_range.Text = subject.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.cmsManager.ToString
                        L_rolename.Text = globalization.cmsManager
                        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(L_range_value.Text)
                        If Not subject Is Nothing Then
                            L_range.Text = subject.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    ' System admin and guest roles have no range, so L_range keeps its bound text.
                    ' A type matching no case leaves both labels unchanged.
                    Case UserRolesTable.RoleEnumData.systemAdmin.ToString
                        L_rolename.Text = globalization.roleNameSystem
                    Case UserRolesTable.RoleEnumData.guest.ToString
                        L_rolename.Text = globalization.roleNameGuest

                End Select

        End Select
    End Sub

End Class
