' Streams the signed-in user's catalog file, located by MyCatalog.getCatalogFile, into the
' response; for an anonymous request this code writes nothing.
Imports WebExam.BLL

Public Class cms_admin_myCatalog
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim userName As String = Me.User.Identity.Name
        If String.IsNullOrEmpty(userName) = False Then
            Response.WriteFile(MyCatalog.getCatalogFile(userName))
        Else
            Return
        End If


    End Sub
End Class
