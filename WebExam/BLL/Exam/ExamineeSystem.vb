Imports System.IO
Imports System.Xml
Imports BelvoTia.KeyPaperSystem
Imports BelvoTia.NotePaperSystem
Imports BelvoTia.TestPaperSystem
Imports WebExam.DAL

Namespace BLL.Exam
    ''' <summary>
    ''' 一场考试中的一个考生：在考试时间内、从允许的机器领试卷，保存与交卷；交卷时单选、多选、判断题按答案文件自动给分，
    ''' 其余的题留待阅卷。答案是 &lt;answers&gt;&lt;test id="试题编号"&gt;答案&lt;/test&gt;…&lt;/answers&gt;。
    ''' </summary>
    Public Class ExamineeSystem
        ''' <summary>
        ''' The exam this examinee sits in; its times, duration, entry limit, random flag and paper
        ''' files drive every check below.
        ''' </summary>
        Private ReadOnly exam As ExamSystem
        ''' <summary>
        ''' The examinee's database row as it was when this object was built; enterTime, enterCount,
        ''' submitTime, ip1 and ip2 are read from it, and this class never writes its updates back
        ''' into it.
        ''' </summary>
        Private ReadOnly row As DataRow

        Friend Sub New(ByVal exam As ExamSystem, ByVal row As DataRow)
            Me.exam = exam
            Me.row = row
        End Sub

        ''' <summary>userId 做过或要做的考试（新的在前）；成绩在考试公布成绩时才有。</summary>
        Public Shared Function myExams(ByVal userId As String) As DataTable
            Return ExamTable.examineeExams(userId)
        End Function

        ''' <summary>考生 userId 在考试 examId 交卷时的答案文件；没有时为空串。</summary>
        Public Shared Function getStaticExamineeKeyFile(ByVal userId As String, ByVal examId As String) As String
            Dim f As String = keyFile(examId, userId)
            Return If(File.Exists(f), f, "")
        End Function

        Private Shared Function keyFile(ByVal examId As String, ByVal userId As String) As String
            ' Only the last path segment of userId is used as the file name, so the key file
            ' always lands in the exam's key folder.
            Return Path.Combine(Common.Configuration.folder("exam", examId, "key"), Path.GetFileName(userId) & ".xml")
        End Function

        ''' <summary>考生须交卷的时刻（进入时刻加时长，不晚于考试结束）的 Ticks；未进入时为 0。</summary>
        Public ReadOnly Property finishTimeTicks As Long
            Get
                ' A null enterTime means the paper was never taken, so there is no deadline yet.
                If IsDBNull(row("enterTime")) Then Return 0
                ' Example: entering at 09:00 with timeLen 90 gives 10:30; if the exam ends at
                ' 10:00, the end time is returned instead.
                Dim t As Date = CDate(row("enterTime")).AddMinutes(exam.timeLen)
                Return If(t > exam.endTime, exam.endTime, t).Ticks
            End Get
        End Property

        ''' <summary>
        ''' 从 ip 领试卷：在考试时间内、未交卷、ip 在允许的范围内、进入次数未满考试的限制（0 为不限）时，记下进入时刻（第一次）与进入次数，
        ''' paperPath 为考生所答的试卷文件（随机试卷的考试第一次领卷时抽题而成的一份；固定试卷的考试在第一个考生领卷时给考试的试卷抽题）；
        ''' 否则返回 False，msg 说明原因。
        ''' </summary>
        Public Function distributePaper(ByVal ip As String, ByRef paperPath As String, ByRef msg As String) As Boolean
            ' Time, submission and IP checks come first, so a refused request neither counts as an
            ' entry nor draws a paper.
            If Not canAnswer(ip, msg) Then Return False
            ' The count is compared before it is incremented. With a limit of 3, enterCount values
            ' 0, 1 and 2 pass and the fourth entry is refused.
            If exam.enterLimitation > 0 AndAlso CInt(row("enterCount")) >= exam.enterLimitation Then
                msg = Resources.globalization.enterLimitationOver
                Return False
            End If
            ' Every successful entry adds one to enterCount. IFNULL keeps the first entry time, so
            ' re-entering does not move the deadline.
            ExamTable.updateExaminees(exam.examId, {userId}, "enterCount=enterCount+1, enterTime=IFNULL(enterTime, NOW())")
            ' Locking on the shared type object serializes drawing across all examinees, so two
            ' first requests cannot both draw the same target file.
            SyncLock GetType(ExamineeSystem)
                ' A random exam draws a personal copy once; later entries reuse the file that
                ' already exists.
                If exam.random AndAlso Not File.Exists(exam.examineePaperFile(userId)) Then drawPaper(exam.examineePaperFile(userId))
                ' A fixed exam draws into its own paper file. Once that file is saved without
                ' random blocks, hasRanTest is False and later calls return at once.
                If Not exam.random Then drawPaper(exam.paperFile)
            End SyncLock
            paperPath = exam.getExamPaperFile(userId)
            Return True
        End Function

        ''' <summary>
        ''' 抽题：考试的试卷（连同答案与注释）中每个随机抽题块换成从题库中随机抽出的那么多道试题（块所在大题的题型，
        ''' 块的科目、难度与知识点，0 以下为不限；每道为块的分数），另存为 target（考生自己的一份，或考试的试卷本身）；试卷中没有随机抽题块时不另存。
        ''' </summary>
        Private Sub drawPaper(ByVal target As String)
            ' Blocks are always read from the exam's own paper file, whichever target is written.
            Dim paper As TestPaper = TestPaper.getInstanc(exam.paperFile)
            If Not paper.hasRanTest Then Return
            Dim keys As Keys = paper.getKeys(), notes As Notes = paper.getNotes(), blocks As RanTestList = paper.ranTests()
            ' The blocks are copied into a list first because removeRanTest changes the collection
            ' while the loop runs.
            For Each block As RanTest In Enumerable.Range(0, blocks.count()).Select(Function(i) blocks.itemOf(i)).ToList()
                Dim theme As Theme = block.parentTheme
                ' A knowledge point or difficulty of 0 or less is passed as -1, meaning no filter.
                Dim bank As DataTable = TestTableInfo.of(theme.testClass).list(block.subjectId, If(block.kp > 0, block.kp, -1), If(block.difficulty > 0, block.difficulty, -1))
                ' Ordering by fresh GUIDs shuffles the bank. Take returns fewer than block.total
                ' rows when the bank is smaller.
                For Each r As DataRow In bank.Rows.Cast(Of DataRow)().OrderBy(Function(x) Guid.NewGuid()).Take(block.total)
                    PaperSystem.appendBankTest(theme, keys, notes, theme.testClass, block.subjectId, r("testId"), block.scoreForEach)
                Next
                ' Removing the block leaves only the drawn tests in its place, so the saved paper
                ' has no random blocks.
                paper.removeRanTest(block)
            Next
            paper.save(target, Nothing)
        End Sub

        ''' <summary>从 ip 保存答案 answerXml；isFinal 时交卷（答案另存为答案文件），score 为自动给出的分数。</summary>
        Public Function submitPaper(ByVal ip As String, ByVal isFinal As Boolean, ByVal answerXml As XmlDocument, ByRef score As String, ByRef msg As String) As Boolean
            ' Drafts and final submissions pass the same gate, so nothing is saved after the end
            ' time or after handing in.
            If Not canAnswer(ip, msg) Then Return False
            ' The answers are stored on every call, final or not, before any marking.
            ExamTable.updateExaminees(exam.examId, {userId}, "answers=@p1", answerXml.OuterXml)
            If isFinal Then
                ' mark also queues fill-in and essay answers for checkers, so it runs only on the
                ' final submit.
                Dim total As Decimal = mark(answerXml)
                ' Both autoScore and score start as the automatic total.
                ExamTable.updateExaminees(exam.examId, {userId}, "submitTime=NOW(), autoScore=@p1, score=@p1", total)
                ' This is the file that getStaticExamineeKeyFile later finds.
                File.WriteAllText(keyFile(exam.examId, userId), answerXml.OuterXml)
                score = total.ToString()
            End If
            Return True
        End Function

        Private ReadOnly Property userId As String
            Get
                Return row("userId")
            End Get
        End Property

        Private Function canAnswer(ByVal ip As String, ByRef msg As String) As Boolean
            ' The checks run in order and the first failure sets msg: not started, over, already
            ' submitted, then the IP range.
            If Now < exam.startTime Then
                msg = Resources.globalization.notstartexam
            ElseIf Now > exam.endTime Then
                msg = Resources.globalization.examOver
            ElseIf Not IsDBNull(row("submitTime")) Then
                msg = Resources.globalization.handPaperOk
            ElseIf Not IsDBNull(row("ip1")) AndAlso (ipNumber(ip) < ipNumber(row("ip1")) OrElse ipNumber(ip) > ipNumber(row("ip2"))) Then
                msg = Resources.globalization.nopower
            Else
                Return True
            End If
            Return False
        End Function

        Private Shared Function ipNumber(ByVal ip As String) As Long
            Return ip.Split("."c).Aggregate(0L, Function(n, part) n * 256 + CLng(part))
        End Function

        ''' <summary>单选、多选、判断、选择题的答案与标准答案相同（不计大小写与首尾空白）时得该题的分数；填空题与问答题的答案留待阅卷。</summary>
        Private Function mark(ByVal answers As XmlDocument) As Decimal
            ' Marking uses the paper this examinee was given, which for a random exam is the
            ' personal copy.
            Dim paper As TestPaper = TestPaper.getInstanc(exam.getExamPaperFile(userId))
            Dim keys As Keys = paper.getKeys()
            Dim total As Decimal = 0
            For i As Integer = 0 To paper.tests().count() - 1
                Dim t As Test = paper.tests().itemOf(i)
                Dim k As Key = keys.getKeyById(t.testId)
                ' A missing answer node is stored as an empty answer below and scores nothing.
                Dim a As XmlNode = answers.SelectSingleNode("/answers/test[@id='" & t.testId & "']")
                If t.TestClass = TestClassEnum.fillTest OrElse t.TestClass = TestClassEnum.answer Then
                    ' Fill-in tests go to the "c" table and essay tests to the "e" table. Each row
                    ' holds the answer, the full key, and the test score as the maximum, for the
                    ' checker pages in Marking.
                    DAQ.examineeKeyT2Table.add(Marking.table(If(t.TestClass = TestClassEnum.answer, "e"c, "c"c)), exam.examId, userId, CLng(t.testId), t.TestClass, If(a Is Nothing, "", a.InnerText), If(k Is Nothing, "", Key.getFullKey(k, "")), t.score)
                End If
                ' Only single, multiple, judge and choice tests are scored automatically; other
                ' classes add nothing.
                If t.TestClass <> TestClassEnum.singleTest AndAlso t.TestClass <> TestClassEnum.mulTest AndAlso t.TestClass <> TestClassEnum.judgeTest AndAlso t.TestClass <> TestClassEnum.ChoiceTest Then Continue For
                ' Both sides are trimmed and case is ignored, so " ab " matches "AB". A missing
                ' key or answer gives 0 for that test.
                If k IsNot Nothing AndAlso a IsNot Nothing AndAlso String.Equals(a.InnerText.Trim(), If(k.keyValue, "").Trim(), StringComparison.OrdinalIgnoreCase) Then total += t.score
            Next
            Return total
        End Function
    End Class

    ''' <summary>考生在一场考试中保存的答案。</summary>
    Public Class ExamineeKeyXML
        Private ReadOnly examId, userId As String

        Public Sub New(ByVal examId As String, ByVal userId As String)
            Me.examId = examId
            Me.userId = userId
        End Sub

        ''' <summary>保存的答案；没有时为空的 &lt;answers/&gt;。</summary>
        Public Function loadMyKeyFromDB() As XmlDocument
            Dim doc As New XmlDocument()
            Dim r As DataRow = ExamTable.getExaminee(examId, userId)
            ' With no row or null answers, an empty answers root is returned, so callers can
            ' always query the document.
            doc.LoadXml(If(r Is Nothing OrElse IsDBNull(r("answers")), "<answers/>", CStr(r("answers"))))
            Return doc
        End Function
    End Class

    ''' <summary>按等级给成绩的考试的等级。</summary>
    Public Class Grade
        ''' <summary>考试 examId 中成绩 score 所得的等级（最低分不高于成绩的最高一级）；成绩为空或没有等级时为 score 本身。</summary>
        Public Shared Function getLevel(ByVal examId As String, ByVal score As String) As String
            Dim value As Decimal
            ' A non-numeric score, such as an empty one, is returned unchanged.
            If Not Decimal.TryParse(score, value) Then Return score
            ' When gradeOf yields Nothing, the score text itself is returned.
            Return If(ExamTable.gradeOf(examId, value), score)
        End Function
    End Class
End Namespace
