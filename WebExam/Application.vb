' Returns the program version as text, taken from the assembly that holds this class.
Imports System.Reflection

''' <summary>程序信息：版本号取自 WebExam 程序集的版本（项目文件的 Version）。</summary>
Public Class Application
    Public Shared Function VersionStr() As String
        Return GetType(Application).Assembly.GetName().Version.ToString(3)
    End Function
End Class
