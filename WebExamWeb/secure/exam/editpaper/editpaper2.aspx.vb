Imports WebExam.UI


Partial Class exam_editpaper_editpaper2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then

        End If
    End Sub
    ''' <summary>
    ''' Builds the paper text from the "id", "theme" and "test" query values, and returns Nothing
    ''' when the id is not a number, no paper is found, or openFor returns Nothing for the signed-in
    ''' user.
    ''' </summary>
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

            Dim p As WebExam.BLL.PaperSystem = WebExam.BLL.PaperSystem.getInstance(paperId)
            ' The If operator evaluates only the chosen branch, so openFor runs only when
            ' getInstance found a paper.
            Dim paper = If(p Is Nothing, Nothing, p.openFor(User.Identity.Name, Nothing))
            If paper Is Nothing Then Return Nothing
            ' The theme and test values go to textOf as they arrive, and either may be Nothing.
            Return Utilities.ClientAPI.GetSafeJSString(WebExam.BLL.PaperSystem.textOf(paper, Request.QueryString("theme"), Request.QueryString("test")).text)
        End If
    End Function
End Class
