Imports System.IO
Imports System.Xml
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.UserRolesTable

Namespace BLL
    ''' <summary>
    ''' 一棵树（部门树、科目树）：怎样取节点、下级节点和节点的名称，怎样保存同级的次序，由哪个角色管理，
    ''' 树菜单缓存在哪里；以及两棵树相同的做法（路径、管理权限、移动、树菜单的缓存文件）。
    ''' </summary>
    Friend Class Tree(Of T As TreeNodeData)
        ''' <summary>取一个节点；不存在时为 Nothing。</summary>
        Friend getNode As Func(Of Long, T)
        ''' <summary>取下级节点（0 为顶层），按次序排列。</summary>
        Friend getChildren As Func(Of Long, List(Of T))
        ''' <summary>
        ''' Used by partName, fullName and menuFile to show a node.
        ''' </summary>
        Friend getName As Func(Of T, String)
        ''' <summary>在库中和节点上改名。</summary>
        Friend rename As Action(Of T, String)
        ''' <summary>按编号的先后保存同级节点的次序。</summary>
        Friend setOrder As Action(Of List(Of Long))
        ''' <summary>管理这棵树的角色，其范围是节点编号（0 为全部）。</summary>
        Friend manager As RoleEnumData
        ''' <summary>节点不存在时的消息。</summary>
        Friend notFound As String
        ''' <summary>树菜单缓存的文件夹 data/cache/cacheName/。</summary>
        Friend cacheName As String

        ''' <summary>从顶层节点到节点 id；节点不存在时为空。</summary>
        Friend Function path(ByVal id As Long) As List(Of T)
            ' The loop climbs through parentId until getNode gives Nothing and inserts each node
            ' at the front, so node 7 under node 3, which has no parent node, gives [3, 7]; an
            ' unknown id gives an empty list.
            Dim p As New List(Of T)
            Dim d As T = getNode(id)
            Do While d IsNot Nothing
                p.Insert(0, d)
                d = getNode(d.parentId)
            Loop
            Return p
        End Function

        ''' <summary>节点 id 存在；不存在时 msg 为 notFound。</summary>
        Friend Function exists(ByVal id As Long, ByRef msg As String) As Boolean
            If getNode(id) IsNot Nothing Then Return True
            msg = notFound
            Return False
        End Function

        ''' <summary>doer 能以 role 管理节点 id（0 为顶层）：系统管理员，或 role 的范围含 0（全部）、该节点或其上级节点。不能时 msg 为“没有权限”。</summary>
        Friend Function canManage(ByVal doer As UserRoleSystem, ByVal role As RoleEnumData, ByVal id As Long, ByRef msg As String) As Boolean
            Dim range As List(Of Long) = doer.getRoleRange(role)
            ' range.Contains(0) means the whole tree; otherwise any node on the path counts, so
            ' range {3} can manage 7 under 3 but range {7} cannot manage 3, and an unknown id has
            ' an empty path.
            If doer.isSystemAdmin OrElse range.Contains(0) OrElse path(id).Any(Function(p) range.Contains(p.id)) Then Return True
            msg = Resources.globalization.nopower
            Return False
        End Function

        ''' <summary>doer 能以管理这棵树的角色管理节点 id。</summary>
        Friend Function canManage(ByVal doer As UserRoleSystem, ByVal id As Long, ByRef msg As String) As Boolean
            Return canManage(doer, manager, id, msg)
        End Function

        ''' <summary>在同级节点中把 node 移到 newIndex(现在的位置, 最后的位置) 给出的位置（超出两端时停在两端）。</summary>
        Friend Function move(ByVal doer As UserRoleSystem, ByVal node As T, ByVal newIndex As Func(Of Integer, Integer, Integer), ByRef msg As String) As Boolean
            ' The right is checked on the node itself, which includes a right on any ancestor.
            If Not canManage(doer, node.id, msg) Then Return False
            ' Siblings are read in their saved order, so positions are indexes into that list.
            Dim ids As List(Of Long) = getChildren(node.parentId).Select(Function(d) d.id).ToList()
            Dim i As Integer = ids.IndexOf(node.id)
            ' The node is removed before inserting, so the clamp 0…ids.Count covers every place:
            ' with siblings [5, 8, 9], moving 8 up (i=1) inserts at 0 giving [8, 5, 9]; moving 9
            ' down asks for 3, clamped to 2.
            ids.RemoveAt(i)
            ids.Insert(Math.Max(0, Math.Min(ids.Count, newIndex(i, ids.Count))), node.id)
            ' The whole sibling order is saved even when nothing moved.
            setOrder(ids)
            clearCache()
            Return True
        End Function

        Private ReadOnly Property cacheFolder As String
            Get
                ' Under the application root, so all trees share data/cache and differ only by
                ' cacheName.
                Return IO.Path.Combine(Common.Configuration.appRoot, "data", "cache", cacheName)
            End Get
        End Property

        ''' <summary>
        ''' 节点 parentId（0 为顶层）的下级节点的树菜单（dhtmlxTree 的 XML：tree id=节点编号，
        ''' 每个下级节点一个 item，child 为其下级节点数），写入缓存文件并返回该文件的路径。
        ''' </summary>
        Friend Function menuFile(ByVal parentId As Long) As String
            Dim file As String = IO.Path.Combine(cacheFolder, parentId & ".xml")
            ' An existing file is returned as is; it stays current only because every change calls
            ' clearCache.
            If IO.File.Exists(file) Then Return file
            Dim doc As New XmlDocument
            doc.LoadXml("<?xml version='1.0' encoding='utf-8'?><tree/>")
            doc.DocumentElement.SetAttribute("id", parentId)
            For Each d As T In getChildren(parentId)
                Dim item As XmlElement = doc.CreateElement("item")
                item.SetAttribute("id", d.id)
                item.SetAttribute("text", getName(d))
                ' Each item costs one more getChildren call to count its children.
                item.SetAttribute("child", getChildren(d.id).Count)
                doc.DocumentElement.AppendChild(item)
            Next
            ' The folder is created each time since clearCache deletes it whole.
            Directory.CreateDirectory(cacheFolder)
            doc.Save(file)
            Return file
        End Function

        ''' <summary>由系统管理员 userId 删除这棵树的全部树菜单缓存文件。</summary>
        Friend Function deleteCache(ByVal userId As String, ByRef msg As String) As Boolean
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(userId)
            ' An unknown user id is refused like a non-administrator.
            If doer Is Nothing OrElse Not doer.isSystemAdmin Then
                msg = Resources.globalization.nopower
                Return False
            End If
            clearCache()
            Return True
        End Function

        ''' <summary>树改变后，缓存的树菜单全部作废。</summary>
        Friend Sub clearCache()
            ' A recursive delete removes every cached menu of this tree at once.
            If Directory.Exists(cacheFolder) Then Directory.Delete(cacheFolder, True)
        End Sub
    End Class

    ''' <summary>树中的一个节点（部门、科目）：名称、下级节点、改名、在同级中的次序。</summary>
    Public MustInherit Class TreeSystem(Of T As TreeNodeData)
        ''' <summary>
        ''' The shared tree of the node's kind, supplying lookups, rights and the cache.
        ''' </summary>
        Private ReadOnly tree As Tree(Of T)
        ''' <summary>从顶层节点到本节点。</summary>
        Protected ReadOnly path As List(Of T)
        ''' <summary>
        ''' The last entry of path, so renaming it through tree.rename also changes the name seen in
        ''' path and fullName.
        ''' </summary>
        Protected ReadOnly data As T

        Friend Sub New(ByVal tree As Tree(Of T), ByVal path As List(Of T))
            Me.tree = tree
            Me.path = path
            ' path.Last throws on an empty path, which SubjectSystem.getInstance avoids by
            ' returning Nothing first.
            data = path.Last()
        End Sub

        Public ReadOnly Property partName As String
            Get
                Return tree.getName(data)
            End Get
        End Property

        ''' <summary>从顶层节点起的各级名称，以 "/" 连接。</summary>
        Public ReadOnly Property fullName As String
            Get
                ' A path Math then Algebra gives "Math/Algebra".
                Return String.Join("/", path.Select(tree.getName))
            End Get
        End Property

        Public Function children() As List(Of T)
            Return tree.getChildren(data.id)
        End Function

        Public Function updateName(ByVal doer As UserRoleSystem, ByVal name As String, ByRef msg As String) As Boolean
            If Not tree.canManage(doer, data.id, msg) Then Return False
            ' Rename first, then clear the cache so menus show the new name.
            tree.rename(data, name)
            tree.clearCache()
            Return True
        End Function

        Public Function moveUp(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            ' On the first sibling i - 1 is -1, clamped to 0, so the order stays the same.
            Return tree.move(doer, data, Function(i, last) i - 1, msg)
        End Function

        Public Function moveDown(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return tree.move(doer, data, Function(i, last) i + 1, msg)
        End Function

        Public Function moveTop(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            Return tree.move(doer, data, Function(i, last) 0, msg)
        End Function

        Public Function moveBottom(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            ' last is the sibling count after removing the node, which is exactly the end
            ' position.
            Return tree.move(doer, data, Function(i, last) last, msg)
        End Function
    End Class
End Namespace
