Imports System.Text.RegularExpressions
Imports WebExam.DAL

Namespace BLL.User
    ''' <summary>一个用户的登录与密码。</summary>
    Public Class Membership
        Private ReadOnly userId As String

        Public Sub New(ByVal userId As String)
            Me.userId = userId
        End Sub

        ''' <summary>检查密码与有效期；通过时把用户记为在线。不通过时 msg 说明原因。</summary>
        Public Function ValidateUser(ByVal password As String, ByVal ip As String, ByRef msg As String) As Boolean
            Dim user As UserTable.userSecure = Nothing
            If Not UserTable.getUser(userId, user, msg) Then Return False
            If user.password <> password Then
                msg = Resources.globalization.passwordError
                Return False
            End If
            If user.lifeToDate.HasValue AndAlso user.lifeToDate.Value < Now Then
                msg = Resources.globalization.userExpired
                Return False
            End If
            UserTable.userLogin(userId, ip)
            Return True
        End Function

        ''' <summary>最近 20 分钟内登录且未退出的用户数。</summary>
        Public Shared Function GetNumberOfUsersOnline() As Integer
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM online_users WHERE lastTime > NOW() - INTERVAL 20 MINUTE"))
        End Function

        ''' <summary>用户名只能由字母、数字和下划线组成，最长 50 个字符。</summary>
        Public Shared Function ValidatorUserId(ByVal userId As String) As Boolean
            Return userId IsNot Nothing AndAlso Regex.IsMatch(userId, "^[A-Za-z0-9_]{1,50}$")
        End Function
    End Class
End Namespace
