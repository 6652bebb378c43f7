Imports System.Web.UI.WebControls

Namespace UI.Utilities
    ''' <summary>
    ''' 客户端脚本的帮助方法。
    ''' </summary>
    Public Class ClientAPI
        ''' <summary>把文本转成可以放在脚本单引号或双引号字符串中的形式。</summary>
        Public Shared Function GetSafeJSString(ByVal text As String) As String
            ' Null and empty input both give an empty string.
            If String.IsNullOrEmpty(text) Then Return ""
            ' Backslash is escaped first, so the backslashes added for quotes and line breaks are
            ' not doubled again. "</" becomes "<\/" so the text cannot end an enclosing script
            ' element. For example, It's becomes It\'s.
            Return text.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("</", "<\/")
        End Function

        ''' <summary>按下按钮时先请用户确认 text，取消则不提交。</summary>
        Public Shared Sub AddButtonConfirm(ByVal button As WebControl, ByVal text As String)
            button.Attributes("onclick") = "return confirm('" & GetSafeJSString(text) & "');"
        End Sub
    End Class
End Namespace
