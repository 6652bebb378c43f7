Namespace DAL
    ''' <summary>科目表：科目树（parentId 为 0 的是顶层科目），同级科目按 orderNo 排列。</summary>
    Public Class SubjectTable
        ''' <summary>
        ''' 一个科目。testSecure：题库只对管理者和 store_users 中的用户开放；paperSecure：与 testSecure 一同设置的第二个开关；
        ''' cmsSecure：科目中的内容须审核后发布。
        ''' </summary>
        Public Class SubjectData
            Inherits TreeNodeData
            Public Property subjectName As String
            Public Property testSecure As Boolean
            Public Property paperSecure As Boolean
            Public Property cmsSecure As Boolean
        End Class

        ''' <summary>
        ''' Ends with a space so each query can append its WHERE clause; toList reads the columns by
        ''' name.
        ''' </summary>
        Private Const columns As String = "SELECT subjectId, parentId, subjectName, testSecure, paperSecure, cmsSecure FROM subject "

        ''' <summary>
        ''' Builds one SubjectData per row, converting the three flags with CBool. An empty table
        ''' gives an empty list.
        ''' </summary>
        Private Shared Function toList(ByVal t As DataTable) As List(Of SubjectData)
            Dim list As New List(Of SubjectData)
            For Each r As DataRow In t.Rows
                list.Add(New SubjectData With {.id = r("subjectId"), .parentId = r("parentId"), .subjectName = r("subjectName"),
                    .testSecure = CBool(r("testSecure")), .paperSecure = CBool(r("paperSecure")), .cmsSecure = CBool(r("cmsSecure"))})
            Next
            Return list
        End Function

        ''' <summary>科目；不存在时返回 Nothing。</summary>
        Public Shared Function getSubject(ByVal id As Long) As SubjectData
            ' FirstOrDefault yields Nothing when no row has this subjectId.
            Return toList(Db.Table(columns & "WHERE subjectId=@p0", id)).FirstOrDefault()
        End Function

        ''' <summary>下级科目（id 为 0 时是顶层科目），按顺序排列。</summary>
        Public Shared Function getChildrenSubject(ByVal id As Long) As List(Of SubjectData)
            ' subjectId breaks ties between equal orderNo values, so the order stays fixed.
            Return toList(Db.Table(columns & "WHERE parentId=@p0 ORDER BY orderNo, subjectId", id))
        End Function

        ''' <summary>加一个科目，排在同级科目的最后；返回新科目的编号。</summary>
        Friend Shared Function addSubject(ByVal parentId As Long, ByVal name As String) As Long
            ' Same ordering rule as for departments. The first child gets orderNo 1 because
            ' COALESCE turns the NULL MAX into 0; otherwise the new subject gets the highest
            ' sibling orderNo plus one. The new id comes from LAST_INSERT_ID.
            Return CLng(Db.Scalar("INSERT INTO subject (parentId, subjectName, orderNo) " &
                "SELECT @p0, @p1, COALESCE(MAX(orderNo), 0) + 1 FROM subject WHERE parentId=@p0; SELECT LAST_INSERT_ID()", parentId, name))
        End Function

        Friend Shared Sub updateName(ByVal id As Long, ByVal name As String)
            Db.Execute("UPDATE subject SET subjectName=@p1 WHERE subjectId=@p0", id, name)
        End Sub

        Friend Shared Sub setOrder(ByVal ids As List(Of Long))
            Db.setOrder("subject", "subjectId", ids)
        End Sub

        ''' <summary>
        ''' Both flags are written in one statement, so callers pass the current paperSecure when
        ''' only testSecure changes.
        ''' </summary>
        Friend Shared Sub setTestSecure(ByVal id As Long, ByVal testSecure As Boolean, ByVal paperSecure As Boolean)
            Db.Execute("UPDATE subject SET testSecure=@p1, paperSecure=@p2 WHERE subjectId=@p0", id, testSecure, paperSecure)
        End Sub

        Friend Shared Sub setCMSSecure(ByVal id As Long, ByVal cmsSecure As Boolean)
            Db.Execute("UPDATE subject SET cmsSecure=@p1 WHERE subjectId=@p0", id, cmsSecure)
        End Sub

        Friend Shared Sub delSubject(ByVal id As Long)
            ' Only the subject row is removed. Child subjects, store_users rows, key points and
            ' tests that reference it are not touched here.
            Db.Execute("DELETE FROM subject WHERE subjectId=@p0", id)
        End Sub

        ''' <summary>userId 在科目的题库用户（store_users）中。</summary>
        Friend Shared Function isStoreUser(ByVal id As Long, ByVal userId As String) As Boolean
            ' True as soon as at least one matching store_users row exists.
            Return CLng(Db.Scalar("SELECT COUNT(*) FROM store_users WHERE subjectId=@p0 AND userId=@p1", id, userId)) > 0
        End Function
    End Class
End Namespace
