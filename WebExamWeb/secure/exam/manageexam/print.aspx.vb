Imports WebExam.BLL.Exam

''' <summary>
''' 打印考生名单（secure/exam/manageexam/print.aspx?examid=，考生名单的“打印”）：考试的标题与考生名单的各列，供考试的管理者打印。
''' </summary>
Partial Public Class exam_manageexam_print
    Inherits PageBase

    Protected WithEvents L_title, L_examId As Label
    Protected WithEvents DataGrid1 As DataGrid

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim es As ExamSystem = ExamSystem.getExamSystem(Request.QueryString("examid"))
        ' Redirect with True ends the request, so a missing or unknown examid never reaches the
        ' administrator check below.
        If es Is Nothing Then Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        ' Only the user recorded as the exam's administrator can print; anyone else gets the
        ' no-power message.
        If es.administrator <> getUserId Then Response.Redirect("~/msg.htm?jm=nopower", True)
        ' Labels render raw markup, so both values are encoded.
        L_title.Text = Server.HtmlEncode(es.title)
        L_examId.Text = Server.HtmlEncode(es.examId)
        DataGrid1.DataSource = es.ExamineeList.examinees()
        DataGrid1.DataBind()
    End Sub
End Class
