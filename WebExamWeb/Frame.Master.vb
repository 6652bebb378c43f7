' Master page that shows a client-side message box by writing a script into Literal1, and adds the
' product name to each page's title on load.
Imports System.Text

Partial Public Class Frame
    Inherits System.Web.UI.MasterPage

    Public Sub displayMsg(ByVal text As String, Optional ByVal icon As iconType = iconType.err, Optional ByVal gotoUrl As String = vbNullString, Optional ByVal button As buttonType = buttonType.OKonly)
        Dim sb As New Text.StringBuilder()
        sb.Append("<script>")
        ' The text is escaped with GetSafeJSString before it goes inside single quotes as the
        ' first argument to __message.
        sb.Append("$().ready(function() {__message('" + WebExam.UI.Utilities.ClientAPI.GetSafeJSString(text) + "'")
        If Not String.IsNullOrEmpty(gotoUrl) Then
            ' When a URL is given, __message gets a second argument: a function that sends the
            ' browser to that URL.
            sb.Append(",function(){location='" + gotoUrl + "'}")
        End If
        sb.Append(")})")
        sb.Append("</script>")
        ' Text is replaced rather than appended, so only the last message set during a request is
        ' rendered.
        Me.Literal1.Text = sb.ToString()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An empty content title still gives a leading hyphen, for example "-" followed by the
        ' product name.
        Page.Title = Me.ContentPlaceHolder1.Page.Title + "-" + Resources.globalization.productName
    End Sub


    Public Enum buttonType
        OKonly = 0
        OKcancel = 1
        ''' <summary>
        ''' Aliases share their underlying value, so ok and none cannot be told apart from OKonly.
        ''' </summary>
        ok = OKonly
        none = OKonly
    End Enum

    Public Enum iconType
        warning = 0
        info = 1
        err = 2
        alert = warning
        ok = info
        [error] = err
        errorLog = err
    End Enum
End Class
