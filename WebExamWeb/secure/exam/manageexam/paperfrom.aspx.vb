' Points the master page's subCSS link at this page's stylesheet on every request, postbacks
' included.
Imports System.Web.UI.HtmlControls
Partial Class exam_manageexam_paperfrom
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim subCSS As HtmlLink = CType(Master.FindControl("subCSS"), HtmlLink)
        subCSS.Href = "~/secure/exam/manageexam/style/paperfrom.css"
    End Sub
End Class
