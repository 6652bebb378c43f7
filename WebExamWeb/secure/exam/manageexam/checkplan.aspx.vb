' Shows an exam system's examinee count and submitted-paper count and lets the user toggle its
' check task. Page_Load fills the labels on first load only. endcheck_Click reads the current
' endCheckTask flag, saves the opposite value through updateCheckTask with the user id, and
' relabels the button.
#Region " NameSpaces   "
Imports WebExam
Imports WebExam.BLL


#End Region
Partial Class checkplan
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The button posts back to this same URL, so the id query value is still present when
        ' endcheck_Click runs.
        endcheck.PostBackUrl = Request.RawUrl
        If Not Page.IsPostBack Then
            Dim examSystemID As String = Request.QueryString("id")
            If examSystemID Is Nothing Or examSystemID = "" Then Exit Sub
            Dim examsystem As BLL.Exam.ExamSystem = BLL.Exam.ExamSystem.getExamSystem(examSystemID)
            If examsystem IsNot Nothing Then
                lbtotal.Text = BLL.Exam.ExamineeListSystem.examineeCount(examSystemID).ToString
                ' The label names what the next click will do: when endCheckTask is True, the
                ' button offers to start checking again.
                If examsystem.endCheckTask = True Then
                    endcheck.Text = GetGlobalResourceObject("globalization", "startCheck")
                Else
                    endcheck.Text = GetGlobalResourceObject("globalization", "endCheck")
                End If
                lblpaper.Text = BLL.Exam.ExamineeListSystem.submitCount(examSystemID).ToString
            End If
        End If

    End Sub

    Private Sub endcheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles endcheck.Click
        Dim examSystemID As String = Request.QueryString("id")
        If examSystemID Is Nothing Or examSystemID = "" Then Exit Sub
        Dim examsystem As BLL.Exam.ExamSystem = BLL.Exam.ExamSystem.getExamSystem(examSystemID)
        If examsystem IsNot Nothing Then
            ' The button text is set from the value just saved, so it stays in step with the
            ' stored flag without reloading the exam system.
            If examsystem.endCheckTask = False Then
                examsystem.updateCheckTask(getUserId, True)
                endcheck.Text = Resources.globalization.startCheck
            Else
                examsystem.updateCheckTask(getUserId, False)
                endcheck.Text = Resources.globalization.endCheck
            End If
        End If
    End Sub

End Class
