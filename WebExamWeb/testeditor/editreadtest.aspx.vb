' Sets up the reading-test editor page by sending no-cache headers and reading subjectid and
' testid from the query string. When testid is zero or less, a script block sets `_para[0]` to the
' parent window's second frame. A positive testid adds nothing more.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.SessionState
Imports System.Text

Partial Class testeditor_editreadtest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        Dim subject As String = Request.QueryString("subjectid")
        ' A missing or empty subjectid ends the load before testid is read.
        If Len(subject) = 0 Then
            Exit Sub
        End If

        Dim subjectId As Int64 = subject
        Dim testId As Int64 = Request.QueryString("testid")
        If testId <= 0 Then
            ' The "test" key check keeps this block from being registered twice on one page.
            If Not ClientScript.IsClientScriptBlockRegistered("test") Then
                Dim strScript As New StringBuilder
                strScript.Append("_para=new Array();_para[0]=parent.window.frames[1];")

                ClientScript.RegisterClientScriptBlock(Page.GetType(), "test", strScript.ToString(), True)
            End If
            Exit Sub
        End If
    End Sub
End Class
