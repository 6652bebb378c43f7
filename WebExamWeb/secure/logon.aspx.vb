Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WebExam.BLL.User
Imports WebExam.DAL

Partial Class logon
    Inherits System.Web.UI.Page

#Region "Page_Load, 页面加载"
    ''' <summary>
    ''' Runs only on first load and takes one of two sign-in routes: a userid in the query string
    ''' plus a posted password, or a forms ticket passed as t. Without either, the form simply shows
    ''' with the id prefilled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Not (Page.IsPostBack) Then

            Dim StrUserID, sPassword As String
            StrUserID = Request.QueryString("userid")

            ' 密码只从提交的表单（POST）中取，不从网址中取。
            sPassword = Request.Form("pwd")

            yhm.Value = StrUserID
            ' And evaluates both sides, and Len of Nothing is 0, so both values must be present
            ' and non-empty. A p value of exactly 1 asks for a persistent login.
            If Len(StrUserID) <> 0 And Len(sPassword) <> 0 Then
                ValidateUserPassword(StrUserID, sPassword, (Request.QueryString("p") = "1"))
                Return
            End If


            '如果提供了身份票据，则用此身份重新登录WEBExam

            Dim strTicket As String = Request.QueryString("t")
            If Len(strTicket) <= 0 Then Return

            Dim ticket As FormsAuthenticationTicket = Nothing
            ticket = FormsAuthentication.Decrypt(strTicket)

            ' A ticket that decrypts to Nothing or has already expired leaves the plain logon
            ' form.
            If ticket Is Nothing OrElse ticket.Expired Then Return

            StrUserID = ticket.Name

            Dim userRole As UserRoleSystem
            userRole = UserRoleSystem.getInstance(StrUserID)
            ' A user for whom no role instance is found is not signed in.
            If userRole Is Nothing Then Return

            Dim newTicket As FormsAuthenticationTicket
            Dim RoleStr As String = userRole.getRolesStrForUser()
            Dim cStartTime As DateTime = DateTime.Now
            ' This route always issues a non-persistent ticket lasting 15 minutes: one issued at
            ' 10:00 expires at 10:15.
            Dim cEndTime As DateTime = cStartTime.AddMinutes(15)
            Dim strCreatedCookie As String
            newTicket = New FormsAuthenticationTicket(1, _
                                                      StrUserID, _
                                                      cStartTime, _
                                                      cEndTime, _
                                                      False, _
                                                      RoleStr, _
                                                      FormsAuthentication.FormsCookiePath)

            ' Next to the encrypted forms cookie, two plain cookies carry the role string and the
            ' URL-encoded user id. No Expires is set here, so all three are session cookies.
            strCreatedCookie = FormsAuthentication.Encrypt(newTicket)
            Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, strCreatedCookie))
            Dim CookieRoles As New HttpCookie("user:roles")
            CookieRoles.Value = RoleStr
            Response.Cookies.Add(CookieRoles)

            Dim cookieUser As New HttpCookie("user:id")
            cookieUser.Value = Server.UrlEncode(StrUserID)
            Response.Cookies.Add(cookieUser)


            ' GetRedirectUrl returns ReturnUrl, or the configured default when it is absent. The
            ' result is cleared when no ReturnUrl was given, so the default URL is never used and
            ' the role picks the landing page instead.
            Dim redirect As String = FormsAuthentication.GetRedirectUrl("*", True)

            If Request.QueryString("ReturnUrl") Is Nothing Then
                redirect = ""
            End If


            If String.IsNullOrEmpty(redirect) Then
                ' The whole role string must equal the student role's name exactly; any other
                ' value lands on the assignment page.
                If RoleStr = UserRolesTable.RoleEnumData.学生.ToString() Then
                    Response.Redirect("~/exam/enterexam.aspx")
                Else
                    Response.Redirect("~/secure/assignment.aspx")
                End If
            Else
                Response.Redirect(redirect)
            End If
            Return

        End If


    End Sub
#End Region

#Region "身份验证"
    ''' <summary>
    ''' Checks the password together with the caller's remote address. On success it issues the
    ''' ticket and the three cookies, then redirects; on failure it keeps the entered id and shows
    ''' the message ValidateUser returned.
    ''' </summary>
    Private Sub ValidateUserPassword(ByVal userid As String, ByVal pwd As String, ByVal isPersistent As Boolean)
        Dim member As WebExam.BLL.User.Membership = New WebExam.BLL.User.Membership(userid)

        Dim ip As String = Request.ServerVariables("remote_addr")
        Dim strMsg As String = Nothing

        If member.ValidateUser(pwd, ip, strMsg) Then


            Dim userRole As UserRoleSystem
            userRole = UserRoleSystem.getInstance(userid)
            If userRole Is Nothing Then Return
            Dim RoleStr As String = userRole.getRolesStrForUser()

            Dim newTicket As FormsAuthenticationTicket
            Dim cStartTime As DateTime = DateTime.Now
            Dim cEndTime As DateTime
            ' A persistent login gets DateTime.MaxValue as ticket expiry, and as cookie expiry
            ' further down, so it never lapses by time. Any other login lasts 15 minutes, as on
            ' the ticket route.
            If isPersistent Then
                cEndTime = DateTime.MaxValue
            Else
                cEndTime = cStartTime.AddMinutes(15)
            End If

            Dim strCreatedCookie As String

            newTicket = New FormsAuthenticationTicket(1, _
                                                      userid, _
                                                      cStartTime, _
                                                      cEndTime, _
                                                      isPersistent, _
                                                      RoleStr, _
                                                      FormsAuthentication.FormsCookiePath)

            strCreatedCookie = FormsAuthentication.Encrypt(newTicket)

            Dim loginCookie As New HttpCookie(FormsAuthentication.FormsCookieName, strCreatedCookie)
            Dim CookieRoles As New HttpCookie("user:roles")
            CookieRoles.Value = RoleStr

            Dim cookieUser As New HttpCookie("user:id")
            cookieUser.Value = Server.UrlEncode(userid)

            ' Without an Expires value the three cookies last only for the browser session.
            If isPersistent Then
                loginCookie.Expires = DateTime.MaxValue
                cookieUser.Expires = DateTime.MaxValue
                CookieRoles.Expires = DateTime.MaxValue
            End If

            Response.Cookies.Add(loginCookie)
            Response.Cookies.Add(CookieRoles)
            Response.Cookies.Add(cookieUser)


            ' The same ReturnUrl handling as the ticket route: the configured default is ignored,
            ' and an absent ReturnUrl falls through to the role-based pages.
            Dim redirect As String = FormsAuthentication.GetRedirectUrl("*", True)

            If Request.QueryString("ReturnUrl") Is Nothing Then
                redirect = ""
            End If

            If Len(redirect) > 0 Then
                Response.Redirect(redirect)
            ElseIf RoleStr = UserRolesTable.RoleEnumData.学生.ToString() Then
                Response.Redirect("~/exam/enterexam.aspx")
            Else
                Response.Redirect("~/secure/assignment.aspx")
            End If

        Else
            yhm.Value = userid
            MismatchLabel.Text = strMsg
            MismatchLabel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Postback path: once validators pass, it signs in with the user-name and password fields and
    ''' the remember checkbox.
    ''' </summary>
    Private Sub btn_logon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_logon.Click
        If Not Page.IsValid Then Return

        ValidateUserPassword(yhm.Value, pwd.Value, ck_remember.Checked)

    End Sub

#End Region
End Class
