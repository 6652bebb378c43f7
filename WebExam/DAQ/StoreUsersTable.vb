Imports WebExam.DAQ.TableData

Namespace DAQ
    ''' <summary>题库用户表 store_users：可以使用不开放的题库的用户。</summary>
    Public Class StoreUsersTable
        ''' <summary>科目的题库用户（userId、userName），按用户名排列。</summary>
        Public Shared Function getUsersBySubject(ByVal subjectId As Long) As StoreUsersData
            ' The LEFT JOIN keeps a store user whose users row is missing, with userName NULL.
            ' Rows are ordered by userId.
            Dim t As DataTable = DAL.Db.Table("SELECT s.userId, u.userName FROM store_users s LEFT JOIN users u ON u.userId=s.userId WHERE s.subjectId=@p0 ORDER BY s.userId", subjectId)
            ' StoreUsers is the table name that StoreUsersData documents for its callers.
            t.TableName = "StoreUsers"
            Dim data As New StoreUsersData
            data.Tables.Add(t)
            Return data
        End Function

        Friend Shared Sub add(ByVal subjectId As Long, ByVal userId As String)
            ' If (subjectId, userId) is a unique key, INSERT IGNORE turns adding an existing pair
            ' into a no-op rather than an error.
            DAL.Db.Execute("INSERT IGNORE INTO store_users (subjectId, userId) VALUES (@p0, @p1)", subjectId, userId)
        End Sub

        Friend Shared Sub delete(ByVal subjectId As Long, ByVal userId As String)
            ' Deleting a pair that is not present changes nothing.
            DAL.Db.Execute("DELETE FROM store_users WHERE subjectId=@p0 AND userId=@p1", subjectId, userId)
        End Sub
    End Class
End Namespace
