Imports WebExam.DAQ

Namespace BLL.Exam
    ''' <summary>阅卷组在一场考试中要阅与已阅的答案数：填空题（fill，c）与问答题（answer，e）。</summary>
    Public Class CheckPaper_Group
        ''' <summary>
        ''' groupNo selects the checker group whose share of answers is counted.
        ''' </summary>
        Private ReadOnly groupNo As Integer, examId As String

        Public Sub New(ByVal checkerGroupSn As Integer, ByVal examId As String)
            groupNo = checkerGroupSn
            Me.examId = examId
        End Sub

        Private Function count(ByVal testClass As Char, ByVal onlyChecked As Boolean) As Integer
            ' The filter "TRUE" counts all of the group's rows of that class; "score IS NOT NULL"
            ' counts only marked ones.
            Return examineeKeyT2Table.groupRows(Marking.table(testClass), examId, testClass, groupNo, If(onlyChecked, "score IS NOT NULL", "TRUE"), "sn").Rows.Count
        End Function

        Public ReadOnly Property getTestCount_fill As Integer
            Get
                Return count("c"c, False)
            End Get
        End Property

        Public ReadOnly Property getTestCount_answer As Integer
            Get
                Return count("e"c, False)
            End Get
        End Property

        Public ReadOnly Property getCheckedTestCount_fill As Integer
            Get
                Return count("c"c, True)
            End Get
        End Property

        Public ReadOnly Property getCheckedTestCount_answer As Integer
            Get
                Return count("e"c, True)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' 阅卷人在一场考试中阅他的组分到的试题（testClass c 填空题，e 问答题）：每次一道题的一批答案（至多 batch 个）。
    ''' 返回的表：sn、examineeId、testId、keyType、Key1、Score1；第 0 行是标准答案与满分，其后每行一个考生的答案与分数。
    ''' </summary>
    Public Class role_paperChecker
        ''' <summary>
        ''' Upper bound on answers handed out or shown in one page.
        ''' </summary>
        Private Const batch As Integer = 10
        Private ReadOnly userId, examId As String
        Private ReadOnly groupNo As Integer

        Public Sub New(ByVal userId As String, ByVal examId As String)
            Me.userId = userId
            Me.examId = examId
            ' A user in no checker group gets group 0.
            groupNo = If(CheckerGroupTable.getCheckerGroup(examId, userId, Nothing), 0)
        End Sub

        ''' <summary>领一批未阅的答案（先给已领未阅的）。</summary>
        Public Function distributeExamineeKey(ByVal testClass As Char) As DataTable
            Dim t As String = Marking.table(testClass)
            ' Candidates are unmarked rows held by this checker or by nobody. Sorting on "checker
            ' IS NULL" puts rows this user already holds first, since false sorts before true,
            ' then orders by sn.
            Dim first As DataTable = examineeKeyT2Table.groupRows(t, examId, testClass, groupNo, "score IS NULL AND (checker=@p3 OR checker IS NULL)", "checker IS NULL, sn", userId)
            If first.Rows.Count = 0 Then Return Marking.gridTable(first)
            ' The batch is confined to the first candidate's test, so one page shows answers to
            ' one question.
            Dim testId As Long = first.Rows(0)("testId")
            ' take assigns up to batch answers of this test to the user before they are read back.
            examineeKeyT2Table.take(t, examId, testId, userId, batch)
            ' Reading back only this user's unmarked rows of that test returns what the checker
            ' now holds, at most batch rows.
            Return Marking.gridTable(examineeKeyT2Table.groupRows(t, examId, testClass, groupNo, "testId=@p3 AND checker=@p4 AND score IS NULL", "sn LIMIT " & batch, testId, userId))
        End Function

        ''' <summary>已阅的答案中序号在 sn 之后的一批（同一道题）。</summary>
        Public Function checkedTest_Next(ByVal testClass As Char, ByVal sn As Integer) As DataTable
            Return checked(testClass, "sn>@p4", "sn", sn)
        End Function

        ''' <summary>已阅的答案中序号在 sn 之前的一批（同一道题）。</summary>
        Public Function checkedTest_pre(ByVal testClass As Char, ByVal sn As Integer) As DataTable
            Return checked(testClass, "sn<@p4", "sn DESC", sn)
        End Function

        Private Function checked(ByVal testClass As Char, ByVal snWhere As String, ByVal order As String, ByVal sn As Integer) As DataTable
            ' Only answers this user has already scored are browsed.
            Dim t As String = Marking.table(testClass), where As String = "checker=@p3 AND score IS NOT NULL AND " & snWhere
            ' The first query finds the nearest scored answer past sn in the browsing direction,
            ' which fixes the test for the page.
            Dim first As DataTable = examineeKeyT2Table.groupRows(t, examId, testClass, groupNo, where, order & " LIMIT 1", userId, sn)
            If first.Rows.Count = 0 Then Return Marking.gridTable(first)
            ' Example: going back from sn 50 with "sn DESC" yields up to 10 rows of that test,
            ' such as 49, 47, 40, nearest first.
            Dim rows As DataTable = examineeKeyT2Table.groupRows(t, examId, testClass, groupNo, where & " AND testId=@p5", order & " LIMIT " & batch, userId, sn, first.Rows(0)("testId"))
            ' Re-sorting ascending makes both directions display in sn order.
            rows.DefaultView.Sort = "sn"
            Return Marking.gridTable(rows.DefaultView.ToTable())
        End Function
    End Class

    Friend Module Marking
        ''' <summary>c 填空题、e 问答题的答案表。</summary>
        Friend Function table(ByVal testClass As Char) As String
            ' Any class other than "e" maps to the fill-in table.
            Return If(testClass = "e"c, examineeKeyT4Table.table, examineeKeyT2Table.table)
        End Function

        ''' <summary>阅卷页的表：标准答案一行在前；没有答案时为空表。</summary>
        Friend Function gridTable(ByVal rows As DataTable) As DataTable
            Dim g As New DataTable()
            For Each c As String In {"sn", "examineeId", "testId", "keyType", "Key1", "Score1"}
                g.Columns.Add(c)
            Next
            ' With no rows there is no test to take the key from, so only the columns are
            ' returned.
            If rows.Rows.Count = 0 Then Return g
            Dim r0 As DataRow = rows.Rows(0)
            ' Row 0 has sn 0 and no examinee. Its answer column holds the key content and its
            ' score column the maximum score, both from the first row.
            g.Rows.Add(0, "", r0("testId"), r0("keyType"), r0("content"), r0("maxScore"))
            For Each r As DataRow In rows.Rows
                ' Unscored answers show as 0.
                g.Rows.Add(r("sn"), r("examineeId"), r("testId"), r("keyType"), r("answer"), If(IsDBNull(r("score")), 0, r("score")))
            Next
            Return g
        End Function
    End Module
End Namespace
