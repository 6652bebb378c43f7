Namespace DAL
    ''' <summary>用户表与在线用户表。</summary>
    Public Class UserTable
        ''' <summary>登录所需的用户资料。</summary>
        Public Class userSecure
            ''' <summary>
            ''' Filled only by getUser from one users row; password is the column value as read, and
            ''' lifeToDate is Nothing when that column is NULL.
            ''' </summary>
            Public userId As String
            Public password As String
            Public lifeToDate As Date?
        End Class

        ''' <summary>用户登录：记为在线。</summary>
        Friend Shared Sub userLogin(ByVal userId As String, ByVal ip As String)
            ' MySQL REPLACE INTO deletes a row with the same key before inserting. If userId is a
            ' unique key of online_users, logging in again refreshes ip and lastTime instead of
            ' failing on a duplicate.
            Db.Execute("REPLACE INTO online_users (userId, ip, lastTime) VALUES (@p0, @p1, NOW())", userId, ip)
        End Sub

        ''' <summary>用户退出：从在线用户中去掉。</summary>
        Public Shared Sub userLogout(ByVal userId As String)
            ' A user who is not online has no row here, so the delete changes nothing.
            Db.Execute("DELETE FROM online_users WHERE userId=@p0", userId)
        End Sub

        ''' <summary>读出用户；不存在时 user 为 Nothing，返回 False。</summary>
        Public Shared Function getUser(ByVal userId As String, ByRef user As userSecure, ByRef msg As String) As Boolean
            ' Cleared first so that on a missing user the caller never keeps an object from an
            ' earlier call.
            user = Nothing
            Dim t As DataTable = Db.Table("SELECT userId, password, lifeToDate FROM users WHERE userId=@p0", userId)
            If t.Rows.Count = 0 Then
                msg = Resources.globalization.userIsNotExsits
                Return False
            End If
            Dim r As DataRow = t.Rows(0)
            ' DBNull must be tested before the cast, because casting DBNull to Date? throws. The
            ' If has a Date? branch, so Nothing becomes an empty nullable rather than a default
            ' date.
            user = New userSecure With {.userId = r("userId"), .password = r("password"), .lifeToDate = If(IsDBNull(r("lifeToDate")), Nothing, CType(r("lifeToDate"), Date?))}
            Return True
        End Function

        ''' <summary>加一个用户。</summary>
        Friend Shared Sub addUser(ByVal userId As String, ByVal password As String, ByVal departId As Long, ByVal email As String, ByVal question As String, ByVal answer As String,
                                  ByVal userName As String, ByVal birthday As Date?, ByVal isMan As Boolean, ByVal lifeToDate As Date?)
            Db.Execute("INSERT INTO users (userId, password, departId, email, question, answer, userName, birthday, isMan, lifeToDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                userId, password, departId, email, question, answer, userName, birthday, isMan, lifeToDate)
        End Sub

        ''' <summary>改用户的字段：sets 如 "password=@p1"，其值依次为 @p1、@p2…</summary>
        Friend Shared Function update(ByVal userId As String, ByVal sets As String, ByVal ParamArray values As Object()) As Boolean
            ' userId is put first in the argument array to match the @p0 of the WHERE clause, so
            ' the placeholders in sets must start at @p1. For example, update("u1", "email=@p1,
            ' userName=@p2", e, n) sends {"u1", e, n}. sets is pasted into the command text. The
            ' result is True when the returned value is above zero.
            Return Db.Execute("UPDATE users SET " & sets & " WHERE userId=@p0", New Object() {userId}.Concat(values).ToArray()) > 0
        End Function

        ''' <summary>删除用户及其角色与在线记录。</summary>
        Friend Shared Sub delUser(ByVal userId As String)
            ' The user_roles and online_users rows are deleted in the same command text before the
            ' users row, so the users row goes last.
            Db.Execute("DELETE FROM user_roles WHERE userId=@p0; DELETE FROM online_users WHERE userId=@p0; DELETE FROM users WHERE userId=@p0", userId)
        End Sub

        ''' <summary>部门的用户（不含密码与密码提示）。</summary>
        Friend Shared Function getDepartUsers(ByVal departId As Long) As DataTable
            ' Only the listed columns are read, so password, question and answer never reach the
            ' returned table.
            Return Db.Table("SELECT userId, userName, isMan, birthday, email, lifeToDate, lockedExamState FROM users WHERE departId=@p0 ORDER BY userId", departId)
        End Function
    End Class
End Namespace
