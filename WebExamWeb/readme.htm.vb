' Shows the version string from WebExam.Application.VersionStr in the Lblver label.
Partial Public Class about
    Inherits PageBase

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lblver.Text = WebExam.Application.VersionStr()
    End Sub

End Class
