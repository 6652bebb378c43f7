Namespace DAL
    ''' <summary>系统日志表。</summary>
    Public Class LogTable
        Friend Shared Sub add(ByVal userId As String, ByVal ip As String, ByVal message As String)
            ' NOW(6) records microseconds, so entries written close together still sort apart.
            ' logId settles any remaining ties.
            Db.Execute("INSERT INTO log (logTime, userId, ip, message) VALUES (NOW(6), @p0, @p1, @p2)", userId, ip, message)
        End Sub

        ''' <summary>count 条日志（时间、用户、IP、内容），新的在前：older 为真时是早于 from 的最新几条，否则是晚于 from 的最早几条。</summary>
        Public Shared Function getPage(ByVal older As Boolean, ByVal from As Date, ByVal count As Integer) As DataTable
            ' The inner query takes the count rows nearest to from in the chosen direction; the
            ' outer query re-sorts them newest first. For example, older False, from 10:00 and
            ' count 3 gives the three earliest entries after 10:00, listed latest first.
            Return Db.Table("SELECT * FROM (SELECT logTime, userId, ip, message, logId FROM log WHERE " &
                If(older, "logTime < @p0 ORDER BY logTime DESC, logId DESC", "logTime > @p0 ORDER BY logTime, logId") &
                " LIMIT @p1) t ORDER BY logTime DESC, logId DESC", from, count)
        End Function

        ''' <summary>删除早于 before 的日志。</summary>
        Public Shared Sub delete(ByVal before As Date)
            Db.Execute("DELETE FROM log WHERE logTime < @p0", before)
        End Sub
    End Class
End Namespace
