' Sends the current user's saved testpaper.n.xml for the query-string paperid as XML, or a
' file-not-exists message. Response.End stops any further page output.
Imports BelvoTia.TestPaperSystem
Imports System.IO
Imports WebExam.Common

Partial Class exam_editpaper_loadpaper
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strId As String = Request.QueryString("paperid")
        Dim paperId As Long
        Dim localPath As String = Nothing
        ' A missing or non-numeric paperid leaves localPath Nothing, which falls through to the
        ' not-exists message.
        If Long.TryParse(strId, paperId) Then
            localPath = Path.Combine(IO.Path.Combine(Configuration.myPaperScriptPath(User.Identity.Name), CStr(paperId)), "testpaper.n.xml")
        End If
        If localPath IsNot Nothing AndAlso File.Exists(localPath) Then
            Response.ContentType = "text/xml"
            Response.WriteFile(localPath)

        Else
            Response.Write(Resources.globalization.fileNotExists)
        End If
        Response.End()


    End Sub
End Class
