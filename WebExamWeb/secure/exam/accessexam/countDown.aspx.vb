Imports WebExam.DAL

Imports WebExam.bll.Exam
Imports System.Xml
Imports WebExam.common

Partial Public Class countDown
    Inherits WebExam.Web.PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Returns XML whose ServerTime is the server's current Now().Ticks and whose EndTime is the
    ''' examinee's finishTimeTicks, so both values come from the server side.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        Dim examid As String = Request.QueryString("ei")
        Dim userid As String = Request.QueryString("ui")
        ' If ei or ui is missing, the request ends with an empty body and no error status.
        If examid Is Nothing Or userid Is Nothing Then Exit Sub
        ' EndTime stays 0 when the exam exists but has no matching examinee, giving
        ' <EndTime>0</EndTime>.
        Dim finishtime As Long = 0
        Dim exam As ExamSystem = ExamSystem.getExamSystem(examid)
        If exam Is Nothing Then Exit Sub
        Dim examinee As ExamineeSystem = exam.ExamineeSystem(userid)
        If examinee IsNot Nothing Then

            finishtime = examinee.finishTimeTicks
        End If


        Dim time As New XmlDocument
        ' Both values are numeric strings, so the markup built by concatenation always parses.
        time.LoadXml("<Time><ServerTime>" + Now().Ticks.ToString + "</ServerTime><EndTime>" + finishtime.ToString + "</EndTime></Time>")
        Response.ContentType = "text/xml"
        Response.Charset = "utf-8"
        Response.Write(time.OuterXml)
        Response.End()
    End Sub

End Class
