' Lists every file under the current user's temporary folder, including subfolders, as sorted
' relative paths in a repeater, and builds the folder's site URL for the page to put in front of
' them.
Imports System.IO

''' <summary>
''' 我的临时文件（secure/multimedia/mytempfile.aspx，上传压缩包后转到这里）：临时文件夹 data/temp/用户/ 中现有的文件，
''' 各自链接到站点上的网址。
''' </summary>
Partial Public Class secure_multimedia_mytempfile
    Inherits PageBase

    Protected WithEvents Repeater1 As Repeater

    ''' <summary>临时文件夹的网址，以 / 结尾。</summary>
    Protected folderUrl As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dir As New DirectoryInfo(Common.Configuration.appTemp & getUserId)
        folderUrl = "/" & dir.FullName.Substring(Common.Configuration.appRoot.Length).Replace("\", "/") & "/"
        If dir.Exists Then
            ' Dropping the folder path and one separator leaves paths relative to the folder. If
            ' the folder does not exist, nothing is bound.
            Repeater1.DataSource = dir.GetFiles("*", SearchOption.AllDirectories).Select(Function(f) f.FullName.Substring(dir.FullName.Length + 1).Replace("\", "/")).OrderBy(Function(f) f)
            Repeater1.DataBind()
        End If
    End Sub
End Class
