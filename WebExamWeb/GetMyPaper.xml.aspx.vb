' Serves a user's testpaper.xml. The user comes from a forms-authentication ticket passed
' encrypted in query value t, and the paper folder comes from query value paper. That folder is
' resolved under the user's paper root and checked to stay inside it before the file is written to
' the response.
Imports System.IO
Imports System.Web

Public Class previewmypaper
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim token As String = Request.QueryString("t")
        Dim paper As String = Request.QueryString("paper")

        ' If t or paper is missing, the request is rejected with 401 before any decryption.
        If Len(token) = 0 OrElse Len(paper) = 0 Then
            Throw New HttpException(401, "Unauthorized!")
        End If
        Dim ticket As System.Web.Security.FormsAuthenticationTicket = Nothing
        ticket = System.Web.Security.FormsAuthentication.Decrypt(token)
        ' A ticket that decrypts to Nothing or has expired is rejected with 401.
        If ticket Is Nothing OrElse ticket.Expired = True Then
            Throw New HttpException(401, "Unauthorized!")
        End If
        Dim username As String = ticket.Name

        Dim paperRoot As String = WebExam.Common.Configuration.myPaperScriptPath(username)
        Dim sourceDir As String = Path.Combine(paperRoot, paper)
        ' A paper value such as "..\other" would leave the user's root, so it gets 404, the same
        ' as a missing file.
        If Not IsInsideFolder(paperRoot, sourceDir) Then
            Throw New HttpException(404, "file is not found!")
        End If
        Dim xmlFile As String = Path.Combine(sourceDir, "testpaper.xml")


        If Not File.Exists(xmlFile) Then
            Throw New HttpException(404, "file is not found!")
        End If
        Response.WriteFile(xmlFile)
    End Sub

    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        ' Both paths are made absolute. The root gets a trailing separator so that C:\papers\bob2
        ' does not pass as inside C:\papers\bob. The comparison ignores case. An empty base falls
        ' back to the current directory.
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            root &= Path.DirectorySeparatorChar
        End If
        Dim full As String = Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
