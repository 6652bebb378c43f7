Namespace DAL
    ''' <summary>内容表（文章、新闻、练习），见 schema.sql。</summary>
    Public Class ContentTable
        ''' <summary>审核状态。</summary>
        Public Enum statusEnum
            ''' <summary>
            ''' Statuses are stored as their integer values through CInt in add, update and
            ''' setStatus.
            ''' </summary>
            waiting = 0
            denied = 1
            allowed = 2
        End Enum

        ''' <summary>符合 where（值为 @p0、@p1…）的内容，新的在前。</summary>
        Friend Shared Function getList(ByVal where As String, ByVal ParamArray args As Object()) As DataTable
            ' The where text is inserted into the SQL as is, while the values go through
            ' parameters. Its placeholders must be numbered from @p0 in the order of args.
            Return Db.Table("SELECT contentId, kind, userId, subject, subjectId, status, link, addTime FROM content WHERE " & where & " ORDER BY contentId DESC", args)
        End Function

        ''' <summary>一条内容；不存在时为 Nothing。</summary>
        Friend Shared Function getContent(ByVal id As Long) As DataRow
            ' The row is the first one found, or Nothing when the id matches nothing.
            Return getList("contentId=@p0", id).Rows.Cast(Of DataRow)().FirstOrDefault()
        End Function

        ''' <summary>加一条内容，返回其编号。</summary>
        Friend Shared Function add(ByVal kind As Integer, ByVal userId As String, ByVal subject As String, ByVal subjectId As Long, ByVal status As statusEnum) As Long
            ' The INSERT returns no result set, so ExecuteScalar reads the SELECT. Both statements
            ' run on the same connection, so LAST_INSERT_ID() is this row's id. addTime comes from
            ' the database clock, and link stays unset until setLink.
            Return CLng(Db.Scalar("INSERT INTO content (kind, userId, subject, subjectId, status, addTime) VALUES (@p0, @p1, @p2, @p3, @p4, NOW()); SELECT LAST_INSERT_ID()",
                kind, userId, subject, subjectId, CInt(status)))
        End Function

        Friend Shared Sub update(ByVal id As Long, ByVal subject As String, ByVal status As statusEnum)
            ' Parameters are numbered by their position in args, not by their place in the SQL, so
            ' id is @p0 even though it appears last.
            Db.Execute("UPDATE content SET subject=@p1, status=@p2 WHERE contentId=@p0", id, subject, CInt(status))
        End Sub

        Friend Shared Sub setLink(ByVal id As Long, ByVal link As String)
            Db.Execute("UPDATE content SET link=@p1 WHERE contentId=@p0", id, link)
        End Sub

        Friend Shared Sub setStatus(ByVal id As Long, ByVal status As statusEnum)
            Db.Execute("UPDATE content SET status=@p1 WHERE contentId=@p0", id, CInt(status))
        End Sub

        Friend Shared Sub delete(ByVal id As Long)
            Db.Execute("DELETE FROM content WHERE contentId=@p0", id)
        End Sub
    End Class
End Namespace
