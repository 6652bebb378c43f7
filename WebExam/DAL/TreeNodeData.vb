Namespace DAL
    ''' <summary>树（部门树、科目树）中的一个节点：parentId 为 0 的是顶层节点。</summary>
    Public MustInherit Class TreeNodeData
        ''' <summary>
        ''' Holds the row's own key, departId or subjectId, filled in by each table's toList.
        ''' </summary>
        Public Property id As Long
        Public Property parentId As Long
    End Class
End Namespace
