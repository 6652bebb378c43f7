Imports System.Web
Imports WebExam.BLL
Public Class Install
    Inherits System.Web.UI.Page
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Saved so the request's normal script timeout can be restored once installation finishes.
        Dim lastTimeOut As Integer = Server.ScriptTimeout
        Response.Cache.SetCacheability(HttpCacheability.Server)
        ' Effectively removes the time limit so the installation call is not cut off partway.
        Server.ScriptTimeout = Integer.MaxValue
        WebExam.BLL.Install.InstallApplication()
        Server.ScriptTimeout = lastTimeOut

    End Sub


End Class
