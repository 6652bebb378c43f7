Imports System.IO
Imports System.Web

Partial Public Class secure_multimedia_uploadzip
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Unpacks the uploaded zip archive into a temp folder named after the user id, then sends the
    ''' user to mytempfile.aspx.
    ''' </summary>
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim file As HttpPostedFile = Fpath.PostedFile

        Dim tstream As Stream = file.InputStream

        Dim zip As New ICSharpCode.SharpZipLib.Zip.myUnZipClass
        Dim dir As String = Common.Configuration.appTemp & getUserId & "\"
        Dim di As New DirectoryInfo(dir)
        If di.Exists Then
            ' The recursive delete and re-create leave the folder holding only this archive's
            ' contents, with nothing left from an earlier upload.
            di.Delete(True)
        End If
        di.Create()
        zip.UnZip(tstream, dir)

        Response.Redirect("mytempfile.aspx")
    End Sub
End Class
