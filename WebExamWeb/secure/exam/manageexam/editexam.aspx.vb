' Lets a user edit an existing exam's schedule and options, with the exam chosen by the "ei" query
' value. On the first request Page_Load loads the Exam.ExamSystem and copies its times, length,
' flags and enum settings into the form controls. BtnSave_Click reads those controls back, checks
' the dates and length, maps the radio buttons to enum values, reloads the exam and passes
' everything to UpdateExamInfo. It reports errors through WebMsg1, or on success emits a script
' call.
Imports WebExam.BLL
Imports WebExam.DAL
Imports WebExam.WebControls

Partial Public Class editexam

    Inherits PageBase

    Private Sub Page_Load(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles Me.Load
        ' These headers tell browsers and proxies not to cache the page, so each visit shows the
        ' exam's current values.
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")
        ' The form is filled only on the first request. On a postback the controls keep the user's
        ' edits, which BtnSave_Click then reads.
        If Not Page.IsPostBack Then
            Dim eid As String
            eid = Server.UrlDecode(Request.QueryString("ei"))
            L_examid.Text = Server.HtmlEncode(eid)
            ' A missing id or unknown exam leaves every control at its default.
            If eid = "" Then Exit Sub
            Dim ex As Exam.ExamSystem = Exam.ExamSystem.getExamSystem(eid)
            If ex Is Nothing Then
                Exit Sub
            End If
            Dim tdt As DateTime
            tdt = ex.startTime
            TB_start.Text = tdt.ToShortDateString
            ' The hour and minute become list values, so the dropdowns need items such as "9" and
            ' "5" rather than "09" and "05". Setting a value that is not in the list raises an
            ' error.
            DDL_hour1.SelectedValue = tdt.Hour
            DDL_minute1.SelectedValue = tdt.Minute
            tdt = ex.endTime
            TB_end.Text = tdt.ToShortDateString
            DDL_hour2.SelectedValue = tdt.Hour
            DDL_minute2.SelectedValue = tdt.Minute
            TextBoxkssj.Text = ex.timeLen.ToString
            If ex.freeEnter Then
                webEnter.Checked = True
            Else
                webEnter.Checked = False
            End If
            ' An enum value outside these cases leaves all three boxes unchecked. On save, that
            ' state is read back as RanForPages.
            Select Case ex.testRandOrder
                Case ExamTable.examData.testRandOrder.keepOrder
                    CB_ran0.Checked = True
                Case ExamTable.examData.testRandOrder.randOrder
                    CB_ran1.Checked = True
                Case ExamTable.examData.testRandOrder.RanForPages
                    CB_ran2.Checked = True
            End Select
            ' If none of these is checked, saving reads the setting back as dontpublic.
            Select Case ex.displayScore
                Case ExamTable.examData.ScorePublicDegree.publicAll
                    scoreList2.Checked = True
                Case ExamTable.examData.ScorePublicDegree.dontPublicAnswer
                    scoreList1.Checked = True
                Case ExamTable.examData.ScorePublicDegree.dontpublic
                    scoreList0.Checked = True
            End Select
            If ex.testsInOnePage Then
                R_page.Checked = True
            Else
                R_nopage.Checked = True
            End If
            DDL_el.SelectedValue = ex.enterLimitation
            CB_lockPage.Checked = ex.lockedPaper
            If ex.useLevelForResult Then
                RB_level.Checked = True
            Else
                RB_score.Checked = True
            End If
        End If
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim eid As String
        eid = Request.QueryString("ei")
        If eid = "" Then
            WebMsg1.displayMsg(Resources.globalization.dataerror, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End If
        Dim ex As Exam.ExamSystem
        Dim t1 As DateTime
        Dim t2 As DateTime
        Try
            ' The text is converted to DateTime by the implicit String-to-Date conversion. For
            ' example, hour 9 and minute 5 give "<date> 9:5", read as 09:05. Unparsable text
            ' throws InvalidCastException.
            t1 = TB_start.Text & " " & DDL_hour1.SelectedValue & ":" & DDL_minute1.SelectedValue
            t2 = TB_end.Text & " " & DDL_hour2.SelectedValue & ":" & DDL_minute2.SelectedValue
        Catch ex1 As InvalidCastException
            WebMsg1.displayMsg(Resources.globalization.dateerror, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End Try
        Dim timelen As Integer
        Try
            timelen = CType(TextBoxkssj.Text, Integer)
        Catch ex1 As InvalidCastException
            WebMsg1.displayMsg(Resources.globalization.errortimelen, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End Try
        If timelen <= 0 Then
            WebMsg1.displayMsg(Resources.globalization.errortimelen, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End If
        ' The window must hold the whole exam length. For example, with start 9:00 and end 10:00,
        ' a length of 90 gives 10:30 and is rejected, while 60 gives exactly 10:00 and passes.
        If DateAdd(DateInterval.Minute, timelen, t1) > t2 Then
            WebMsg1.displayMsg(Resources.globalization.errortimelen, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End If
        Dim printscore As ExamTable.examData.ScorePublicDegree
        ' The first checked button wins, and the last option is the fallback when none is checked.
        If scoreList2.Checked Then
            printscore = ExamTable.examData.ScorePublicDegree.publicAll
        ElseIf scoreList1.Checked Then
            printscore = ExamTable.examData.ScorePublicDegree.dontPublicAnswer
        Else
            printscore = ExamTable.examData.ScorePublicDegree.dontpublic
        End If
        Dim testOrder As ExamTable.examData.testRandOrder
        If CB_ran0.Checked Then
            testOrder = ExamTable.examData.testRandOrder.keepOrder
        ElseIf CB_ran1.Checked Then
            testOrder = ExamTable.examData.testRandOrder.randOrder
        Else
            testOrder = ExamTable.examData.testRandOrder.RanForPages
        End If
        ' The exam is fetched again because objects from Page_Load do not survive across requests.
        ' It may also have been removed since then.
        ex = Exam.ExamSystem.getExamSystem(eid)
        If ex Is Nothing Then
            WebMsg1.displayMsg(Resources.globalization.examNotExist, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        End If
        Dim errormsg As String = Nothing
        ' The current user's id is passed along. On a False result, the errormsg text from the
        ' call is shown.
        If Not ex.UpdateExamInfo(Me.getUserId, printscore, testOrder, t1, t2, timelen, _
               webEnter.Checked, R_page.Checked, CB_lockPage.Checked, DDL_el.SelectedValue, RB_level.Checked, errormsg) Then
            WebMsg1.displayMsg(errormsg, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.cancel)
            Exit Sub
        Else
            ' This script block runs the client function saveSuccess when the response renders.
            alertSuccess.Text = "<script language=javascript>saveSuccess()</script>"
        End If
    End Sub

End Class
