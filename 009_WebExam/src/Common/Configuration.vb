Imports System.IO
Imports System.Web

Namespace Common
    ''' <summary>
    ''' 站点的设置与文件夹：连接字符串，以及 data/ 下按用户、按考试分开的文件夹（用到时创建）。
    ''' </summary>
    Public Class Configuration
        ''' <summary>Web.config 中 connectionStrings 的 WebExam。</summary>
        Public Shared ReadOnly Property ConnectionString As String
            Get
                Return System.Configuration.ConfigurationManager.ConnectionStrings("WebExam").ConnectionString
            End Get
        End Property

        ''' <summary>站点根目录（不在网站中运行时为程序目录），以目录分隔符结尾。</summary>
        Public Shared ReadOnly Property appRoot As String
            Get
                Dim root As String = If(HttpContext.Current Is Nothing, AppDomain.CurrentDomain.BaseDirectory, HttpRuntime.AppDomainAppPath)
                If Not root.EndsWith(Path.DirectorySeparatorChar) Then root &= Path.DirectorySeparatorChar
                Return root
            End Get
        End Property

        ''' <summary>临时文件夹 data/temp/。</summary>
        Public Shared ReadOnly Property appTemp As String
            Get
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
            Dim p As String = Path.Combine(appRoot, "data", Path.Combine(names))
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
    End Class
End Namespace
