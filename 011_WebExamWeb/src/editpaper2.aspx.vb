Imports WebExam.UI


Partial Class exam_editpaper_editpaper2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then

        End If
    End Sub
    Function getText() As String
        Dim id = Request.QueryString("id")
        Dim paperId As Long = -1
        Try
            paperId = CLng(id)
        Catch ex As Exception

        End Try
        ' -1 also marks a failed conversion, so a non-numeric id and a literal -1 both return
        ' Nothing.
        If paperId = -1 Then
            Return Nothing
        Else

            Return Utilities.ClientAPI.GetSafeJSString("")
        End If
    End Function
End Class
