' Master page that shows client-side message boxes by writing a script into Literal1, logs errors
' raised on its content page, and titles each page with the product name. The error handler is
' attached during Init, so it covers whichever page uses this master.
Imports System.Text

Partial Public Class Page
    Inherits System.Web.UI.MasterPage

    Public Sub displayMsg(ByVal text As String, Optional ByVal icon As iconType = iconType.err, Optional ByVal gotoUrl As String = vbNullString, Optional ByVal button As buttonType = buttonType.OKonly)
        Dim sb As New Text.StringBuilder()
        sb.Append("<script>")
        ' The text is escaped before it is placed inside single quotes; a non-empty gotoUrl adds a
        ' callback that navigates there.
        sb.Append("$().ready(function() {__message('" + WebExam.UI.Utilities.ClientAPI.GetSafeJSString(text) + "'")
        If Not String.IsNullOrEmpty(gotoUrl) Then
            sb.Append(",function(){location='" + gotoUrl + "'}")
        End If
        sb.Append(")})")
        sb.Append("</script>")
        ' Only the last message set in a request is rendered, because Text is replaced.
        Me.Literal1.Text = sb.ToString()
    End Sub

    ''' <summary>
    ''' Errors raised on the page that uses this master are logged through LogSystem.WriteError.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs)
        BLL.LogSystem.WriteError()
    End Sub

    Private Sub Master_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Page_Error has no Handles clause, so this hookup during Init is what makes it run.
        AddHandler Page.Error, AddressOf Page_Error
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim t As String = mainCopy.Page.Title
        ' An empty content title gives just the product name, with no leading hyphen.
        If String.IsNullOrEmpty(t) Then
            Page.Title = Resources.globalization.productName
        Else
            Page.Title = t + "-" + Resources.globalization.productName
        End If
    End Sub

    Public Enum buttonType
        OKonly = 0
        OKcancel = 1
        ok = OKonly
        none = OKonly
    End Enum

    Public Enum iconType
        warning = 0
        info = 1
        err = 2
        alert = warning
        ''' <summary>
        ''' Every alias shares one of three values, so for example success and info compare equal.
        ''' </summary>
        inofrmation = info
        success = info
        [error] = err
        error_ = err
        errorLog = err
        fail = err
        IconError = err
    End Enum
End Class
