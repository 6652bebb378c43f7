' Fills an exam-settings form with the stored values of one exam when the page is first requested.
' The exam id comes from the "ei" query string and is passed to ExamSystem.getExamSystem. Its
' start and end times, duration, entry rules, question order, score visibility, paging and grading
' mode are then copied into the matching controls. The response is also marked as non-cacheable.
Partial Class secure_exam_examInfo
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Response.Buffer = True
        ' The expiry is set a day in the past so the browser treats any cached copy as stale at
        ' once.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        ' Postbacks are skipped so the values the user has posted are not overwritten by the
        ' stored ones.
        If Not Page.IsPostBack Then
            Dim examId As String = Server.UrlDecode(Request.QueryString("ei"))
            ' A missing or blank id leaves every control at its design-time default.
            If examId = "" Then
                Return
            End If

            Dim si As WebExam.BLL.Exam.ExamSystem = WebExam.BLL.Exam.ExamSystem.getExamSystem(examId)
            If Not si Is Nothing Then
                Dim objDateTime As DateTime = si.startTime
                TB_start.Text = objDateTime.ToShortDateString()
                ' The integer is converted to a string and must match an item value; for 9:05 the
                ' lookups are "9" and "5", and a value with no matching item throws.
                DDL_hour1.SelectedValue = objDateTime.Hour
                DDL_minute1.SelectedValue = objDateTime.Minute

                Dim endObjDateTime As DateTime = si.endTime
                TB_end.Text = endObjDateTime.ToShortDateString()
                DDL_hour2.SelectedValue = endObjDateTime.Hour
                DDL_minute2.SelectedValue = endObjDateTime.Minute
                TextBoxkssj.Text = si.timeLen.ToString()
                If (si.freeEnter) Then
                    webEnter.Checked = True
                Else
                    webEnter.Checked = False
                End If

                ' If the value matches none of the cases, no option is checked.
                Select Case (si.testRandOrder)
                    Case WebExam.DAL.ExamTable.examData.testRandOrder.NO
                        CB_ran0.Checked = True
                    Case WebExam.DAL.ExamTable.examData.testRandOrder.ONTOPBYORDER
                        CB_ran1.Checked = True
                    Case WebExam.DAL.ExamTable.examData.testRandOrder.NORMALRANDOM
                        CB_ran2.Checked = True
                End Select

                Select Case (si.displayScore)
                    Case WebExam.DAL.ExamTable.examData.ScorePublicDegree.publicAll
                        scoreList2.Checked = True
                    Case WebExam.DAL.ExamTable.examData.ScorePublicDegree.dontPublicAnswer
                        scoreList1.Checked = True
                    Case WebExam.DAL.ExamTable.examData.ScorePublicDegree.dontpublic
                        scoreList0.Checked = True
                End Select

                If (si.testsInOnePage) Then
                    R_page.Checked = True
                Else
                    R_nopage.Checked = True
                End If

                DDL_el.SelectedValue = si.enterLimitation
                CB_lockPage.Checked = si.lockedPaper

                If (si.useLevelForResult) Then
                    RB_level.Checked = True
                Else
                    RB_score.Checked = True
                End If

            End If
        End If
    End Sub
End Class
