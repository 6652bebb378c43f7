' Serves an exam system's schedule check as UTF-8 XML: the id query value is resolved through
' ExamSystem.getExamSystem, and the document returned by checkSchedule is written out whole. When
' the id is empty or matches no exam system, nothing is written.
#Region " NameSpaces   "
Imports WebExam
Imports WebExam.BLL
Imports WebExam.Common

Imports System.Xml
Imports System.Text
#End Region
Partial Public Class checkGroupXML
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim examSystemID As String = Request.QueryString("id")
        If examSystemID = "" Or examSystemID Is Nothing Then Exit Sub
        Dim examsystem As WebExam.BLL.Exam.ExamSystem
        examsystem = WebExam.BLL.Exam.ExamSystem.getExamSystem(examSystemID)
        If examsystem Is Nothing Then
            Exit Sub
        Else
            Response.ContentType = "text/xml"
            Response.Charset = "utf-8"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("utf-8")
            Response.Write(examsystem.checkSchedule().OuterXml)
            ' Ending the response here stops normal page rendering, so only the XML reaches the
            ' client.
            Response.End()
        End If
    End Sub
End Class
