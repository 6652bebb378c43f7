Namespace DAL
    ''' <summary>用户表与在线用户表。</summary>
    Public Class UserTable
        ''' <summary>登录所需的用户资料。</summary>
        Public Class userSecure
            Public userId As String
            Public password As String
            Public lifeToDate As Date?
        End Class

        ''' <summary>用户登录：记为在线。</summary>
        Friend Shared Sub userLogin(ByVal userId As String, ByVal ip As String)
            Db.Execute("REPLACE INTO online_users (userId, ip, lastTime) VALUES (@p0, @p1, NOW())", userId, ip)
        End Sub

        ''' <summary>用户退出：从在线用户中去掉。</summary>
        Public Shared Sub userLogout(ByVal userId As String)
            Db.Execute("DELETE FROM online_users WHERE userId=@p0", userId)
        End Sub

        ''' <summary>读出用户；不存在时 user 为 Nothing，返回 False。</summary>
        Public Shared Function getUser(ByVal userId As String, ByRef user As userSecure, ByRef msg As String) As Boolean
            user = Nothing
            Dim t As DataTable = Db.Table("SELECT userId, password, lifeToDate FROM users WHERE userId=@p0", userId)
            If t.Rows.Count = 0 Then
                msg = Resources.globalization.userIsNotExsits
                Return False
            End If
            Dim r As DataRow = t.Rows(0)
            user = New userSecure With {.userId = r("userId"), .password = r("password"), .lifeToDate = If(IsDBNull(r("lifeToDate")), Nothing, CType(r("lifeToDate"), Date?))}
            Return True
        End Function
    End Class
End Namespace
