Imports WebExam.DAL

Namespace DAQ
    ''' <summary>考生的填空题答案 examinee_key_t2，见 schema.sql。</summary>
    Public Class examineeKeyT2Table
        ''' <summary>
        ''' The shared helpers below take the table name as a parameter, so examineeKeyT4Table can
        ''' reuse them with its own constant.
        ''' </summary>
        Friend Const table As String = "examinee_key_t2"

        ''' <summary>userId 已阅的答案（表 examinee_key_t2，全部列），按考生排列。</summary>
        Public Shared Function getCheckKeys(ByVal examId As String, ByVal userId As String) As DataSet
            Dim ds As New DataSet()
            ' Only rows this checker has scored (score IS NOT NULL) are read. The DataTable is
            ' named after the table so callers can find it by that name.
            Dim t As DataTable = Db.Table("SELECT * FROM " & table & " WHERE examId=@p0 AND checker=@p1 AND score IS NOT NULL ORDER BY examineeId, testId, keyAddr", examId, userId)
            t.TableName = table
            ds.Tables.Add(t)
            Return ds
        End Function

        ''' <summary>考生 examineeId 在考试 examId 中的填空题与问答题答案（两表的全部列，keyType 2 或 4），按题型、试题与空排列。</summary>
        Public Shared Function getExamineeKeys(ByVal examId As String, ByVal examineeId As String) As DataTable
            ' Both tables are read with SELECT * and joined by UNION ALL, which needs the same
            ' column count and order in each. The ORDER BY sorts the whole union by keyType, then
            ' testId and keyAddr.
            Return Db.Table("SELECT * FROM " & table & " WHERE examId=@p0 AND examineeId=@p1 UNION ALL SELECT * FROM " & examineeKeyT4Table.table &
                            " WHERE examId=@p0 AND examineeId=@p1 ORDER BY keyType, testId, keyAddr", examId, examineeId)
        End Function

        Public Shared Function getCheckedRange(ByVal examId As String, ByVal userId As String, ByRef minSn As Integer, ByRef maxSn As Integer, ByRef msg As String) As Boolean
            ' Delegates to checkedRange with this class's table.
            Return checkedRange(table, examId, userId, minSn, maxSn)
        End Function

        Public Shared Function up_examineeKeyT2_score_checker(ByVal examId As String, ByVal examineeId As String, ByVal testId As Long, ByVal checker As String, ByVal score As Single, ByVal keyAddr As Integer) As Boolean
            ' The Single score widens to Decimal when passed to upScore.
            Return upScore(table, examId, examineeId, testId, checker, score, keyAddr)
        End Function

        ''' <summary>交卷时加考生的一个待阅答案。</summary>
        Friend Shared Sub add(ByVal table As String, ByVal examId As String, ByVal examineeId As String, ByVal testId As Long, ByVal keyType As Integer, ByVal answer As String, ByVal content As String, ByVal maxScore As Decimal)
            ' checker and score are left out, so these rows start with the column defaults for
            ' both. take and checkedRange then select on those two columns.
            Db.Execute("INSERT INTO " & table & " (examId, examineeId, testId, keyType, answer, content, maxScore) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", examId, examineeId, testId, keyType, answer, content, maxScore)
        End Sub

        ''' <summary>考试 examId 中交给阅卷组 groupNo 的 testClass 类试题的答案，符合 where（值为 @p3…）的那些，按 order 排列。</summary>
        Friend Shared Function groupRows(ByVal table As String, ByVal examId As String, ByVal testClass As Char, ByVal groupNo As Integer, ByVal where As String, ByVal order As String, ByVal ParamArray args As Object()) As DataTable
            ' examId fills @p0 in both the outer query and the check_assign subquery. testClass
            ' becomes a one-character string for @p1 and groupNo goes in @p2, so any values in
            ' where must be numbered from @p3. where and order are pasted into the command text as
            ' given.
            Return Db.Table("SELECT * FROM " & table & " WHERE examId=@p0 AND testId IN (SELECT keyId FROM check_assign WHERE examId=@p0 AND testClass=@p1 AND groupNo=@p2) AND " & where & " ORDER BY " & order,
                            {examId, CStr(testClass), groupNo}.Concat(args).ToArray())
        End Function

        ''' <summary>把试题 testId 未领的答案中的前 count 个交给阅卷人 checker。</summary>
        Friend Shared Sub take(ByVal table As String, ByVal examId As String, ByVal testId As Long, ByVal checker As String, ByVal count As Integer)
            ' MySQL allows ORDER BY and LIMIT in a single-table UPDATE. The count lowest-sn rows
            ' of the test that have neither checker nor score get this checker, and a count of 0
            ' assigns none.
            Db.Execute("UPDATE " & table & " SET checker=@p2 WHERE examId=@p0 AND testId=@p1 AND checker IS NULL AND score IS NULL ORDER BY sn LIMIT " & count, examId, testId, checker)
        End Sub

        ''' <summary>userId 已阅的答案的最小与最大序号；没有时为 0。</summary>
        Friend Shared Function checkedRange(ByVal table As String, ByVal examId As String, ByVal userId As String, ByRef minSn As Integer, ByRef maxSn As Integer) As Boolean
            ' MIN and MAX over no rows give NULL, which IFNULL turns into 0, so the single result
            ' row always exists. For example, scored rows with sn 5, 9 and 12 give 5 and 12.
            Dim t As DataTable = Db.Table("SELECT IFNULL(MIN(sn),0), IFNULL(MAX(sn),0) FROM " & table & " WHERE examId=@p0 AND checker=@p1 AND score IS NOT NULL", examId, userId)
            minSn = CInt(t.Rows(0)(0))
            maxSn = CInt(t.Rows(0)(1))
            ' Always True; "no scored rows" shows only as 0 in both outputs.
            Return True
        End Function

        ''' <summary>阅卷人 checker 给考生的一个答案打分，并重算考生的成绩。</summary>
        Friend Shared Function upScore(ByVal table As String, ByVal examId As String, ByVal examineeId As String, ByVal testId As Long, ByVal checker As String, ByVal score As Decimal, ByVal keyAddr As Integer) As Boolean
            ' checker is written together with the score, so the row records whoever scored it,
            ' even if another checker had taken it.
            Db.Execute("UPDATE " & table & " SET score=@p4, checker=@p3 WHERE examId=@p0 AND examineeId=@p1 AND testId=@p2 AND keyAddr=@p5", examId, examineeId, testId, checker, score, keyAddr)
            ' The total is rebuilt from scratch each time: autoScore (0 if NULL) plus every score
            ' in both answer tables. Unscored rows add nothing because SUM skips NULL. For
            ' example, autoScore 40, t2 scores 3 and 2, and a t4 score of 10 give 55. examineeId
            ' is matched against examinee.userId.
            Db.Execute("UPDATE examinee SET score=IFNULL(autoScore,0)+(SELECT IFNULL(SUM(score),0) FROM examinee_key_t2 WHERE examId=@p0 AND examineeId=@p1)+" &
                       "(SELECT IFNULL(SUM(score),0) FROM examinee_key_t4 WHERE examId=@p0 AND examineeId=@p1) WHERE examId=@p0 AND userId=@p1", examId, examineeId)
            Return True
        End Function
    End Class

    ''' <summary>考生的问答题答案 examinee_key_t4（与 examinee_key_t2 同结构）。</summary>
    Public Class examineeKeyT4Table
        Friend Const table As String = "examinee_key_t4"

        Public Shared Function getCheckedRange(ByVal examId As String, ByVal userId As String, ByRef minSn As Integer, ByRef maxSn As Integer, ByRef msg As String) As Boolean
            Return examineeKeyT2Table.checkedRange(table, examId, userId, minSn, maxSn)
        End Function

        Public Shared Function upScore_checker(ByVal examId As String, ByVal examineeId As String, ByVal testId As Long, ByVal score As Decimal, ByVal checker As String, ByRef msg As String) As Boolean
            ' keyAddr is fixed at 1, so this call scores only the keyAddr 1 row of that test for
            ' the examinee.
            Return examineeKeyT2Table.upScore(table, examId, examineeId, testId, checker, score, 1)
        End Function
    End Class
End Namespace
