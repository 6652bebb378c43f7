Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.SubjectTable
Imports WebExam.DAL.UserRolesTable

Namespace BLL
    ''' <summary>
    ''' 一个科目：名称、在科目树中的位置、题库与内容的开放设置。改动科目的人（doer）须是系统管理员，
    ''' 或管理范围含该科目（或其上级科目）的题库管理员；内容审核的设置则由这样的内容管理员改动。
    ''' </summary>
    Public Class SubjectSystem
        Inherits TreeSystem(Of SubjectData)

        ''' <summary>
        ''' One shared tree serves every SubjectSystem; its manager role testManager is what the
        ''' canManage overload without a role checks, and cacheName "subject" puts menu files under
        ''' data/cache/subject.
        ''' </summary>
        Private Shared ReadOnly subjects As New Tree(Of SubjectData) With {
            .getNode = AddressOf SubjectTable.getSubject, .getChildren = AddressOf SubjectTable.getChildrenSubject, .getName = Function(s) s.subjectName,
            .rename = Sub(s, name)
                          ' The database is updated first, then the in-memory SubjectData, so
                          ' partName on the same instance shows the new name at once.
                          SubjectTable.updateName(s.id, name)
                          s.subjectName = name
                      End Sub,
            .setOrder = AddressOf SubjectTable.setOrder, .manager = RoleEnumData.testManager,
            .notFound = Resources.globalization.objnotexist, .cacheName = "subject"}

        ''' <summary>
        ''' path runs from the top subject down to this one; the base class takes its last entry as
        ''' data.
        ''' </summary>
        Private Sub New(ByVal path As List(Of SubjectData))
            MyBase.New(subjects, path)
        End Sub

        ''' <summary>科目不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal subjectId As Long) As SubjectSystem
            Dim path As List(Of SubjectData) = subjects.path(subjectId)
            ' An empty path means getNode found no subject for the id.
            Return If(path.Count = 0, Nothing, New SubjectSystem(path))
        End Function

        ''' <summary>题库只对管理者和题库用户开放。</summary>
        Public ReadOnly Property testSecure As Boolean
            Get
                Return data.testSecure
            End Get
        End Property

        ''' <summary>与 testSecure 一同设置的开关。</summary>
        Public ReadOnly Property paperSecure As Boolean
            Get
                Return data.paperSecure
            End Get
        End Property

        ''' <summary>科目中的内容须审核后发布。</summary>
        Public ReadOnly Property cmsSecure As Boolean
            Get
                Return data.cmsSecure
            End Get
        End Property

        ''' <summary>用户 userId 可以使用本科目的题库：题库开放，或 userId 能管理本科目，或是本科目的题库用户。</summary>
        Public Function canUseStore(ByVal userId As String) As Boolean
            ' When the store is open anyone passes, even a user id that does not exist.
            If Not data.testSecure Then Return True
            Dim user As UserRoleSystem = UserRoleSystem.getInstance(userId)
            ' Nothing is passed for msg because only the yes/no answer is needed; a manager of an
            ' ancestor subject also counts.
            Return user IsNot Nothing AndAlso (subjects.canManage(user, data.id, Nothing) OrElse SubjectTable.isStoreUser(data.id, userId))
        End Function

        ''' <summary>科目 subjectId 存在且 doer 能管理它（题库、知识点、题库用户由此管理）；否则 msg 说明原因。</summary>
        Friend Shared Function canManage(ByVal doer As UserRoleSystem, ByVal subjectId As Long, ByRef msg As String) As Boolean
            ' AndAlso skips the permission test for a missing subject, so msg holds whichever
            ' check failed first.
            Return subjects.exists(subjectId, msg) AndAlso subjects.canManage(doer, subjectId, msg)
        End Function

        ''' <summary>在 parentId（0 为顶层）下加一个科目（排在最后）；失败时返回 Nothing，msg 说明原因。</summary>
        Public Shared Function addChild(ByVal doer As UserRoleSystem, ByVal parentId As Long, ByVal name As String, ByRef msg As String) As SubjectSystem
            ' For parentId 0 the existence check is skipped since 0 stands for the top level; the
            ' permission test is still made on parentId.
            If (parentId <> 0 AndAlso Not subjects.exists(parentId, msg)) OrElse Not subjects.canManage(doer, parentId, msg) Then Return Nothing
            Dim id As Long = SubjectTable.addSubject(parentId, name)
            ' Cached tree menus are dropped so the new child shows up in them.
            subjects.clearCache()
            Return getInstance(id)
        End Function

        ''' <summary>用户栏目（MyCatalog）的科目：加在 parentId（0 为第一个顶层科目）之下，返回其编号；不查权限。</summary>
        Friend Shared Function addCatalog(ByVal parentId As Long, ByVal name As String) As Long
            ' First throws when there is no top-level subject at all.
            If parentId = 0 Then parentId = SubjectTable.getChildrenSubject(0).First().id
            Dim id As Long = SubjectTable.addSubject(parentId, name)
            subjects.clearCache()
            Return id
        End Function

        ''' <summary>用户栏目（MyCatalog）的科目 id 改名为 name（name 为 Nothing 时删除它）；不查权限。</summary>
        Friend Shared Sub changeCatalog(ByVal id As Long, ByVal name As String)
            ' Deletion here does not look at child subjects, unlike delPart.
            If name Is Nothing Then SubjectTable.delSubject(id) Else SubjectTable.updateName(id, name)
            subjects.clearCache()
        End Sub

        ''' <summary>题库是否只对管理者和题库用户开放（testSecure），以及与之一同设置的 paperSecure。</summary>
        Public Function setTestSecure(ByVal doer As UserRoleSystem, ByVal testSecure As Boolean, ByVal paperSecure As Boolean, ByRef msg As String) As Boolean
            ' Uses the tree's own role, testManager, on this subject or an ancestor.
            If Not subjects.canManage(doer, data.id, msg) Then Return False
            SubjectTable.setTestSecure(data.id, testSecure, paperSecure)
            ' The in-memory data is updated too, so this instance's properties match; the menu
            ' cache is kept because menuFile writes only ids, names and child counts.
            data.testSecure = testSecure
            data.paperSecure = paperSecure
            Return True
        End Function

        ''' <summary>科目中的内容是否须审核后发布；由系统管理员或管理本科目的内容管理员设置。</summary>
        Public Function setCMSSecure(ByVal doer As UserRoleSystem, ByVal cmsSecure As Boolean, ByRef msg As String) As Boolean
            ' The content role cmsManager is checked here, not the tree's testManager role.
            If Not subjects.canManage(doer, RoleEnumData.cmsManager, data.id, msg) Then Return False
            SubjectTable.setCMSSecure(data.id, cmsSecure)
            data.cmsSecure = cmsSecure
            Return True
        End Function

        ''' <summary>doer 能管理科目 subjectId 中的内容：系统管理员，或内容管理员的范围含全部、该科目或其上级科目（不存在的科目如 -1 只有前两者）。</summary>
        Friend Shared Function canManageContent(ByVal doer As UserRoleSystem, ByVal subjectId As Long, ByRef msg As String) As Boolean
            ' Unlike canManage this does not check that the subject exists, so a missing id falls
            ' back on the system-administrator and all-range rules.
            Return subjects.canManage(doer, RoleEnumData.cmsManager, subjectId, msg)
        End Function

        ''' <summary>删除科目；还有下级科目的科目不能删除。</summary>
        Public Shared Function delPart(ByVal doer As UserRoleSystem, ByVal subjectId As Long, ByRef msg As String) As Boolean
            If Not canManage(doer, subjectId, msg) Then Return False
            ' Only direct child subjects block deletion.
            If SubjectTable.getChildrenSubject(subjectId).Count > 0 Then
                msg = Resources.globalization.subjectNotEmpty
                Return False
            End If
            SubjectTable.delSubject(subjectId)
            subjects.clearCache()
            Return True
        End Function

        ''' <summary>科目 subjectId（0 为顶层）的下级科目的树菜单（见 Tree.menuFile）：缓存文件的路径。</summary>
        Public Shared Function xmlForTreeMenuCache(ByVal subjectId As Long) As String
            ' The file is built on the first request and reused until a change clears the cache.
            Return subjects.menuFile(subjectId)
        End Function

        ''' <summary>由系统管理员 userId 删除全部科目树菜单的缓存文件。</summary>
        Public Shared Function deleteAllCacheFile(ByVal userId As String, ByRef msg As String) As Boolean
            Return subjects.deleteCache(userId, msg)
        End Function
    End Class
End Namespace
