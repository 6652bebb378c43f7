' Builds an HTML message box with an icon, text and one button, and writes it out only if
' displayMsg ran before rendering. displayMsg appends markup to the shared StringBuilder and sets
' the display flag. Render then writes the buffered markup. Each call before Render appends
' another box to the same buffer, all using the element id webMsgFloor.
Imports System.Web.UI
Imports System.Text

Namespace WebControls
Public Class WebMsg
    Inherits System.Web.UI.UserControl

#Region "Declarations"
    Private pDisplay As Boolean = False
    Private pHTML As New System.Text.StringBuilder

    ''' <summary>
    ''' The aliases share values, so ok equals OKonly and cancel equals OKcancel.
    ''' </summary>
    Public Enum buttonType
        OKonly
        OKcancel
        ok = OKonly
        cancel = OKcancel
    End Enum

    ''' <summary>
    ''' Every alias maps onto one of three values, so the Select Case in displayMsg matches any
    ''' member passed in.
    ''' </summary>
    Public Enum iconType
        warning
        info
        err
        information = info
        [error] = err
        _error = err
        critical = err
    End Enum
#End Region

#Region "Method"
    Public Sub displayMsg(ByVal text As String, Optional ByVal icon As iconType = iconType.err _
            , Optional ByVal gotoUrl As String = Nothing _
            , Optional ByVal button As buttonType = buttonType.OKonly)

        pDisplay = True

        pHTML.Append("<div id=""webMsgFloor"">")
        pHTML.Append("<div class=""front"">")
        pHTML.Append("<div style=""line-height: 250%;font-size:12pt;text-align:left"">")

        ' ApplicationPath is "/" at the site root or "/app" in a virtual directory. The trailing
        ' slash is added so that appending "images" gives "/images" or "/app/images".
        Dim appPath As String = Me.Context.Request.ApplicationPath
        If Not (appPath.EndsWith("/")) Then
            appPath &= "/"
        End If

        Select Case icon
            Case iconType.warning
                pHTML.Append(String.Format("<img border=""0"" src=""{0}/yellow-warning.gif"" style=""padding-right: 10px;"" />", appPath & "images"))
            Case iconType.info
                pHTML.Append(String.Format("<img border=""0"" src=""{0}/green-ok.gif"" style=""padding-right: 10px;"" />", appPath & "images"))
            Case iconType.err
                pHTML.Append(String.Format("<img border=""0"" src=""{0}/red-error.gif"" style=""padding-right: 10px;"" />", appPath & "images"))
        End Select
        pHTML.Append(text)
        pHTML.Append("</div>")

        pHTML.Append("<div style=""position:absolute; width: 100%; bottom: 20px;left:0px; text-align :center;"">")
        ' Len returns 0 for Nothing as well as for an empty string. Either gives a button that
        ' hides the box. Any other value gives a button that navigates to gotoUrl.
        If Len(gotoUrl) = 0 Then
            pHTML.Append("<input type =""button"" value =""" & Resources.globalization.ok & """ style=""width:80px;height:30px;font-size:13pt"" onclick=""javascript:document.getElementById('webMsgFloor').style.display='none';"" />")
        Else
            pHTML.Append("<input type =""button"" value =""" & Resources.globalization.ok & """ style=""width:80px;height:30px;font-size:13pt"" onclick=""javascript:self.location='" & gotoUrl & "';"" />")
        End If
        pHTML.Append("</div>")

        pHTML.Append("</div>")
        pHTML.Append("</div>")
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="Execution")> _
    Protected Overrides Sub Render(ByVal output As System.Web.UI.HtmlTextWriter)
        ' Without an earlier displayMsg call the control renders nothing at all.
        If pDisplay Then
            output.Write(pHTML.ToString)
        End If
    End Sub

#End Region

End Class
End Namespace
