Namespace DAL
    ''' <summary>部门表：部门树（parentId 为 0 的是顶层部门），同级部门按 orderNo 排列。</summary>
    Public Class DepartTable
        ''' <summary>一个部门。selfRegEx 是自助注册的账号有效天数（Nothing 为长期）。</summary>
        Public Class DepartData
            Inherits TreeNodeData
            Public Property departName As String
            Public Property aliasName As String
            Public Property selfReg As Boolean
            Public Property selfRegEx As Integer?
            Public Property selfModifyProfile As Boolean
        End Class

        ''' <summary>
        ''' Ends with a space so each query can append its WHERE clause directly. Column order does
        ''' not matter, because toList reads the columns by name.
        ''' </summary>
        Private Const columns As String = "SELECT departId, parentId, departName, aliasName, selfReg, selfRegEx, selfModifyProfile FROM department "

        ''' <summary>
        ''' Builds one DepartData per row. A NULL aliasName becomes an empty string and a NULL
        ''' selfRegEx becomes Nothing. An empty table gives an empty list.
        ''' </summary>
        Private Shared Function toList(ByVal t As DataTable) As List(Of DepartData)
            Dim list As New List(Of DepartData)
            For Each r As DataRow In t.Rows
                list.Add(New DepartData With {.id = r("departId"), .parentId = r("parentId"), .departName = r("departName"),
                    .aliasName = If(IsDBNull(r("aliasName")), "", r("aliasName")), .selfReg = CBool(r("selfReg")),
                    .selfRegEx = If(IsDBNull(r("selfRegEx")), Nothing, CType(r("selfRegEx"), Integer?)), .selfModifyProfile = CBool(r("selfModifyProfile"))})
            Next
            Return list
        End Function

        ''' <summary>部门；不存在时返回 Nothing。</summary>
        Public Shared Function getDepart(ByVal id As Long) As DepartData
            ' FirstOrDefault yields Nothing when no row has this departId.
            Return toList(Db.Table(columns & "WHERE departId=@p0", id)).FirstOrDefault()
        End Function

        ''' <summary>下级部门（parentId 为 0 时是顶层部门），按顺序排列。</summary>
        Public Shared Function getChildrenDepart(ByVal parentId As Long, ByRef msg As String) As List(Of DepartData)
            ' departId breaks ties, so siblings with equal orderNo still come back in a fixed
            ' order. The msg argument is never assigned here.
            Return toList(Db.Table(columns & "WHERE parentId=@p0 ORDER BY orderNo, departId", parentId))
        End Function

        ''' <summary>开放自助注册的部门。</summary>
        Friend Shared Function getSelfRegDeparts() As List(Of DepartData)
            ' Sorting by parentId first keeps departments of the same parent next to each other,
            ' in their sibling order.
            Return toList(Db.Table(columns & "WHERE selfReg=1 ORDER BY parentId, orderNo, departId"))
        End Function

        ''' <summary>加一个部门，排在同级部门的最后；返回新部门的编号。</summary>
        Friend Shared Function addDepart(ByVal parentId As Long, ByVal name As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean) As Long
            ' orderNo is computed inside the same INSERT as one more than the highest among the
            ' siblings. With no siblings, MAX is NULL and COALESCE turns it into 0, so the first
            ' child gets 1; siblings at 1, 2 and 5 give the new one 6. aliasName and selfRegEx are
            ' left to their column defaults, and the trailing SELECT LAST_INSERT_ID() supplies the
            ' new departId.
            Return CLng(Db.Scalar("INSERT INTO department (parentId, departName, orderNo, selfReg, selfModifyProfile) " &
                "SELECT @p0, @p1, COALESCE(MAX(orderNo), 0) + 1, @p2, @p3 FROM department WHERE parentId=@p0; SELECT LAST_INSERT_ID()",
                parentId, name, selfReg, selfModifyProfile))
        End Function

        Friend Shared Sub updateName(ByVal id As Long, ByVal name As String)
            Db.Execute("UPDATE department SET departName=@p1 WHERE departId=@p0", id, name)
        End Sub

        Friend Shared Sub updateSelfReg(ByVal id As Long, ByVal aliasName As String, ByVal selfReg As Boolean, ByVal selfModifyProfile As Boolean, ByVal selfRegEx As Integer?)
            ' All four self-registration settings are written together. Callers must pass the
            ' current values of any they do not mean to change.
            Db.Execute("UPDATE department SET aliasName=@p1, selfReg=@p2, selfModifyProfile=@p3, selfRegEx=@p4 WHERE departId=@p0",
                id, aliasName, selfReg, selfModifyProfile, selfRegEx)
        End Sub

        ''' <summary>按 ids 的先后重写同级部门的顺序。</summary>
        Friend Shared Sub setOrder(ByVal ids As List(Of Long))
            Db.setOrder("department", "departId", ids)
        End Sub

        Friend Shared Sub delDepart(ByVal id As Long)
            ' Removes only this row. Child departments and users that point at it are not touched
            ' here, so callers can check countUsers and getChildrenDepart first.
            Db.Execute("DELETE FROM department WHERE departId=@p0", id)
        End Sub

        ''' <summary>部门中的用户数。</summary>
        Friend Shared Function countUsers(ByVal id As Long) As Long
            ' Counts only users whose departId is exactly this one; users in sub-departments are
            ' not included.
            Return CLng(Db.Scalar("SELECT COUNT(*) FROM users WHERE departId=@p0", id))
        End Function
    End Class
End Namespace
