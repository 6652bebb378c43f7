' Declares a footer user control whose load handler is empty, so it adds nothing beyond the base
' UserControl.
Imports System.Web.UI.WebControls

Namespace Web
Public Class copyright
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
End Namespace
