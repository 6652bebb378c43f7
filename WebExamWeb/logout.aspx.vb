' Signs the user out. It records the logout for the current user id, ends the session and forms
' authentication, and expires the cookies the browser sent before redirecting to default.htm.
Imports System.Web
Imports System.Web.Security

Partial Class logout
    Inherits PageBase

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '退出系统
        Dim userid As String = getUserId
        ' userLogout runs only when the id is non-empty.
        If userid IsNot Nothing AndAlso userid <> "" Then
            WebExam.DAL.UserTable.userLogout(userid)
        End If
        Session.Abandon()
        FormsAuthentication.SignOut()
        Dim resp As HttpResponse = System.Web.HttpContext.Current.Response
        Dim reqs As HttpCookieCollection = System.Web.HttpContext.Current.Request.Cookies

        Dim theCookie As HttpCookie
        Dim i As Integer
        For i = 0 To reqs.Count - 1
            theCookie = reqs(i)
            ' client:myId is kept and survives logout. Every other request cookie is sent back
            ' dated a century in the past, which makes the browser drop it.
            If theCookie.Name <> "client:myId" Then
                theCookie.Expires = DateTime.Today.AddYears(-100)
                resp.Cookies.Add(theCookie)
            End If
        Next
        Response.Redirect("default.htm")
    End Sub

End Class
