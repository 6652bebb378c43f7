Imports System.IO
Imports System.Xml
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.DepartTable

Namespace BLL
    ''' <summary>
    ''' 一个部门：名称、自助注册设置、在部门树中的位置。改动部门的人（doer）须是系统管理员，
    ''' 或管理范围含该部门（或其上级部门）的部门管理员。
    ''' </summary>
    Public Class DepartmentSystem
        Private ReadOnly data As DepartData
        ''' <summary>从顶层部门到本部门。</summary>
        Private ReadOnly path As List(Of DepartData)

        Private Sub New(ByVal path As List(Of DepartData))
            Me.path = path
            data = path.Last()
        End Sub

        ''' <summary>部门不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal departId As Long) As DepartmentSystem
            Dim path As New List(Of DepartData)
            Dim d As DepartData = DepartTable.getDepart(departId)
            Do While d IsNot Nothing
                path.Insert(0, d)
                d = DepartTable.getDepart(d.parentId)
            Loop
            If path.Count = 0 Then Return Nothing
            Return New DepartmentSystem(path)
        End Function

        Public ReadOnly Property partName As String
            Get
                Return data.departName
            End Get
        End Property

        ''' <summary>自助注册时显示的名称。</summary>
        Public ReadOnly Property aliasName As String
            Get
                Return data.aliasName
            End Get
        End Property

        ''' <summary>从顶层部门起的各级名称，以 "\/" 连接。</summary>
        Public ReadOnly Property fullName As String
            Get
                Return String.Join("\/", path.Select(Function(p) p.departName))
            End Get
        End Property

        ''' <summary>从顶层部门起的各级部门编号，以逗号连接（最后一个是本部门）。</summary>
        Public ReadOnly Property level As String
            Get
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

        Public Function children() As List(Of DepartData)
            Return DepartTable.getChildrenDepart(data.id, Nothing)
        End Function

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
            If getInstance(departId) IsNot Nothing Then Return True
            msg = Resources.globalization.departNotExsit
            Return False
        End Function

        ''' <summary>doer 能管理该部门：系统管理员，或部门管理员且范围为 0（全部）、该部门或其上级部门。不能时 msg 为“没有权限”。</summary>
        Friend Shared Function canManage(ByVal doer As UserRoleSystem, ByVal departId As Long, ByRef msg As String) As Boolean
            Dim range As List(Of Long) = doer.getRoleRange(UserRoleSystem.enumRole.admin)
            Dim d As DepartmentSystem = getInstance(departId)
            If doer.isSystemAdmin OrElse range.Contains(0) OrElse (d IsNot Nothing AndAlso d.path.Any(Function(p) range.Contains(p.id))) Then Return True
            msg = Resources.globalization.nopower
            Return False
        End Function

        ''' <summary>在 parentId 下加一个部门（排在最后）；失败时返回 Nothing，msg 说明原因。</summary>
        Public Shared Function addChild(ByVal doer As UserRoleSystem, ByVal parentId As Long, ByVal name As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean, ByRef msg As String) As DepartmentSystem
            If (parentId <> 0 AndAlso Not exists(parentId, msg)) OrElse Not canManage(doer, parentId, msg) Then Return Nothing
            Dim id As Long = DepartTable.addDepart(parentId, name, selfReg, selfModifyProfile)
            clearCache()
            Return getInstance(id)
        End Function

        Public Function updateName(ByVal doer As UserRoleSystem, ByVal name As String, ByRef msg As String) As Boolean
            If Not canManage(doer, data.id, msg) Then Return False
            DepartTable.updateName(data.id, name)
            data.departName = name
            clearCache()
            Return True
        End Function

        ''' <summary>别名与自助注册设置；selfRegEx 为自助注册账号的有效天数（Nothing 为长期）。</summary>
        Public Function updateSelfRegAndSelfModifyProfile(ByVal doer As UserRoleSystem, ByVal aliasName As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean, ByVal selfRegEx As Integer?, ByRef msg As String) As Boolean
            If Not canManage(doer, data.id, msg) Then Return False
            DepartTable.updateSelfReg(data.id, aliasName, selfReg, selfModifyProfile, selfRegEx)
            data.aliasName = aliasName
            data.selfReg = selfReg
            data.selfModifyProfile = selfModifyProfile
            data.selfRegEx = selfRegEx
            Return True
        End Function

        Public Function moveUp(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return move(doer, msg, Function(i, last) i - 1)
        End Function

        Public Function moveDown(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return move(doer, msg, Function(i, last) i + 1)
        End Function

        Public Function moveTop(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return move(doer, msg, Function(i, last) 0)
        End Function

        Public Function moveBottom(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return move(doer, msg, Function(i, last) last)
        End Function

        ''' <summary>在同级部门中移到 newIndex(现在的位置, 最后的位置) 给出的位置（超出两端时停在两端）。</summary>
        Private Function move(ByVal doer As UserRoleSystem, ByRef msg As String, ByVal newIndex As Func(Of Integer, Integer, Integer)) As Boolean
            If Not canManage(doer, data.id, msg) Then Return False
            Dim ids As List(Of Long) = DepartTable.getChildrenDepart(data.parentId, Nothing).Select(Function(d) d.id).ToList()
            Dim i As Integer = ids.IndexOf(data.id)
            ids.RemoveAt(i)
            ids.Insert(Math.Max(0, Math.Min(ids.Count, newIndex(i, ids.Count))), data.id)
            DepartTable.setOrder(ids)
            clearCache()
            Return True
        End Function

        ''' <summary>删除部门；还有下级部门或用户的部门不能删除。</summary>
        Public Shared Function delPart(ByVal doer As UserRoleSystem, ByVal departId As Long, ByRef msg As String) As Boolean
            If Not (exists(departId, msg) AndAlso canManage(doer, departId, msg)) Then Return False
            If DepartTable.getChildrenDepart(departId, Nothing).Count > 0 OrElse DepartTable.countUsers(departId) > 0 Then
                msg = Resources.globalization.departNotEmpty
                Return False
            End If
            DepartTable.delDepart(departId)
            clearCache()
            Return True
        End Function

        ''' <summary>部门树菜单的缓存文件夹 data/cache/depart/。</summary>
        Private Shared ReadOnly Property cacheFolder As String
            Get
                Return IO.Path.Combine(Common.Configuration.appRoot, "data", "cache", "depart")
            End Get
        End Property

        ''' <summary>
        ''' 部门 departId（0 为顶层）的下级部门的树菜单（dhtmlxTree 的 XML：tree id=部门编号，
        ''' 每个下级部门一个 item，child 为其下级部门数），写入缓存文件并返回该文件的路径。
        ''' </summary>
        Public Shared Function xmlForTreeMenuCache(ByVal departId As Long) As String
            Dim file As String = IO.Path.Combine(cacheFolder, departId & ".xml")
            If IO.File.Exists(file) Then Return file
            Dim doc As New XmlDocument
            doc.LoadXml("<?xml version='1.0' encoding='utf-8'?><tree/>")
            doc.DocumentElement.SetAttribute("id", departId)
            For Each d As DepartData In DepartTable.getChildrenDepart(departId, Nothing)
                Dim item As XmlElement = doc.CreateElement("item")
                item.SetAttribute("id", d.id)
                item.SetAttribute("text", d.departName)
                item.SetAttribute("child", DepartTable.getChildrenDepart(d.id, Nothing).Count)
                doc.DocumentElement.AppendChild(item)
            Next
            Directory.CreateDirectory(cacheFolder)
            doc.Save(file)
            Return file
        End Function

        ''' <summary>由系统管理员 userId 删除全部部门树菜单的缓存文件。</summary>
        Public Shared Function deleteAllCacheFile(ByVal userId As String, ByRef msg As String) As Boolean
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If doer Is Nothing OrElse Not doer.isSystemAdmin Then
                msg = Resources.globalization.nopower
                Return False
            End If
            clearCache()
            Return True
        End Function

        ''' <summary>部门树改变后，缓存的树菜单全部作废。</summary>
        Private Shared Sub clearCache()
            If Directory.Exists(cacheFolder) Then Directory.Delete(cacheFolder, True)
        End Sub
    End Class
End Namespace
