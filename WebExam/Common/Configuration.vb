Imports System.IO
Imports System.Web
Imports System.Xml

Namespace Common
    ''' <summary>
    ''' 站点的设置与文件夹：连接字符串，以及 data/ 下按用户、按考试分开的文件夹（用到时创建）。
    ''' </summary>
    Public Class Configuration
        ''' <summary>Web.config 中 connectionStrings 的 WebExam。</summary>
        Public Shared ReadOnly Property ConnectionString As String
            Get
                ' The named connection string is looked up on every access.
                Return System.Configuration.ConfigurationManager.ConnectionStrings("WebExam").ConnectionString
            End Get
        End Property

        ''' <summary>站点根目录（不在网站中运行时为程序目录），以目录分隔符结尾。</summary>
        Public Shared ReadOnly Property appRoot As String
            Get
                ' HttpContext.Current is Nothing outside a request, for example in a tool or a
                ' background thread, so the process's base directory is used instead.
                Dim root As String = If(HttpContext.Current Is Nothing, AppDomain.CurrentDomain.BaseDirectory, HttpRuntime.AppDomainAppPath)
                ' A trailing separator lets callers append file names directly: "/srv/site"
                ' becomes "/srv/site/".
                If Not root.EndsWith(Path.DirectorySeparatorChar) Then root &= Path.DirectorySeparatorChar
                Return root
            End Get
        End Property

        ''' <summary>临时文件夹 data/temp/。</summary>
        Public Shared ReadOnly Property appTemp As String
            Get
                ' Like every accessor here, this goes through folder and so makes sure the
                ' directory exists on each call.
                Return folder("temp")
            End Get
        End Property

        ''' <summary>用户的试卷文件夹：每份试卷一个子文件夹。</summary>
        Public Shared Function myPaperScriptPath(ByVal userId As String) As String
            Return folder("users", userId, "paper")
        End Function

        ''' <summary>用户的临时文件夹。</summary>
        Public Shared Function myTempPath(ByVal userId As String) As String
            Return folder("users", userId, "temp")
        End Function

        ''' <summary>用户的公共文件夹（上传的图片等），在站点之下，可经网址读取。</summary>
        Public Shared Function myPublicPath(ByVal userId As String) As String
            Return folder("users", userId, "public")
        End Function

        ''' <summary>考试的文件夹。</summary>
        Public Shared Function examPath(ByVal examId As String) As String
            Return folder("exam", examId)
        End Function

        ''' <summary>考生在一场考试中为一道上传题上传的文件夹。</summary>
        Public Shared Function getExamineeUploadPath(ByVal examId As String, ByVal userId As String, ByVal ctrlId As String) As String
            Return folder("exam", examId, "upload", userId, ctrlId)
        End Function

        ''' <summary>data/ 下的文件夹，不存在时创建；以目录分隔符结尾。</summary>
        Friend Shared Function folder(ByVal ParamArray names As String()) As String
            ' The names are joined under appRoot/data. With root "/srv/site/", folder("users",
            ' "alice", "paper") gives "/srv/site/data/users/alice/paper".
            Dim p As String = Path.Combine(appRoot, "data", Path.Combine(names))
            ' CreateDirectory also creates missing parent folders and does nothing when the folder
            ' already exists, so repeated calls are harmless.
            Directory.CreateDirectory(p)
            Return p & Path.DirectorySeparatorChar
        End Function
    End Class
End Namespace

Namespace Common.Utilities
    ''' <summary>Web.config 的 appSettings。</summary>
    Public Class Config
        Public Shared Function GetSetting(ByVal key As String) As String
            Return System.Configuration.ConfigurationManager.AppSettings(key)
        End Function

        ''' <summary>
        ''' 把 appSettings 的 key 设为 value：只改 Web.config 中的这一项（Mono 的 Configuration.Save 重写整个 Web.config，丢掉其中的其他设置）。
        ''' </summary>
        Public Shared Sub SetSetting(ByVal key As String, ByVal value As String)
            editWebConfig(Sub(doc)
                              ' Precondition: Web.config must already have an appSettings element.
                              Dim settings As XmlElement = doc.SelectSingleNode("/configuration/appSettings")
                              ' The key match is exact and case-sensitive, and the first matching
                              ' add element is the one changed.
                              Dim add As XmlElement = settings.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(a) a.GetAttribute("key") = key)
                              ' A key that is not present gets a new add element appended at the
                              ' end of appSettings.
                              If add Is Nothing Then
                                  add = settings.AppendChild(doc.CreateElement("add"))
                                  add.SetAttribute("key", key)
                              End If
                              add.SetAttribute("value", value)
                          End Sub)
        End Sub

        ''' <summary>站点的 Web.config 读入（留着空白）、由 edit 改过后写回原处（UTF-8，不加 BOM）。</summary>
        Friend Shared Sub editWebConfig(ByVal edit As Action(Of XmlDocument))
            Dim file As String = HttpContext.Current.Server.MapPath("~/Web.config")
            ' Keeping whitespace preserves the file's indentation and line breaks, so the edit
            ' changes nothing else in the layout.
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            doc.Load(file)
            edit(doc)
            ' The writer overwrites the file in place. Rewriting Web.config makes ASP.NET restart
            ' the application, which is when GetSetting sees the new value.
            Using w As New XmlTextWriter(file, New Text.UTF8Encoding(False))
                doc.Save(w)
            End Using
        End Sub
    End Class
End Namespace
