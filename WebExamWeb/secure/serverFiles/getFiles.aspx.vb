Imports System.IO
Imports System.Web

Partial Public Class secure_serverFiles_getFiles
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Load runs before the postback button handlers, so hiding L_msg here still lets a handler
    ''' show it in the same response.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Me.boundData()
        End If
        Me.L_msg.Visible = False
    End Sub
    ''' <summary>
    ''' Lists the files of the folder named by the path query value, relative to the user's public
    ''' root. A value of "1" becomes empty and is treated like a missing value, so nothing is listed
    ''' and rootPath keeps its previous value.
    ''' </summary>
    Private Sub boundData()
        Dim qPath As String = Request.QueryString("path")
        If qPath = "1" Then qPath = ""
        If Not String.IsNullOrEmpty(qPath) Then
            If User.Identity.IsAuthenticated Then
                Me.Literal1.Text = Server.HtmlEncode(Server.UrlDecode(qPath))
                Dim pDir As String = WebExam.Common.Configuration.myPublicPath(User.Identity.Name)

                ' Substring(1) drops the leading character, so "\docs" becomes "docs" and
                ' Path.Combine appends it under pDir instead of treating it as a rooted path. A
                ' one-character value yields pDir itself.
                Dim dirs As String = Path.Combine(pDir, qPath.Substring(1))
                Dim di As New DirectoryInfo(dirs)
                If di.Exists AndAlso isUnder(pDir, dirs) Then
                    Dim rlpath As String = WebExam.Common.Configuration.appRoot
                    Dim pat As String = dirs.Replace(rlpath, "").Replace("\", "/")
                    If Not pat.StartsWith("/") Then pat = "/" & pat
                    If Not pat.EndsWith("/") Then pat = pat & "/"
                    Me.rootPath.Value = pat

                    Dim ff As New List(Of String)
                    Dim fs As FileInfo() = di.GetFiles()
                    For Each info As FileInfo In fs
                        ff.Add(info.Name)
                    Next
                    Me.Repeater1.DataSource = ff
                    Me.Repeater1.DataBind()
                End If
            End If
        End If
    End Sub
    Private Function isUnder(baseDir As String, target As String) As Boolean
        Try
            Dim fullBase As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim fullTarget As String = Path.GetFullPath(target).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            If String.Equals(fullTarget, fullBase, StringComparison.OrdinalIgnoreCase) Then Return True
            Return fullTarget.StartsWith(fullBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The delete handler splits tb_data on commas, so a file name containing a comma would be read
    ''' there as two names.
    ''' </summary>
    Private Function checkFileName(fileName As String) As Boolean
        If fileName.IndexOf(",") <> -1 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' tb_data holds a comma-separated list of names in the current folder. A name is deleted only
    ''' when its combined path resolves under the user's root. A failure on one name is swallowed,
    ''' so the remaining names are still processed.
    ''' </summary>
    Protected Sub deleteFilesButton_ServerClick(sender As Object, e As EventArgs) Handles deleteFilesButton.ServerClick
        Dim vlstr As String = Request.Form("tb_data")
        If String.IsNullOrEmpty(vlstr) Then Exit Sub
        Dim qPath As String = Request.QueryString("path")
        If qPath = "1" Then qPath = ""
        If Not String.IsNullOrEmpty(qPath) Then
            If User.Identity.IsAuthenticated Then

                Dim pDir As String = WebExam.Common.Configuration.myPublicPath(User.Identity.Name)
                Dim dirs As String = Path.Combine(pDir, qPath.Substring(1))
                Dim vlArray As String() = vlstr.Split(","c)

                For Each vl As String In vlArray
                    Try
                        Dim target As String = Path.Combine(dirs, vl)
                        If isUnder(pDir, target) Then
                            File.Delete(target)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            ' The listing is rebuilt only when a path was given, because every step here depends
            ' on it.
            Me.boundData()
        End If
    End Sub
    ''' <summary>
    ''' Unlike delete, tb_data is used whole as a single old name. Both the old and the new path
    ''' must resolve under the user's root. File.Move throws if the target already exists or the
    ''' source is missing, and either case shows the error message.
    ''' </summary>
    Protected Sub btn_reName_ServerClick(sender As Object, e As EventArgs) Handles btn_reName.ServerClick
        Dim vlstr As String = Request.Form("tb_data")
        If String.IsNullOrEmpty(vlstr) Then Exit Sub
        Dim nvstr As String = Request.Form("tb_newFileName")
        If String.IsNullOrEmpty(nvstr) Then Exit Sub
        If Not Me.checkFileName(nvstr) Then Exit Sub

        Dim qPath As String = Request.QueryString("path")
        If qPath = "1" Then qPath = ""
        If Not String.IsNullOrEmpty(qPath) Then
            If User.Identity.IsAuthenticated Then

                Dim pDir As String = WebExam.Common.Configuration.myPublicPath(User.Identity.Name)
                Dim dirs As String = Path.Combine(pDir, qPath.Substring(1))
                Dim opath As String = Path.Combine(dirs, vlstr)
                Try
                    Dim npath As String = Path.Combine(dirs, nvstr)
                    If isUnder(pDir, opath) AndAlso isUnder(pDir, npath) Then
                        File.Move(opath, npath)
                    End If
                Catch ex As Exception
                    Me.L_msg.Visible = True
                    Me.L_msg.Text = "改名失败！"
                End Try
            End If
            Me.boundData()
        End If

    End Sub
    ''' <summary>
    ''' The name typed in TB_upFileName wins over the client's file name. Path.GetFileName strips
    ''' any directory part that a browser sends. Commas are removed to match checkFileName.
    ''' </summary>
    Protected Sub btn_upload_Click(sender As Object, e As EventArgs) Handles btn_upload.Click
        If Not Page.IsValid Then Exit Sub
        Dim qPath As String = Request.QueryString("path")
        If qPath = "1" Then qPath = ""
        If Not String.IsNullOrEmpty(qPath) Then
            If User.Identity.IsAuthenticated Then
                Dim pDir As String = WebExam.Common.Configuration.myPublicPath(User.Identity.Name)
                Dim dirs As String = Path.Combine(pDir, qPath.Substring(1))

                Dim postedFile As HttpPostedFile = Me.FileUpload1.PostedFile
                Dim fileName As String
                If Me.TB_upFileName.Text = "" Then
                    fileName = Path.GetFileName(postedFile.FileName)
                Else
                    fileName = Me.TB_upFileName.Text
                End If
                fileName = fileName.Replace(",", "")
                Dim ofile As String = Path.Combine(dirs, fileName)
                If isUnder(pDir, ofile) Then
                    ' An existing file is never overwritten. The upload is skipped and a message
                    ' is shown instead.
                    If File.Exists(ofile) Then
                        Me.L_msg.Visible = True
                        Me.L_msg.Text = "存在同名文件，未上传！"
                    Else
                        postedFile.SaveAs(ofile)
                    End If
                End If
                Me.boundData()
            End If
        End If
    End Sub
End Class
