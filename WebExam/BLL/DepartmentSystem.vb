Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.DepartTable

Namespace BLL
    ''' <summary>
    ''' 一个部门：名称、自助注册设置、在部门树中的位置。改动部门的人（doer）须是系统管理员，
    ''' 或管理范围含该部门（或其上级部门）的部门管理员。
    ''' </summary>
    Public Class DepartmentSystem
        Inherits TreeSystem(Of DepartData)

        ''' <summary>
        ''' One shared tree for all departments, built from DepartTable callbacks; clearCache is
        ''' called after adds and deletes so later lookups see the change.
        ''' </summary>
        Private Shared ReadOnly departs As New Tree(Of DepartData) With {
            .getNode = AddressOf DepartTable.getDepart, .getChildren = Function(id) DepartTable.getChildrenDepart(id, Nothing), .getName = Function(d) d.departName,
            .rename = Sub(d, name)
                          ' The table is written first, then the cached object, so the in-memory
                          ' name matches the stored one.
                          DepartTable.updateName(d.id, name)
                          d.departName = name
                      End Sub,
            .setOrder = AddressOf DepartTable.setOrder, .manager = UserRolesTable.RoleEnumData.departmentManager,
            .notFound = Resources.globalization.departNotExsit, .cacheName = "depart"}

        Private Sub New(ByVal path As List(Of DepartData))
            MyBase.New(departs, path)
        End Sub

        ''' <summary>部门不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal departId As Long) As DepartmentSystem
            ' An empty path is how the tree reports that the department does not exist.
            Dim path As List(Of DepartData) = departs.path(departId)
            Return If(path.Count = 0, Nothing, New DepartmentSystem(path))
        End Function

        ''' <summary>自助注册时显示的名称。</summary>
        Public ReadOnly Property aliasName As String
            Get
                Return data.aliasName
            End Get
        End Property

        ''' <summary>从顶层部门起的各级部门编号，以逗号连接（最后一个是本部门）。</summary>
        Public ReadOnly Property level As String
            Get
                ' Example: a path of departments 1, 5 and 9 gives "1,5,9".
                Return String.Join(",", path.Select(Function(p) p.id))
            End Get
        End Property

        Public ReadOnly Property selfReg As Boolean
            Get
                Return data.selfReg
            End Get
        End Property

        ''' <summary>自助注册的账号有效天数；Nothing 为长期。</summary>
        Public ReadOnly Property selfRegEx As Integer?
            Get
                Return data.selfRegEx
            End Get
        End Property

        ''' <summary>部门的用户可以自己修改资料。</summary>
        Public ReadOnly Property selfModifyProfile As Boolean
            Get
                Return data.selfModifyProfile
            End Get
        End Property

        ''' <summary>部门的用户（不含密码与密码提示）。</summary>
        Public Function users() As DataTable
            Return UserTable.getDepartUsers(data.id)
        End Function

        ''' <summary>开放自助注册的部门。</summary>
        Public Shared Function selfRegDeparts() As List(Of DepartData)
            Return DepartTable.getSelfRegDeparts()
        End Function

        ''' <summary>部门存在；不存在时 msg 为“部门不存在”。</summary>
        Friend Shared Function exists(ByVal departId As Long, ByRef msg As String) As Boolean
            Return departs.exists(departId, msg)
        End Function

        ''' <summary>doer 能管理该部门：系统管理员，或部门管理员且范围为 0（全部）、该部门或其上级部门。不能时 msg 为“没有权限”。</summary>
        Friend Shared Function canManage(ByVal doer As UserRoleSystem, ByVal departId As Long, ByRef msg As String) As Boolean
            Return departs.canManage(doer, departId, msg)
        End Function

        ''' <summary>在 parentId 下加一个部门（排在最后）；失败时返回 Nothing，msg 说明原因。</summary>
        Public Shared Function addChild(ByVal doer As UserRoleSystem, ByVal parentId As Long, ByVal name As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean, ByRef msg As String) As DepartmentSystem
            ' parentId 0 means the top level and skips the existence check, but canManage still
            ' runs; when the parent is missing, msg explains that rather than a permission
            ' problem.
            If (parentId <> 0 AndAlso Not exists(parentId, msg)) OrElse Not canManage(doer, parentId, msg) Then Return Nothing
            Dim id As Long = DepartTable.addDepart(parentId, name, selfReg, selfModifyProfile)
            ' The cache is cleared before getInstance so the new department can be found on its
            ' path.
            departs.clearCache()
            Return getInstance(id)
        End Function

        ''' <summary>别名与自助注册设置；selfRegEx 为自助注册账号的有效天数（Nothing 为长期）。</summary>
        Public Function updateSelfRegAndSelfModifyProfile(ByVal doer As UserRoleSystem, ByVal aliasName As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean, ByVal selfRegEx As Integer?, ByRef msg As String) As Boolean
            If Not canManage(doer, data.id, msg) Then Return False
            ' The table is written first, then this object's data, so the instance shows the new
            ' settings without reloading.
            DepartTable.updateSelfReg(data.id, aliasName, selfReg, selfModifyProfile, selfRegEx)
            data.aliasName = aliasName
            data.selfReg = selfReg
            data.selfModifyProfile = selfModifyProfile
            data.selfRegEx = selfRegEx
            Return True
        End Function

        ''' <summary>删除部门；还有下级部门或用户的部门不能删除。</summary>
        Public Shared Function delPart(ByVal doer As UserRoleSystem, ByVal departId As Long, ByRef msg As String) As Boolean
            If Not (exists(departId, msg) AndAlso canManage(doer, departId, msg)) Then Return False
            ' A department is removed only when it has neither child departments nor users.
            If DepartTable.getChildrenDepart(departId, Nothing).Count > 0 OrElse DepartTable.countUsers(departId) > 0 Then
                msg = Resources.globalization.departNotEmpty
                Return False
            End If
            DepartTable.delDepart(departId)
            departs.clearCache()
            Return True
        End Function

        ''' <summary>部门 departId（0 为顶层）的下级部门的树菜单（见 Tree.menuFile）：缓存文件的路径。</summary>
        Public Shared Function xmlForTreeMenuCache(ByVal departId As Long) As String
            Return departs.menuFile(departId)
        End Function

        ''' <summary>由系统管理员 userId 删除全部部门树菜单的缓存文件。</summary>
        Public Shared Function deleteAllCacheFile(ByVal userId As String, ByRef msg As String) As Boolean
            Return departs.deleteCache(userId, msg)
        End Function
    End Class
End Namespace
