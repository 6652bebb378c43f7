Namespace DAL
    ''' <summary>考试表 exam、考生表 examinee、等级表 exam_grade，见 schema.sql。</summary>
    Public Class ExamTable
        ''' <summary>
        ''' Holds only the two enums below; no exam fields live here.
        ''' </summary>
        Public Class examData
            ''' <summary>试题次序；NO、ONTOPBYORDER、NORMALRANDOM 是 examInfo 对同三种的叫法。</summary>
            Public Enum testRandOrder
                keepOrder = 0
                randOrder = 1
                RanForPages = 2
                ''' <summary>
                ''' The aliases share values, so NO = keepOrder = 0, ONTOPBYORDER = randOrder = 1
                ''' and NORMALRANDOM = RanForPages = 2. A stored randOrder compares equal under
                ''' either name.
                ''' </summary>
                NO = keepOrder
                ONTOPBYORDER = randOrder
                NORMALRANDOM = RanForPages
            End Enum

            ''' <summary>成绩公布程度；paperNot 是交卷页对“不公布”的叫法。</summary>
            Public Enum ScorePublicDegree
                dontpublic = 0
                dontPublicAnswer = 1
                publicAll = 2
                ''' <summary>
                ''' paperNot has the value 0, the same as dontpublic.
                ''' </summary>
                paperNot = dontpublic
            End Enum
        End Class

        ''' <summary>
        ''' examId is a string key. The first row is returned, or Nothing when the exam does not
        ''' exist.
        ''' </summary>
        Friend Shared Function getExam(ByVal examId As String) As DataRow
            Dim t As DataTable = Db.Table("SELECT * FROM exam WHERE examId=@p0", examId)
            Return If(t.Rows.Count = 0, Nothing, t.Rows(0))
        End Function

        Friend Shared Sub add(ByVal examId As String, ByVal paperId As Long, ByVal title As String, ByVal administrator As String, ByVal startTime As Date, ByVal endTime As Date, ByVal timeLen As Integer,
                              ByVal randOrder As Integer, ByVal displayScore As Integer, ByVal testsInOnePage As Boolean, ByVal lockedPaper As Boolean, ByVal enterLimitation As Integer, ByVal useLevelForResult As Boolean)
            Db.Execute("INSERT INTO exam (examId, paperId, title, administrator, startTime, endTime, timeLen, randOrder, displayScore, testsInOnePage, lockedPaper, enterLimitation, useLevelForResult) " &
                       "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)",
                       examId, paperId, title, administrator, startTime, endTime, timeLen, randOrder, displayScore, testsInOnePage, lockedPaper, enterLimitation, useLevelForResult)
        End Sub

        ''' <summary>
        ''' paperId, title and administrator are not changed. Every other listed setting is
        ''' overwritten, so callers pass current values for those they keep.
        ''' </summary>
        Friend Shared Sub update(ByVal examId As String, ByVal displayScore As Integer, ByVal randOrder As Integer, ByVal startTime As Date, ByVal endTime As Date, ByVal timeLen As Integer,
                                 ByVal freeEnter As Boolean, ByVal testsInOnePage As Boolean, ByVal lockedPaper As Boolean, ByVal enterLimitation As Integer, ByVal useLevelForResult As Boolean)
            Db.Execute("UPDATE exam SET displayScore=@p1, randOrder=@p2, startTime=@p3, endTime=@p4, timeLen=@p5, freeEnter=@p6, testsInOnePage=@p7, lockedPaper=@p8, enterLimitation=@p9, useLevelForResult=@p10 WHERE examId=@p0",
                       examId, displayScore, randOrder, startTime, endTime, timeLen, freeEnter, testsInOnePage, lockedPaper, enterLimitation, useLevelForResult)
        End Sub

        Friend Shared Sub setField(ByVal examId As String, ByVal field As String, ByVal value As Object)
            Db.Execute("UPDATE exam SET " & field & "=@p1 WHERE examId=@p0", examId, value)
        End Sub

        Friend Shared Sub delete(ByVal examId As String)
            ' Examinees and grades are deleted before the exam row, all in one batch keyed by @p0.
            Db.Execute("DELETE FROM examinee WHERE examId=@p0; DELETE FROM exam_grade WHERE examId=@p0; DELETE FROM exam WHERE examId=@p0", examId)
        End Sub

        ''' <summary>
        ''' Replaces the exam's whole grade set: every old row is deleted, then one row is inserted
        ''' per entry. An empty dictionary leaves no grades, and gradeOf then finds none.
        ''' </summary>
        Friend Shared Sub setGrades(ByVal examId As String, ByVal grades As Dictionary(Of String, Decimal))
            Db.Execute("DELETE FROM exam_grade WHERE examId=@p0", examId)
            For Each g As KeyValuePair(Of String, Decimal) In grades
                Db.Execute("INSERT INTO exam_grade (examId, grade, minScore) VALUES (@p0, @p1, @p2)", examId, g.Key, g.Value)
            Next
        End Sub

        ''' <summary>考生表中考试 examId 的考生 examinees（Nothing 为全部）符合 set（值为 @p1…）的更新。</summary>
        Friend Shared Sub updateExaminees(ByVal examId As String, ByVal examinees As String(), ByVal [set] As String, ByVal ParamArray args As Object())
            ' examId is always @p0 and the caller's args follow as @p1 onward, matching the
            ' placeholders in [set]. Any examinee ids are numbered after those.
            Dim all As New List(Of Object) From {examId}
            all.AddRange(args)
            Dim where As String = "examId=@p0"
            If examinees IsNot Nothing Then
                where &= " AND userId IN (" & String.Join(",", examinees.Select(Function(u, i) "@p" & (all.Count + i))) & ")"
                all.AddRange(examinees)
            End If
            Db.Execute("UPDATE examinee SET " & [set] & " WHERE " & where, all.ToArray())
        End Sub

        Friend Shared Function addExaminees(ByVal examId As String, ByVal usersWhere As String, ByVal value As Object) As Integer
            ' usersWhere is a condition on the users table that may use its single value as @p1.
            ' INSERT IGNORE skips rows rejected by a key conflict instead of failing the whole
            ' statement. The result is the count Db.Execute reports.
            Return Db.Execute("INSERT IGNORE INTO examinee (examId, userId) SELECT @p0, userId FROM users WHERE " & usersWhere, examId, value)
        End Function

        Friend Shared Sub deleteExaminees(ByVal examId As String, ByVal examinees As String())
            ' Issues one DELETE per user id; an empty array deletes nothing.
            For Each u As String In examinees
                Db.Execute("DELETE FROM examinee WHERE examId=@p0 AND userId=@p1", examId, u)
            Next
        End Sub

        ''' <summary>考试的考生及其姓名、部门，按编号排列。</summary>
        Friend Shared Function examinees(ByVal examId As String) As DataTable
            ' The inner JOIN drops examinee rows with no matching user. The LEFT JOIN keeps users
            ' whose department is missing, with departName NULL.
            Return Db.Table("SELECT e.*, u.userName, d.departName FROM examinee e JOIN users u ON u.userId=e.userId LEFT JOIN department d ON d.departId=u.departId WHERE e.examId=@p0 ORDER BY e.userId", examId)
        End Function

        Friend Shared Function getExaminee(ByVal examId As String, ByVal userId As String) As DataRow
            Dim t As DataTable = Db.Table("SELECT * FROM examinee WHERE examId=@p0 AND userId=@p1", examId, userId)
            Return If(t.Rows.Count = 0, Nothing, t.Rows(0))
        End Function

        ''' <summary>userId 作为考生的考试：编号、标题、时间、时长、进入与交卷时间、成绩（公布时）、允许的机器、按等级给成绩、试卷方式、考试已结束（文字 True/False），新的在前。</summary>
        Friend Shared Function examineeExams(ByVal userId As String) As DataTable
            ' score is replaced by NULL whenever displayScore is 0, the "do not publish" degree.
            ' ended uses the database clock and comes back as the text 'True' or 'False', not a
            ' boolean.
            Return Db.Table("SELECT x.examId, x.title, x.startTime, x.endTime, x.timeLen, e.enterTime, e.submitTime, IF(x.displayScore>0, e.score, NULL) AS score, e.ip1, e.ip2, x.useLevelForResult, " &
                            "x.randOrder AS paperMode, IF(x.endTime<=NOW(), 'True', 'False') AS ended, e.userId " &
                            "FROM examinee e JOIN exam x ON x.examId=e.examId WHERE e.userId=@p0 ORDER BY x.startTime DESC", userId)
        End Function

        ''' <summary>考试 examId 中 score 所得的等级；没有时为 Nothing。</summary>
        Friend Shared Function gradeOf(ByVal examId As String, ByVal score As Decimal) As String
            ' Picks the highest minScore not above the score. With grades A≥90, B≥75 and C≥60, a
            ' score of 80 matches B and C, and descending order with LIMIT 1 returns B. A score of
            ' 50 matches no row.
            Return Db.Scalar("SELECT grade FROM exam_grade WHERE examId=@p0 AND minScore<=@p1 ORDER BY minScore DESC LIMIT 1", examId, score)
        End Function

        ''' <summary>
        ''' Each array is {testClass, keyId, groupNo} in that order. The exam's existing assignments
        ''' are all replaced.
        ''' </summary>
        Friend Shared Sub setCheckAssign(ByVal examId As String, ByVal rows As IEnumerable(Of Object()))
            Db.Execute("DELETE FROM check_assign WHERE examId=@p0", examId)
            For Each r As Object() In rows
                Db.Execute("INSERT INTO check_assign (examId, testClass, keyId, groupNo) VALUES (@p0, @p1, @p2, @p3)", examId, r(0), r(1), r(2))
            Next
        End Sub

        Friend Shared Function checkAssign(ByVal examId As String) As DataTable
            Return Db.Table("SELECT testClass, keyId, groupNo FROM check_assign WHERE examId=@p0 ORDER BY groupNo, testClass, keyId", examId)
        End Function

        Friend Shared Function count(ByVal examId As String, ByVal where As String) As Integer
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM examinee WHERE examId=@p0 AND " & where, examId))
        End Function
    End Class

    ''' <summary>考试管理者的考试列表，以及按前一场考试的成绩加考生。</summary>
    Public Class exam_dal
        ''' <summary>userId 管理的、考试时间已结束的考试（新的在前）：编号、试卷方式 paperMode、标题、时间、随机 random、考生数、交卷数。</summary>
        Public Shared Function myTimeEndExamDS(ByVal userId As String) As DataSet
            ' The DataSet holds a single table, with one row per finished exam.
            Dim ds As New DataSet()
            ds.Tables.Add(Db.Table("SELECT x.examId, x.randOrder AS paperMode, x.title, x.startTime, x.endTime, " &
                                   "(SELECT COUNT(*) FROM examinee e WHERE e.examId=x.examId) AS examinees, (SELECT COUNT(*) FROM examinee e WHERE e.examId=x.examId AND e.submitTime IS NOT NULL) AS submitted " &
                                   "FROM exam x WHERE x.administrator=@p0 AND x.endTime<=NOW() ORDER BY x.endTime DESC", userId))
            ' The expression column is computed by the DataTable itself. It is True for randOrder
            ' 1 or 2 and False only for 0.
            ds.Tables(0).Columns.Add("random", GetType(Boolean), "paperMode <> 0")
            Return ds
        End Function

        ''' <summary>userId 管理的已结束的考试（与 myTimeEndExamDS 相同）。</summary>
        Public Shared Function myEndExamDS(ByVal userId As String) As DataSet
            Return myTimeEndExamDS(userId)
        End Function

        ''' <summary>
        ''' 把 userId 管理的已结束考试 fromExamId 中成绩符合条件（operatorCondition 1 不低于、2 高于、3 不高于、4 低于 point）的考生加进 userId 管理的考试 toExamId；
        ''' 返回加入的人数，-1 考试不存在，-3 不是两场考试的管理者。
        ''' </summary>
        Public Shared Function addExamee_filter(ByVal userId As String, ByVal toExamId As String, ByVal fromExamId As String, ByVal operatorCondition As String, ByVal point As Single) As Integer
            Dim toExam As DataRow = ExamTable.getExam(toExamId), fromExam As DataRow = ExamTable.getExam(fromExamId)
            ' Returns -1 if either exam is missing, before ownership is looked at.
            If toExam Is Nothing OrElse fromExam Is Nothing Then Return -1
            ' Both exams must name userId as administrator; otherwise the result is -3.
            If toExam("administrator") <> userId OrElse fromExam("administrator") <> userId Then Return -3
            ' Maps "1"…"4" to >=, >, <=, <; for example "2" gives index 1, which is ">". A value
            ' outside 1–4 throws rather than returning a code.
            Dim op As String = {">=", ">", "<=", "<"}(CInt(operatorCondition) - 1)
            ' Examinees with a NULL score never satisfy the comparison, so they are not copied.
            ' INSERT IGNORE skips key conflicts in the target exam.
            Return Db.Execute("INSERT IGNORE INTO examinee (examId, userId) SELECT @p0, userId FROM examinee WHERE examId=@p1 AND score " & op & " @p2", toExamId, fromExamId, point)
        End Function
    End Class
End Namespace
