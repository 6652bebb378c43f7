Imports System.IO
Imports BelvoTia.TestPaperSystem
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.ExamTable.examData

Namespace BLL.Exam
    ''' <summary>
    ''' 一场考试：用自己的一份试卷建立，建立者是考试的管理者（administrator），只有他能改设置、考生与等级，
    ''' 或删除考试。试卷文件在建立时复制到 Common.Configuration.examPath(examId)。
    ''' </summary>
    Public Class ExamSystem
        ''' <summary>
        ''' Read once when the object is built; update methods write through ExamTable and do not
        ''' refresh it, so properties keep their old values until the exam is loaded again.
        ''' </summary>
        Private ReadOnly row As DataRow

        Private Sub New(ByVal row As DataRow)
            Me.row = row
        End Sub

        ''' <summary>考试不存在时返回 Nothing。</summary>
        Public Shared Function getExamSystem(ByVal examId As String) As ExamSystem
            Dim r As DataRow = ExamTable.getExam(examId)
            Return If(r Is Nothing, Nothing, New ExamSystem(r))
        End Function

        ''' <summary>考试编号由 1 到 50 个字母、数字、下划线或连字符组成。</summary>
        Public Shared Function IsValidExamId(ByVal examId As String) As Boolean
            ' Nothing is treated as an empty string, which fails the 1-50 length rule instead of
            ' throwing.
            Return System.Text.RegularExpressions.Regex.IsMatch(If(examId, ""), "^[A-Za-z0-9_-]{1,50}$")
        End Function

        ''' <summary>roleUser 用自己的试卷 paperId 建立考试 examId；编号不正确或已存在、试卷不存在或不是自己的时返回 False，msg 说明原因。</summary>
        Public Shared Function addExamUsedMyPaper(ByVal roleUser As UserRoleSystem, ByVal examId As String, ByVal timeLen As Integer, ByVal randOrder As testRandOrder, ByVal startTime As Date, ByVal endTime As Date,
                                                  ByVal paperId As Long, ByVal displayScore As ScorePublicDegree, ByVal testsInOnePage As Boolean, ByVal lockedPaper As Boolean, ByVal enterLimitation As Integer,
                                                  ByVal useLevelForResult As Boolean, ByRef msg As String) As Boolean
            ' The checks run from cheapest to most costly, and nothing is written until all of
            ' them pass.
            If Not IsValidExamId(examId) Then
                msg = Resources.globalization.invalidExamId
                Return False
            End If
            If getExamSystem(examId) IsNot Nothing Then
                msg = String.Format(Resources.globalization.examIdIsExist, examId)
                Return False
            End If
            Dim paper As PaperSystem = PaperSystem.getInstance(paperId)
            If paper Is Nothing Then
                msg = Resources.globalization.objnotexist
                Return False
            End If
            If paper.userId <> roleUser.userId Then
                msg = Resources.globalization.nopower
                Return False
            End If
            ' The exam row is written before the paper files are copied.
            ExamTable.add(examId, paperId, paper.title, roleUser.userId, startTime, endTime, timeLen, randOrder, displayScore, testsInOnePage, lockedPaper, enterLimitation, useLevelForResult)
            Dim folder As String = Common.Configuration.examPath(examId)
            ' Only the files directly in the paper's folder are copied; existing files of the same
            ' name are overwritten.
            For Each f As String In Directory.GetFiles(paper.folder)
                File.Copy(f, Path.Combine(folder, Path.GetFileName(f)), True)
            Next
            Return True
        End Function

        ''' <summary>管理者 userId 删除考试、其考生与等级和考试的文件夹；不是管理者时返回 False。</summary>
        Public Shared Function delExam(ByVal examId As String, ByVal userId As String, ByRef msg As String) As Boolean
            Dim es As ExamSystem = getExamSystem(examId)
            ' When the exam does not exist, False is returned and msg is left as it was.
            If es Is Nothing OrElse Not es.isAdministrator(userId, msg) Then Return False
            ExamTable.delete(examId)
            ' The recursive delete also removes each examinee's own paper under the paper
            ' subfolder.
            Directory.Delete(Common.Configuration.examPath(examId), True)
            Return True
        End Function

        Public ReadOnly Property examId As String
            Get
                Return row("examId")
            End Get
        End Property

        ''' <summary>考试的标题（建立时试卷的标题）。</summary>
        Public ReadOnly Property title As String
            Get
                Return row("title")
            End Get
        End Property

        Public ReadOnly Property administrator As String
            Get
                Return row("administrator")
            End Get
        End Property

        Public ReadOnly Property startTime As Date
            Get
                Return row("startTime")
            End Get
        End Property

        Public ReadOnly Property endTime As Date
            Get
                Return row("endTime")
            End Get
        End Property

        ''' <summary>考试时长（分钟）。</summary>
        Public ReadOnly Property timeLen As Integer
            Get
                Return row("timeLen")
            End Get
        End Property

        Public ReadOnly Property freeEnter As Boolean
            Get
                Return CBool(row("freeEnter"))
            End Get
        End Property

        Public ReadOnly Property testRandOrder As testRandOrder
            Get
                ' The stored integer is converted to the enum on return.
                Return CInt(row("randOrder"))
            End Get
        End Property

        ''' <summary>试题次序不固定的考试。</summary>
        Public ReadOnly Property random As Boolean
            Get
                ' Every order other than keepOrder counts as random.
                Return testRandOrder <> testRandOrder.keepOrder
            End Get
        End Property

        Public ReadOnly Property displayScore As ScorePublicDegree
            Get
                Return CInt(row("displayScore"))
            End Get
        End Property

        Public ReadOnly Property testsInOnePage As Boolean
            Get
                Return CBool(row("testsInOnePage"))
            End Get
        End Property

        Public ReadOnly Property enterLimitation As Integer
            Get
                Return row("enterLimitation")
            End Get
        End Property

        Public ReadOnly Property lockedPaper As Boolean
            Get
                Return CBool(row("lockedPaper"))
            End Get
        End Property

        Public ReadOnly Property useLevelForResult As Boolean
            Get
                Return CBool(row("useLevelForResult"))
            End Get
        End Property

        Public ReadOnly Property endCheckTask As Boolean
            Get
                Return CBool(row("endCheckTask"))
            End Get
        End Property

        Public ReadOnly Property ExamineeList As ExamineeListSystem
            Get
                ' A new light wrapper on each access; it only keeps a reference to this exam.
                Return New ExamineeListSystem(Me)
            End Get
        End Property

        ''' <summary>考试的试卷文件。</summary>
        Friend ReadOnly Property paperFile As String
            Get
                ' The exam's own copy of the paper, under the file name ePaper uses by default.
                Return Path.Combine(Common.Configuration.examPath(examId), ePaper.defaultPaperFileName)
            End Get
        End Property

        ''' <summary>考生 userId；不是考生时返回 Nothing。</summary>
        Public Function ExamineeSystem(ByVal userId As String) As ExamineeSystem
            Dim r As DataRow = ExamTable.getExaminee(examId, userId)
            Return If(r Is Nothing, Nothing, New ExamineeSystem(Me, r))
        End Function

        ''' <summary>userId 是考试的管理者；不是时 msg 为“没有权限”。</summary>
        Friend Function isAdministrator(ByVal userId As String, ByRef msg As String) As Boolean
            ' A plain case-sensitive string comparison with the stored administrator.
            If userId = administrator Then Return True
            msg = Resources.globalization.nopower
            Return False
        End Function

        ''' <summary>管理者 userId 改考试的设置。</summary>
        Public Function UpdateExamInfo(ByVal userId As String, ByVal displayScore As ScorePublicDegree, ByVal randOrder As testRandOrder, ByVal startTime As Date, ByVal endTime As Date, ByVal timeLen As Integer,
                                       ByVal freeEnter As Boolean, ByVal testsInOnePage As Boolean, ByVal lockedPaper As Boolean, ByVal enterLimitation As Integer, ByVal useLevelForResult As Boolean, ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ExamTable.update(examId, displayScore, randOrder, startTime, endTime, timeLen, freeEnter, testsInOnePage, lockedPaper, enterLimitation, useLevelForResult)
            Return True
        End Function

        ''' <summary>管理者 userId 把全部考生的机器地址范围设为 ip1–ip2（Nothing 为不限）。</summary>
        Public Function alignExameeIp(ByVal userId As String, ByVal ip1 As String, ByVal ip2 As String) As Boolean
            ' Passes Nothing for the ids, meaning all examinees, and discards the reason in msg.
            Return alignExameeIp(userId, ip1, ip2, Nothing, Nothing)
        End Function

        ''' <summary>管理者 userId 把考生 examineeIds（Nothing 为全部）的机器地址范围设为 ip1–ip2（Nothing 为不限）。</summary>
        Public Function alignExameeIp(ByVal userId As String, ByVal ip1 As String, ByVal ip2 As String, ByVal examineeIds As String(), ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ExamTable.updateExaminees(examId, examineeIds, "ip1=@p1, ip2=@p2", ip1, ip2)
            Return True
        End Function

        ''' <summary>管理者 userId 让考生 examineeIds 重新进入考试：清除其进入与交卷时间、进入次数和成绩。</summary>
        Public Function reEnterExam(ByVal userId As String, ByVal examineeIds As String(), ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ' Clears times, score and enter count, so the enterLimitation count starts again at
            ' zero.
            ExamTable.updateExaminees(examId, examineeIds, "enterTime=NULL, submitTime=NULL, score=NULL, enterCount=0")
            Return True
        End Function

        ''' <summary>管理者 userId 把随机试卷的考试改为固定试卷。</summary>
        Public Function changeToStaticExam(ByVal userId As String, ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ' Only randOrder changes; any papers already drawn for examinees stay on disk, and
            ' getExamPaperFile keeps choosing them.
            ExamTable.setField(examId, "randOrder", testRandOrder.keepOrder)
            Return True
        End Function

        ''' <summary>管理者 userId 结束（ended）或重新开始阅卷。</summary>
        Public Function updateCheckTask(ByVal userId As String, ByVal ended As Boolean) As Boolean
            ' The reason for a refusal is discarded; only the Boolean reports it.
            If Not isAdministrator(userId, Nothing) Then Return False
            ExamTable.setField(examId, "endCheckTask", ended)
            Return True
        End Function

        ''' <summary>一道交给阅卷组 GroupNo 的试题：testClass c 为填空题，e 为问答题；KeyId 为试题编号。</summary>
        Public Structure CheckPaperClass
            Public GroupNo As Short
            Public testClass As Char
            Public KeyId As String
        End Structure

        ''' <summary>考生 examineeId 所答的试卷文件：有考生自己的一份（随机试卷的考试中领卷时抽题而成）时为那一份，否则为考试的试卷。</summary>
        Public Function getExamPaperFile(ByVal examineeId As String) As String
            ' Example: for examinee u1 the file paper/u1/testpaper.xml under the exam folder is
            ' used when it exists, otherwise the exam's paper.
            Return If(File.Exists(examineePaperFile(examineeId)), examineePaperFile(examineeId), paperFile)
        End Function

        ''' <summary>考生 examineeId 自己的一份试卷的文件（答案、注释文件在其旁）。</summary>
        Friend Function examineePaperFile(ByVal examineeId As String) As String
            ' Path.GetFileName keeps only the last segment of the id, so an id containing
            ' separators still resolves to one folder under paper.
            Return Path.Combine(Common.Configuration.examPath(examId), "paper", Path.GetFileName(examineeId), ePaper.defaultPaperFileName)
        End Function

        ''' <summary>管理者 userId 把试题 checkPapers（CheckPaperClass）交给各阅卷组，取代原有的分配。</summary>
        Public Function assignCheckGroup(ByVal userId As String, ByVal checkPapers As Queue, ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ' The untyped Queue is cast item by item, so an item that is not a CheckPaperClass
            ' throws; testClass is stored as a one-character string.
            ExamTable.setCheckAssign(examId, checkPapers.Cast(Of CheckPaperClass)().Select(Function(c) New Object() {CStr(c.testClass), c.KeyId, c.GroupNo}))
            Return True
        End Function

        ''' <summary>试题的分配：&lt;assign&gt;&lt;test class="c|e" keyId group/&gt;…&lt;/assign&gt;。</summary>
        Public Function overGroupAssignToTestXML() As System.Xml.XmlDocument
            Dim doc As New System.Xml.XmlDocument()
            ' The XML is built as an XElement and parsed again to give the XmlDocument callers
            ' expect.
            doc.LoadXml(New XElement("assign", ExamTable.checkAssign(examId).Rows.Cast(Of DataRow)().Select(
                Function(r) New XElement("test", New XAttribute("class", r("testClass")), New XAttribute("keyId", r("keyId")), New XAttribute("group", r("groupNo"))))).ToString())
            Return doc
        End Function

        ''' <summary>要阅的试题（试卷中的填空题与问答题）：&lt;tests&gt;&lt;test class="c|e" keyId score&gt;题目&lt;/test&gt;…&lt;/tests&gt;。</summary>
        Public Function checkSchedule() As System.Xml.XmlDocument
            ' Reads the exam's paper, not any examinee's own copy.
            Dim paper As TestPaper = TestPaper.getInstanc(paperFile)
            Dim tests As New XElement("tests")
            ' Only fill-in and answer tests are listed, with class c and e respectively; all other
            ' kinds are skipped.
            For i As Integer = 0 To paper.tests().count() - 1
                Dim t As Test = paper.tests().itemOf(i)
                If t.TestClass = TestClassEnum.fillTest Then tests.Add(New XElement("test", New XAttribute("class", "c"), New XAttribute("keyId", t.testId), New XAttribute("score", t.score), t.convertToFillTest().textNode().text))
                If t.TestClass = TestClassEnum.answer Then tests.Add(New XElement("test", New XAttribute("class", "e"), New XAttribute("keyId", t.testId), New XAttribute("score", t.score), t.convertToAnswerTest().textNode().text))
            Next
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(tests.ToString())
            Return doc
        End Function

        ''' <summary>管理者 userId 删除考试的等级。</summary>
        Public Function deleteGrade(ByVal userId As String, ByRef msg As String) As Boolean
            ' An empty dictionary clears the grades and also writes an empty grades file.
            Return insertGrade(New Dictionary(Of String, Decimal), userId, msg)
        End Function

        ''' <summary>管理者 userId 把考试的等级设为 grades（等级名 → 最低成绩），取代原有的等级，并写出 grade.xml（&lt;grades&gt;&lt;grade name min/&gt;…）。</summary>
        Public Function insertGrade(ByVal grades As Dictionary(Of String, Decimal), ByVal userId As String, ByRef msg As String) As Boolean
            If Not isAdministrator(userId, msg) Then Return False
            ' The table is updated before grade.xml is written; the file is rewritten in full each
            ' time.
            ExamTable.setGrades(examId, grades)
            Dim doc As New XElement("grades", grades.Select(Function(g) New XElement("grade", New XAttribute("name", g.Key), New XAttribute("min", g.Value))))
            doc.Save(Path.Combine(Common.Configuration.examPath(examId), "grade.xml"))
            Return True
        End Function
    End Class

    ''' <summary>一场考试的考生名单；改动名单的须是考试的管理者。</summary>
    Public Class ExamineeListSystem
        Private ReadOnly exam As ExamSystem

        Friend Sub New(ByVal exam As ExamSystem)
            Me.exam = exam
        End Sub

        ''' <summary>考生及其姓名、部门、机器地址范围、进入与交卷时间、成绩。</summary>
        Public Function examinees() As DataTable
            Return ExamTable.examinees(exam.examId)
        End Function

        ''' <summary>加用户 examineeId 为考生；用户不存在时返回 False。</summary>
        Public Function addExaminee(ByVal userId As String, ByVal examineeId As String, ByRef msg As String) As Boolean
            If Not exam.isAdministrator(userId, msg) Then Return False
            ' A zero count alone is not an error: the call fails only when no row was added and no
            ' such user exists.
            If ExamTable.addExaminees(exam.examId, "userId=@p1", examineeId) = 0 AndAlso UserSystem.getInstance(examineeId) Is Nothing Then
                msg = Resources.globalization.examineeNotExsits
                Return False
            End If
            Return True
        End Function

        ''' <summary>加部门 departId 的用户为考生。</summary>
        Public Function addExamineesByDepart(ByVal userId As String, ByVal departId As Long, ByRef msg As String) As Boolean
            If Not exam.isAdministrator(userId, msg) Then Return False
            ExamTable.addExaminees(exam.examId, "departId=@p1", departId)
            Return True
        End Function

        ''' <summary>加部门 departId 及其各级下级部门的用户为考生；部门不存在时返回 False。</summary>
        Public Function addExamineesBySubDepart(ByVal userId As String, ByVal departId As Long, ByRef msg As String) As Boolean
            ' The existence check comes first so a missing department gives its own message rather
            ' than a permission one.
            Dim d As DepartmentSystem = DepartmentSystem.getInstance(departId)
            If d Is Nothing Then
                msg = Resources.globalization.departNotExsit
                Return False
            End If
            ' The department's own users are added before each child is walked recursively; the
            ' first failure stops the walk.
            If Not addExamineesByDepart(userId, departId, msg) Then Return False
            For Each c As DAL.DepartTable.DepartData In d.children()
                If Not addExamineesBySubDepart(userId, c.id, msg) Then Return False
            Next
            Return True
        End Function

        ''' <summary>加 userId 自己的用户组 groupIds 的成员为考生；有组不存在或不是他的时不加，返回 False。</summary>
        Public Function examAddGroup(ByVal userId As String, ByVal groupIds As String(), ByRef msg As String) As Boolean
            If Not exam.isAdministrator(userId, msg) Then Return False
            Dim id As Long
            ' Every id is checked before any is added, so either all groups are added or none.
            For Each g As String In groupIds
                If Not Long.TryParse(g, id) OrElse Not UserGroupTable.isMine(userId, id) Then
                    msg = Resources.globalization.objnotexist
                    Return False
                End If
            Next
            For Each g As String In groupIds
                ' The id already parsed above is converted again here.
                ExamTable.addExaminees(exam.examId, "userId IN (SELECT userId FROM user_group WHERE groupId=@p1)", CLng(g))
            Next
            msg = Resources.globalization.success
            Return True
        End Function

        Public Function deleteExaminee(ByVal userId As String, ByVal examineeIds As String(), ByRef msg As String) As Boolean
            If Not exam.isAdministrator(userId, msg) Then Return False
            ExamTable.deleteExaminees(exam.examId, examineeIds)
            Return True
        End Function

        Public Shared Function examineeCount(ByVal examId As String) As Integer
            ' The filter TRUE counts every examinee of the exam.
            Return ExamTable.count(examId, "TRUE")
        End Function

        ''' <summary>已交卷的考生数。</summary>
        Public Shared Function get_submitCount(ByVal examId As String) As Integer
            ' A cleared submit time, as reEnterExam leaves it, is not counted.
            Return ExamTable.count(examId, "submitTime IS NOT NULL")
        End Function

        ''' <summary>同 get_submitCount。</summary>
        Public Shared Function submitCount(ByVal examId As String) As Integer
            Return get_submitCount(examId)
        End Function
    End Class
End Namespace
