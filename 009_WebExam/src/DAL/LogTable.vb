Namespace DAL
    ''' <summary>系统日志表。</summary>
    Public Class LogTable
        Friend Shared Sub add(ByVal userId As String, ByVal ip As String, ByVal message As String)
            Db.Execute("INSERT INTO log (logTime, userId, ip, message) VALUES (NOW(), @p0, @p1, @p2)", userId, ip, message)
        End Sub
    End Class
End Namespace
