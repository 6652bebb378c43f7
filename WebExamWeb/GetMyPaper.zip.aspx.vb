' Checks the ticket and the paper folder the same way as the XML handler, then sends the folder as
' a zip download. The archive is built in the user's temp folder under a random name and only then
' moved to the cached path inside the paper folder. The cached file is streamed with attachment
' headers and an explicit length.
Imports System.IO
Imports System.Web
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Sends the paper folder as testpaper.zip. The archive is built on the first request and reused
''' until savepaper.aspx saves the paper, which deletes it.
''' </summary>
Public Class downmypaper
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim token As String = Request.QueryString("t")
        Dim paper As String = Request.QueryString("paper")

        ' Unlike the XML handler, a missing t or paper ends the request with an empty response
        ' instead of 401.
        If Len(token) = 0 OrElse Len(paper) = 0 Then
            Exit Sub
        End If
        Dim ticket As System.Web.Security.FormsAuthenticationTicket = Nothing
        ticket = System.Web.Security.FormsAuthentication.Decrypt(token)
        If ticket Is Nothing OrElse ticket.Expired = True Then
            Throw New HttpException(401, "Unauthorized!")
        End If
        Dim username As String = ticket.Name

        Dim paperRoot As String = WebExam.Common.Configuration.myPaperScriptPath(username)
        Dim sourceDir As String = Path.Combine(paperRoot, paper)
        Dim zipFile As String

        ' A folder that does not exist is refused here, so FastZip is never asked to zip a missing
        ' directory.
        If Not IsInsideFolder(paperRoot, sourceDir) OrElse Not Directory.Exists(sourceDir) Then
            Throw New HttpException(404, "file is not found!")
        End If

        zipFile = Path.Combine(sourceDir, "testpaper.zip")
        Dim fileName As String = "testpaper.zip"
        If Not File.Exists(zipFile) Then
            ' The random name keeps requests running at the same time from writing to the same
            ' temp file.
            Dim zippedFileName As String = Path.Combine(WebExam.Common.Configuration.myTempPath(username), Path.GetRandomFileName & ".zip")
            Dim fz As New FastZip()
            Try
                ' True makes FastZip recurse into subfolders, so nested files are included in the
                ' archive.
                fz.CreateZip(zippedFileName, sourceDir, True, Nothing)
                ' File.Move throws IOException when the destination already exists; the filtered
                ' Catch treats only that case as losing the race.
                File.Move(zippedFileName, zipFile)
            Catch ex As IOException When File.Exists(zipFile)
                ' A request at the same time moved its archive into place first; that one is sent.
            Finally
                ' This removes the temp file when the move failed. After a successful move the
                ' file is gone and File.Delete does nothing.
                File.Delete(zippedFileName)
            End Try
        End If

        Dim fi As New FileInfo(zipFile)
        ' The archive can still vanish between building and sending, for example when the paper is
        ' saved, which the 404 branch covers.
        If fi.Exists Then
            Response.Clear()
            Response.ClearHeaders()
            Response.ClearContent()
            ' With buffering off, the file is streamed as it is written instead of being held in
            ' memory first.
            Response.Buffer = False
            Response.AddHeader("Content-Type", "application/octet-stream")
            ' The name is UTF-8 encoded and then URL-encoded. The ASCII name testpaper.zip comes
            ' through unchanged.
            Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(System.Text.Encoding.UTF8.GetBytes(fileName)))
            Response.AddHeader("Content-Length", fi.Length.ToString())
            Response.ContentType = "application/octet-stream"
            Response.WriteFile(zipFile)
            Response.Flush()
        Else
            Throw New HttpException(404, "file is not found!")
        End If

    End Sub

    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            root &= Path.DirectorySeparatorChar
        End If
        Dim full As String = Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
