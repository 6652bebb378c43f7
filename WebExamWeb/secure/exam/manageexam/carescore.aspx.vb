Imports WebExam.BLL.Exam
Imports WebExam.DAQ
Imports BelvoTia.TestPaperSystem

''' <summary>
''' 人工评分（secure/exam/manageexam/carescore.aspx?examid=&amp;userid=，考生名单的“人工评分”）：考试的管理者给一个考生的填空题与问答题答案打分，
''' 分数像阅卷页那样记入 examinee_key_t2/t4 并重算考生的成绩；保存后回到考生名单。
''' </summary>
Partial Public Class exam_manageexam_carescore
    Inherits PageBase

    Protected WithEvents L_examId, L_userId As Label
    Protected WithEvents GridView1 As GridView
    Protected WithEvents Btn_save As Button
    Protected WithEvents HL_back As HyperLink

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim examId As String = Request.QueryString("examid"), examinee As String = Request.QueryString("userid")
        Dim es As ExamSystem = ExamSystem.getExamSystem(examId)
        ' Redirect with True ends the request, so es is never Nothing past this line.
        If es Is Nothing Then Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        ' Only the exam's administrator may score. Everyone else is sent to the no-power message.
        If es.administrator <> getUserId Then Response.Redirect("~/msg.htm?jm=nopower", True)
        ' The back link is set on every request because Btn_save_Click redirects to it on
        ' postback.
        HL_back.NavigateUrl = "kslist.aspx?id=" & Server.UrlEncode(examId)
        ' Postbacks keep the grid's rows and data keys from view state, and the save handler reads
        ' them.
        If IsPostBack Then Exit Sub
        L_examId.Text = Server.HtmlEncode(examId)
        L_userId.Text = Server.HtmlEncode(examinee)
        Dim keys As DataTable = examineeKeyT2Table.getExamineeKeys(examId, examinee)
        ' The extra test column is filled below with each answer's question text for display.
        keys.Columns.Add("test")
        ' The paper is opened from the examinee's own paper file, so test ids are resolved against
        ' the paper that examinee sat.
        Dim tp As TestPaper = TestPaper.getInstanc(es.getExamPaperFile(examinee))
        For Each r As DataRow In keys.Rows
            Dim t As Test = tp.getTestById(r("testId").ToString())
            ' An answer whose test is missing from the paper is still listed, with an empty
            ' question.
            If t Is Nothing Then Continue For
            ' Answer tests use the answer text node. Every other test class is read as a fill-in
            ' test.
            Dim s As String = If(t.TestClass = TestClassEnum.answer, t.convertToAnswerTest.textNode.text, t.convertToFillTest.textNode.text)
            ' Plain-text questions are HTML-encoded. Rich text is shown as stored.
            r("test") = If(t.isPlainText, Server.HtmlEncode(s), s)
        Next
        GridView1.DataSource = keys
        GridView1.DataBind()
    End Sub

    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        If Not IsValid Then Exit Sub
        Dim examId As String = Request.QueryString("examid"), examinee As String = Request.QueryString("userid")
        For Each row As GridViewRow In GridView1.Rows
            Dim score As String = CType(row.FindControl("TB_score"), TextBox).Text
            ' A blank score box leaves that answer's score unchanged.
            If score = "" Then Continue For
            Dim k As DataKey = GridView1.DataKeys(row.RowIndex)
            ' Answers with keyType 4 are scored as decimals in the T4 table. All other key types
            ' go to the T2 table as singles, addressed by keyAddr.
            If CInt(k("keyType")) = 4 Then
                examineeKeyT4Table.upScore_checker(examId, examinee, k("testId"), CDec(score), getUserId, Nothing)
            Else
                examineeKeyT2Table.up_examineeKeyT2_score_checker(examId, examinee, k("testId"), getUserId, CSng(score), k("keyAddr"))
            End If
        Next
        ' The redirect runs after every row is saved and returns to the examinee list.
        Response.Redirect(HL_back.NavigateUrl, True)
    End Sub
End Class
