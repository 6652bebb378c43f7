' Returns an exam system's group assignment as XML. The id query value is resolved with
' ExamSystem.getExamSystem, and the document from overGroupAssignToTestXML is written as text/xml.
' Nothing is sent when the id is empty or unknown.
#Region " NameSpaces   "
Imports WebExam
Imports WebExam.BLL
Imports WebExam.Common

Imports System.Xml
#End Region
Partial Class groupassign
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
            Dim groupassign As XmlDocument
            groupassign = examsystem.overGroupAssignToTestXML()
            Dim xml As String = groupassign.OuterXml
            Response.ContentType = "text/xml"
            Response.Charset = "utf-8"
            Response.Write(xml)
            ' Ending here keeps the page's own markup out of the XML output.
            Response.End()
        End If
    End Sub
End Class
