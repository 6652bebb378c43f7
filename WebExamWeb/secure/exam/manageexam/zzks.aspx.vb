' Page with no load-time work of its own beyond PageBase.
Imports WebExam.DAL
Imports WebExam.BLL


Partial Public Class zzks
    Inherits PageBase

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
