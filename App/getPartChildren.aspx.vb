Partial Public Class department_manage_getPartChildren
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim id As String = Request.QueryString("id")
        ' A missing or empty id leaves the response empty; otherwise the id goes through CLng and
        ' the cached file is streamed.
        If Not String.IsNullOrEmpty(id) Then
            Response.WriteFile(WebExam.BLL.DepartmentSystem.xmlForTreeMenuCache(CLng(id)))
        Else

        End If
    End Sub
End Class
