Namespace DAL
    ''' <summary>试卷表 paper，见 schema.sql。</summary>
    Public Class PaperTable
        ''' <summary>加一份试卷，返回其编号。</summary>
        Friend Shared Function add(ByVal userId As String, ByVal title As String, ByVal subjectId As Long, ByVal paperType As Integer) As Long
            ' addTime comes from the database clock. The trailing SELECT LAST_INSERT_ID() supplies
            ' the new paperId.
            Return CLng(Db.Scalar("INSERT INTO paper (userId, title, subjectId, paperType, addTime) VALUES (@p0, @p1, @p2, @p3, NOW()); SELECT LAST_INSERT_ID()",
                userId, title, subjectId, paperType))
        End Function

        ''' <summary>符合 where（值为 @p0…）的试卷及其科目名称，新的在前。</summary>
        Friend Shared Function getList(ByVal where As String, ByVal ParamArray args As Object()) As DataTable
            ' The LEFT JOIN keeps papers whose subject row is missing, with subjectName NULL.
            ' where must qualify paper columns with the alias p, and args are bound to @p0 onward.
            Return Db.Table("SELECT p.paperId, p.userId, p.title, p.subjectId, s.subjectName, p.paperType, p.addTime FROM paper p LEFT JOIN subject s ON s.subjectId=p.subjectId WHERE " &
                where & " ORDER BY p.paperId DESC", args)
        End Function

        Friend Shared Sub delete(ByVal paperId As Long)
            ' Removes only the paper row itself.
            Db.Execute("DELETE FROM paper WHERE paperId=@p0", paperId)
        End Sub
    End Class
End Namespace
