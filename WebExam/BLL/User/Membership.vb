Imports System.Text.RegularExpressions
Imports System.Web
Imports WebExam.DAL

Namespace BLL.User
    ''' <summary>一个用户的登录与密码。</summary>
    Public Class Membership
        ''' <summary>
        ''' The login name given to the constructor. Every instance method looks the user up again
        ''' by this value on each call, so nothing read from the database is kept between calls.
        ''' </summary>
        Private ReadOnly userId As String

        Public Sub New(ByVal userId As String)
            Me.userId = userId
        End Sub

        ''' <summary>检查密码与有效期；通过时把用户记为在线。不通过时 msg 说明原因。</summary>
        Public Function ValidateUser(ByVal password As String, ByVal ip As String, ByRef msg As String) As Boolean
            Dim user As UserTable.userSecure = Nothing
            ' When UserTable.getUser fails, the method stops here and msg keeps whatever getUser
            ' put in it. No password or expiry check runs.
            If Not UserTable.getUser(userId, user, msg) Then Return False
            ' The password is checked before the expiry date. An expired account given a wrong
            ' password therefore reports passwordError, not userExpired.
            If user.password <> password Then
                msg = Resources.globalization.passwordError
                Return False
            End If
            ' A null lifeToDate means the account never expires. The comparison with the server's
            ' local Now is strict: with lifeToDate at 10:00, a login at 10:00 still passes and one
            ' at 10:01 fails.
            If user.lifeToDate.HasValue AndAlso user.lifeToDate.Value < Now Then
                msg = Resources.globalization.userExpired
                Return False
            End If
            ' This is reached only after both checks pass, so a failed attempt never records a
            ' login.
            UserTable.userLogin(userId, ip)
            Return True
        End Function

        ''' <summary>密码提示问题；用户不存在或没有设问题时返回空串，msg 说明原因。</summary>
        Public Function getPwdQuestion(ByRef msg As String) As String
            Dim u As UserSystem = getUser(msg)
            If u Is Nothing Then Return ""
            ' Both a null and an empty question set noPwdQuestion. Callers get "" in either case
            ' and must look at msg to tell the cases apart.
            If String.IsNullOrEmpty(u.field("question")) Then msg = Resources.globalization.noPwdQuestion
            Return If(u.field("question"), "")
        End Function

        ''' <summary>答对密码提示问题时给出密码。</summary>
        Public Function findPasswordByAnswer(ByVal answer As String, ByRef password As String, ByRef msg As String) As Boolean
            Dim u As UserSystem = getUser(msg)
            If u Is Nothing Then Return False
            ' VB string comparison treats Nothing as "". Without the empty check, an empty answer
            ' would match a user whose stored answer is null.
            If String.IsNullOrEmpty(answer) OrElse answer <> CStr(u.field("answer")) Then
                msg = Resources.globalization.answerError
                Return False
            End If
            password = u.field("password")
            Return True
        End Function

        ''' <summary>
        ''' 邮箱与用户登记的相同时，记下新的校验码，并把设置新密码的链接
        ''' （本站的 secure/restNewPwd.aspx?loginId=..&amp;checkcode=..）发到该邮箱。
        ''' </summary>
        Public Shared Function findPasswordByEmail(ByVal userId As String, ByVal email As String, ByRef msg As String) As Boolean
            ' The method is Shared, so it builds a temporary Membership only to reuse the private
            ' getUser and its not-found message.
            Dim u As UserSystem = New Membership(userId).getUser(msg)
            If u Is Nothing Then Return False
            If Not String.Equals(email, u.userEmail, StringComparison.OrdinalIgnoreCase) Then
                msg = Resources.globalization.emailNotMatch
                Return False
            End If
            ' Format "N" gives 32 hex digits with no hyphens, so the code can go into the query
            ' string without encoding. Storing it replaces any earlier code, so only the newest
            ' mailed link works with resetPasswordByMailCode.
            Dim code As String = Guid.NewGuid().ToString("N")
            UserTable.update(userId, "checkCode=@p1", code)
            ' This needs a live HttpContext, so it works only while a web request is being
            ' handled.
            Dim r As HttpRequest = HttpContext.Current.Request
            Dim link As String = r.Url.GetLeftPart(UriPartial.Authority) & VirtualPathUtility.ToAbsolute("~/secure/restNewPwd.aspx") &
                "?loginId=" & HttpUtility.UrlEncode(userId) & "&checkcode=" & code
            ' The mail body receives userId as {0} and the link as {1}. The result and msg come
            ' from SendMail; the new code is already stored whether or not the mail goes out.
            Return EmailServer.SendMail(email, Resources.globalization.findPasswordMailSubject, String.Format(Resources.globalization.findPasswordMailBody, userId, link), False, Nothing, Nothing, Nothing, msg)
        End Function

        Public Function ChangePassword(ByVal oldPassword As String, ByVal newPassword As String, ByRef msg As String) As Boolean
            ' AndAlso skips the update when the old password is wrong. On success the result is
            ' UserTable.update's own return value.
            Return checkPassword(oldPassword, msg) AndAlso UserTable.update(userId, "password=@p1", newPassword)
        End Function

        Public Function ChangePasswordQuestionAndAnswer(ByVal password As String, ByVal question As String, ByVal answer As String, ByRef msg As String) As Boolean
            ' The question and the answer are always written together in one update, after the
            ' current password is confirmed.
            Return checkPassword(password, msg) AndAlso UserTable.update(userId, "question=@p1, answer=@p2", question, answer)
        End Function

        Private Function getUser(ByRef msg As String) As UserSystem
            ' Each call reads a fresh users row. If none is found, msg is set to userIsNotExsits
            ' and the caller gets Nothing.
            Dim u As UserSystem = UserSystem.getInstance(userId)
            If u Is Nothing Then msg = Resources.globalization.userIsNotExsits
            Return u
        End Function

        ''' <summary>
        ''' The password is compared against the full users row. Unlike ValidateUser, this check
        ''' ignores the account's expiry date.
        ''' </summary>
        Private Function checkPassword(ByVal password As String, ByRef msg As String) As Boolean
            Dim u As UserSystem = getUser(msg)
            If u Is Nothing Then Return False
            If password = CStr(u.field("password")) Then Return True
            msg = Resources.globalization.passwordError
            Return False
        End Function

        ''' <summary>最近 20 分钟内登录且未退出的用户数。</summary>
        Public Shared Function GetNumberOfUsersOnline() As Integer
            ' The 20-minute window is measured by the database clock (NOW()), not the web
            ' server's. CInt narrows the COUNT(*) result.
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM online_users WHERE lastTime > NOW() - INTERVAL 20 MINUTE"))
        End Function

        ''' <summary>用户名只能由字母、数字和下划线组成，最长 50 个字符。</summary>
        Public Shared Function ValidatorUserId(ByVal userId As String) As Boolean
            ' Nothing is rejected before Regex.IsMatch. Only ASCII letters, digits and '_' pass,
            ' with a length of 1 to 50: "user_01" passes, while "a-b" and "" fail.
            Return userId IsNot Nothing AndAlso Regex.IsMatch(userId, "^[A-Za-z0-9_]{1,50}$")
        End Function
    End Class
End Namespace
