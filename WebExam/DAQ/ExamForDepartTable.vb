Imports WebExam.DAL

Namespace DAQ
    ''' <summary>考生可自行报名（freeEnter）的考试。</summary>
    Public Class ExamForDepartTable
        ''' <summary>可自行报名、尚未结束的考试（编号、标题、时间）。</summary>
        Public Shared Function freeEnterExams() As DataTable
            ' An exam that has already started still appears as long as its endTime is in the
            ' future.
            Return Db.Table("SELECT examId, title, startTime, endTime, timeLen FROM exam WHERE freeEnter=1 AND endTime>NOW() ORDER BY startTime")
        End Function

        ''' <summary>
        ''' 部门 departId（上级部门为 level）的用户 userId 报名参加考试 examId：返回 0 已报名，1 原已是考生，-1 考试不许自行报名或已结束。
        ''' </summary>
        Public Shared Function registerExaminee(ByVal examId As String, ByVal userId As String, ByVal departId As Long, ByVal level As String, ByRef msg As String) As Integer
            ' The exam must allow free entry and must not have ended. Otherwise -1 is returned
            ' before anything is written.
            If CLng(Db.Scalar("SELECT COUNT(*) FROM exam WHERE examId=@p0 AND freeEnter=1 AND endTime>NOW()", examId)) = 0 Then Return -1
            ' addExaminees receives the filter "userId=@p1" with userId as its value. A return of
            ' exactly 1 maps to 0 (newly registered); any other value maps to 1.
            Return If(ExamTable.addExaminees(examId, "userId=@p1", userId) = 1, 0, 1)
        End Function
    End Class
End Namespace
