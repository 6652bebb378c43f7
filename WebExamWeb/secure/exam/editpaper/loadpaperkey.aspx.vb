' Serves the answer-key XML of one paper from the signed-in user's own paper folder. Page_Load
' builds the path from the paperid query value and the user name, and IsInsideFolder normalizes
' both paths so a paperid with ".." segments cannot reach outside that folder.
Imports WebExam.Common
Partial Class secure_editpaper_loadpaperkey
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim paperid As String = Request.QueryString("paperid")
        Dim paperRoot As String = Configuration.myPaperScriptPath(User.Identity.Name)
        Dim paperFile As String = IO.Path.Combine(IO.Path.Combine(paperRoot, paperid), "testpaper.k.xml")
        ' Both conditions must hold, so an escaping path and a missing file get the same "file not
        ' exists" text.
        If IsInsideFolder(paperRoot, paperFile) AndAlso IO.File.Exists(paperFile) Then
            Response.ContentType = "text/xml"
            Response.WriteFile(paperFile)
        Else
            Response.Write(Resources.globalization.fileNotExists)

        End If
        Response.End()
    End Sub

    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal path As String) As Boolean
        If String.IsNullOrEmpty(folder) Then folder = "."
        Dim root As String = IO.Path.GetFullPath(folder)
        If Not root.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then root &= IO.Path.DirectorySeparatorChar
        Return IO.Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
