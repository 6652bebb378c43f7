Imports System.Web

Namespace BLL
    ''' <summary>系统日志。</summary>
    Public Class LogSystem
        ''' <summary>把当前请求最后的错误写入日志。</summary>
        Public Shared Sub WriteError()
            Dim context As HttpContext = HttpContext.Current
            Dim ex As Exception = context.Server.GetLastError()
            ' Without a pending error nothing is written.
            If ex Is Nothing Then Return
            Dim userId As String = If(context.User Is Nothing, Nothing, context.User.Identity.Name)
            ' The entry records the user name, or Nothing when there is no user, plus the client
            ' address, the raw URL and the full exception text.
            DAL.LogTable.add(userId, context.Request.UserHostAddress, context.Request.RawUrl & vbCrLf & ex.ToString())
        End Sub
    End Class
End Namespace
