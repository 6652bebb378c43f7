Imports System.Security.Principal
Imports WebExam.BLL.Exam
Imports WebExam.DAQ
Partial Public Class getPublicKey
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The query names are crossed: "ei" is read as the user id and "ek" as the exam id.
        Dim userId As String = Request.QueryString("ei")
        Dim examId As String = Request.QueryString("ek")
        If (Len(userId) > 0) AndAlso (Len(examId) > 0) Then
            Dim filename As String = ExamineeSystem.getStaticExamineeKeyFile(userId, examId)
            ' The XML file is streamed only when a key file path comes back. Otherwise the
            ' response stays empty.
            If Len(filename) > 0 Then
                Response.ContentType = "text/xml"
                Response.WriteFile(filename)
            End If
        End If
    End Sub

End Class
