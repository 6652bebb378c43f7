Imports System.Security.Principal

Namespace Global.ASP
    ''' <summary>
    ''' 站点的应用程序类：每个请求的用户带上表单票据（UserData）中的角色。
    ''' </summary>
    Public Class global_asax
        Inherits System.Web.HttpApplication

        ''' <summary>Mono 只在设了 Charset 时才在 Content-Type 中写出 charset：直接写到响应的文字也按 utf-8 显示。</summary>
        Protected Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
            Response.Charset = "utf-8"
        End Sub

        Protected Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
            ' Anonymous requests keep the principal they came with.
            If Context.User Is Nothing OrElse Not Context.User.Identity.IsAuthenticated Then Return
            Dim id As FormsIdentity = TryCast(Context.User.Identity, FormsIdentity)
            If id Is Nothing Then Return
            ' UserData holds the roles as a comma list, and RemoveEmptyEntries drops blank parts.
            ' For example, "a,,b" gives roles a and b, and an empty UserData gives no roles. The
            ' principal is replaced on Context for this request only, so this runs again on each
            ' request.
            Context.User = New GenericPrincipal(id, id.Ticket.UserData.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
        End Sub
    End Class
End Namespace
