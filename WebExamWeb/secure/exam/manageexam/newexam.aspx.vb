' Schedules a new exam from a paper whose id arrives in the query string, and offers a shared web
' method that checks a proposed exam id before submission. The button handler reads the form,
' validates dates and duration, and redirects to a message page on any bad input. It then folds
' the option controls into enum values and hands everything to addExam. addExam resolves the
' current user's role, creates the exam, and either redirects onward or shows the returned
' message.
Imports System.Web.Services
Imports WebExam.DAL.ExamTable.examData
Imports WebExam.BLL.Exam
Imports WebExam.BLL.User

Public Class ExamSchedulePage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState


#Region "checkExamId"


    <WebMethod()> _
    Public Shared Function CheckExamId(ByVal examId As String) As String

        ' The id is trimmed before checking, so surrounding spaces never make an id count as new.
        examId = Trim(examId)
        If ExamSystem.IsValidExamId(examId) Then

            Dim es As ExamSystem
            es = ExamSystem.getExamSystem(examId)
            If Not es Is Nothing Then

                Return "0<img src='../../../images/check_error.gif'/>" & String.Format(Resources.globalization.examIdIsExist, examId)
            Else
                Return "1<img src='../../../images/check_right.gif'/>"
            End If
        Else
            Return "0<img src='../../../images/check_error.gif'/>" & Resources.globalization.invalidExamId
        End If

    End Function

#End Region

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        '获取试卷Id
        'paperid
        Dim paperid As Long = -1
        Try
            ' A missing or non-numeric paperid throws here and is swallowed, so paperid stays -1.
            paperid = CType(Request.QueryString("paperid"), Long)
        Catch ex As Exception

        End Try

        If Page.IsValid Then


            Dim examid As String = Trim(TextBoxid.Text)

            If examid = "" Then

                Response.Redirect("~/msg.htm?jm=notenterexamid", True)
                Return
            End If

            Dim starttime As Date
            Dim endtime As Date
            Dim timelen As Integer

            Try

                ' Each time is built as the date text, a space, then hour:minute from the
                ' dropdowns; only InvalidCastException is caught, so other conversion failures
                ' propagate.
                starttime = CType(TB_start.Text & " " & DDL_hour1.SelectedValue & ":" & DDL_minute1.SelectedValue, Date)
                endtime = CType(TB_end.Text & " " & DDL_hour2.SelectedValue & ":" & DDL_minute2.SelectedValue, Date)

            Catch ex As InvalidCastException

                ' Redirect with True ends the response, and Return keeps the method from
                ' continuing regardless.
                Response.Redirect("~/msg.htm?jm=errordateform", True)

                Return
            End Try


            Try
                timelen = CType(TextBoxkssj.Text, Integer)
            Catch ex As InvalidCastException
                Response.Redirect("~/msg.htm?jm=timelengtherror", True)
                Return
            End Try

            If timelen <= 0 Then
                Response.Redirect("~/msg.htm?jm=timelengtherror", True)
                Return
            End If

            ' The exam must fit inside the window, e.g. start 9:00 plus 90 minutes is 10:30, past
            ' an end of 10:00, so it is rejected; ending exactly at the end time passes.
            If DateAdd(DateInterval.Minute, timelen, starttime) > endtime Then
                Response.Redirect("~/msg.htm?jm=examtimeerror", True)
                Return
            End If

            Dim score_pub_mode As ScorePublicDegree = ScorePublicDegree.dontpublic

            ' scoreList2 wins if both are checked; with neither checked, scores stay unpublished.
            If Me.scoreList2.Checked Then
                score_pub_mode = ScorePublicDegree.publicAll
            ElseIf Me.scoreList1.Checked Then
                score_pub_mode = ScorePublicDegree.dontPublicAnswer
            End If

            Dim testrand As testRandOrder = testRandOrder.keepOrder


            If Me.CB_ran1.Checked Then
                testrand = testRandOrder.randOrder
            End If

            ' This check runs after CB_ran1, so RanForPages overrides randOrder when both boxes
            ' are checked.
            If Me.CB_ran2.Checked Then
                testrand = testRandOrder.RanForPages
            End If


            Me.addExam(examid, _
                       paperid, _
                       starttime, _
                       endtime, _
                       timelen, _
                       score_pub_mode, _
                       Me.R_page.Checked, _
                       Me.CB_lockPage.Checked, _
                       testrand, _
                       CInt(Me.DDL_el.SelectedValue), _
                       Me.RB_level.Checked)

        End If
    End Sub

#Region "Add exam"


    Private Sub addExam( _
    ByVal examid As String, _
    ByVal paperId As Long, _
    ByVal startTime As Date, _
    ByVal endTime As Date, _
    ByVal timeLen As Integer, _
    ByVal displayMode As ScorePublicDegree, _
    ByVal allTestInPage As Boolean, _
    ByVal lockPage As Boolean, _
    ByVal ran_order_level As testRandOrder, _
    ByVal enterLimitation As Integer, _
    ByVal useLevelForResult As Boolean)

        Dim userId As String = Me.getUserId

        Dim msg As String = Nothing

        Dim ur As UserRoleSystem = UserRoleSystem.getInstance(userId)

        ' With no role found, the method returns without a message or redirect.
        If ur Is Nothing Then
            '不太可能出现
            Exit Sub
        End If

        If ExamSystem.addExamUsedMyPaper(ur, examid, timeLen, _
                                         ran_order_level, _
                                         startTime, _
                                         endTime, _
                                         paperId, _
                                         displayMode, _
                                         allTestInPage, _
                                         lockPage, enterLimitation, useLevelForResult, msg) Then

            ' Level-based results go to the grading setup first; otherwise to the candidate list.
            ' The exam id is URL-encoded in both cases.
            If useLevelForResult Then
                Response.Redirect("grade.aspx?from=newexam&id=" & Server.UrlEncode(examid))
            Else
                Response.Redirect("kslist.aspx?id=" & Server.UrlEncode(examid))
            End If

        Else
            ' msg is passed into the create call and is what gets shown when creation fails.
            Me.Master.displayMsg(msg, Global.WebExam.Web.Page.iconType.error_, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If


    End Sub

#End Region



End Class
