Imports WebExam.DAL
Imports WebExam.DAL.UserRolesTable

Namespace BLL.User
    ''' <summary>一个用户的角色及各角色的范围。</summary>
    Public Class UserRoleSystem
        ''' <summary>
        ''' The enum has a single member, admin, with the numeric value of
        ''' RoleEnumData.departmentManager. The getRoleRange overload at 174 therefore returns
        ''' departmentManager ranges for admin.
        ''' </summary>
        Public Enum enumRole
            admin = RoleEnumData.departmentManager
        End Enum

        Friend ReadOnly userId As String
        ''' <summary>
        ''' The role list is loaded once per instance and reloaded only by AddRole or RemoveRole on
        ''' this instance. Other instances for the same user keep their older list.
        ''' </summary>
        Private roles As List(Of UserRoleData)

        Private Sub New(ByVal userId As String)
            Me.userId = userId
            roles = UserRolesTable.getRoles(userId)
        End Sub

        ''' <summary>用户不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal userName As String) As UserRoleSystem
            Dim user As UserTable.userSecure = Nothing
            ' No msg is wanted here, so Nothing is passed. The instance is built with the userId
            ' read from the table, not with the name given.
            If String.IsNullOrEmpty(userName) OrElse Not UserTable.getUser(userName, user, Nothing) Then Return Nothing
            Return New UserRoleSystem(user.userId)
        End Function

        ''' <summary>表单票据中的角色：以逗号分开的角色名；没有角色的用户是学生。</summary>
        Public Function getRolesStrForUser() As String
            ' Distinct collapses repeated roles. A user who is departmentManager for departments 3
            ' and 5 gets "departmentManager" once.
            If roles.Count = 0 Then Return RoleEnumData.学生.ToString()
            Return String.Join(",", roles.Select(Function(r) r.role.ToString()).Distinct())
        End Function

        Public Function GetRolesForUser() As List(Of UserRoleData)
            ' This returns the cached list itself. AddRole and RemoveRole replace that list rather
            ' than change it, so a list already handed out keeps its old contents.
            Return roles
        End Function

        ''' <summary>该角色的范围（部门或科目编号）。</summary>
        Public Function getRoleRange(ByVal role As RoleEnumData) As List(Of Long)
            ' Each matching row adds its rangeId. Rows (departmentManager, 3) and
            ' (departmentManager, 5) give [3, 5]; a role the user lacks gives an empty list.
            Return roles.Where(Function(r) r.role = role).Select(Function(r) r.rangeId).ToList()
        End Function

        Public Function getRoleRange(ByVal role As enumRole) As List(Of Long)
            Return getRoleRange(CType(role, RoleEnumData))
        End Function

        ''' <summary>由系统管理员 doer 给本用户加上角色。</summary>
        Public Function AddRole(ByVal doer As UserRoleSystem, ByVal role As RoleEnumData, ByVal rangeId As Long, ByRef msg As String) As Boolean
            ' The permission is judged from doer's cached roles, not from this user's roles.
            If Not doer.isSystemAdmin Then
                msg = Resources.globalization.nopower
                Return False
            End If
            UserRolesTable.addRole(userId, role, rangeId)
            ' The list is reloaded so that isSystemAdmin and getRoleRange reflect the added row at
            ' once.
            roles = UserRolesTable.getRoles(userId)
            Return True
        End Function

        ''' <summary>由系统管理员 doer 去掉本用户的角色。</summary>
        Public Function RemoveRole(ByVal doer As UserRoleSystem, ByVal role As RoleEnumData, ByVal rangeId As Long, ByRef msg As String) As Boolean
            If Not doer.isSystemAdmin Then
                msg = Resources.globalization.nopower
                Return False
            End If
            ' When removeRole returns False, msg becomes objnotexist and the cached roles are left
            ' as they were.
            If Not UserRolesTable.removeRole(userId, role, rangeId) Then
                msg = Resources.globalization.objnotexist
                Return False
            End If
            roles = UserRolesTable.getRoles(userId)
            Return True
        End Function

        ''' <summary>角色 role 在范围 rangeId 上的全部用户。</summary>
        Public Shared Function getRoleUsers(ByVal role As RoleEnumData, ByVal rangeId As Long) As List(Of UserRoleData)
            Return UserRolesTable.getRoleUsers(role, rangeId)
        End Function

        Friend ReadOnly Property isSystemAdmin As Boolean
            Get
                ' This is read from the roles cached when the instance was built or last reloaded.
                Return roles.Any(Function(r) r.role = RoleEnumData.systemAdmin)
            End Get
        End Property
    End Class
End Namespace
