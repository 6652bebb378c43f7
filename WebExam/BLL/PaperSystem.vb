Imports BelvoTia.KeyPaperSystem
Imports BelvoTia.NotePaperSystem
Imports BelvoTia.TestPaperSystem
Imports WebExam.BLL.User
Imports WebExam.DAL

Namespace BLL
    ''' <summary>
    ''' 一份试卷：表 paper 中的编号、标题、科目、作者；试卷的文件（testpaper.xml 及答案、注释）在作者的
    ''' Common.Configuration.myPaperScriptPath(作者)/编号/ 中。能使用科目题库的用户可以在科目中建试卷；只有作者可以删除它。
    ''' </summary>
    Public Class PaperSystem
        ''' <summary>
        ''' The paper's row from PaperTable.getList, which every property reads; it is set only in
        ''' the constructor, so an instance keeps the values read when getInstance ran.
        ''' </summary>
        Private row As DataRow

        Private Sub New(ByVal row As DataRow)
            Me.row = row
        End Sub

        ''' <summary>试卷不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal paperId As Long) As PaperSystem
            ' The paper id goes in as parameter @p0 of the filter, and FirstOrDefault gives
            ' Nothing when no row matches instead of throwing.
            Dim r As DataRow = PaperTable.getList("p.paperId=@p0", paperId).Rows.Cast(Of DataRow)().FirstOrDefault()
            Return If(r Is Nothing, Nothing, New PaperSystem(r))
        End Function

        Public ReadOnly Property id As Long
            Get
                Return row("paperId")
            End Get
        End Property

        Public ReadOnly Property title As String
            Get
                Return row("title")
            End Get
        End Property

        ''' <summary>作者。</summary>
        Public ReadOnly Property userId As String
            Get
                Return row("userId")
            End Get
        End Property

        ''' <summary>科目。</summary>
        Public ReadOnly Property subjectId As Long
            Get
                Return row("subjectId")
            End Get
        End Property

        ''' <summary>试卷的文件夹。</summary>
        Public ReadOnly Property folder As String
            Get
                ' The folder is named by the paper id under the author's script path, so paper 42
                ' lands in myPaperScriptPath(author)\42 and neither subject nor title affects
                ' where the files are.
                Return IO.Path.Combine(Common.Configuration.myPaperScriptPath(userId), CStr(id))
            End Get
        End Property

        ''' <summary>
        ''' roleUser 在科目 subjectId 中建一份标题为 paperName 的试卷（paperType 1 标准试卷，2 整页试卷），并写出试卷文件；
        ''' 失败时返回 Nothing，msg 说明原因。
        ''' </summary>
        Public Shared Function addPaper(ByVal roleUser As UserRoleSystem, ByVal paperName As String, ByVal subjectId As Long, ByVal paperType As Integer, ByRef msg As String) As PaperSystem
            Dim s As SubjectSystem = SubjectSystem.getInstance(subjectId)
            If s Is Nothing Then
                msg = Resources.globalization.objnotexist
                Return Nothing
            End If
            ' canUseStore lets everyone in when the subject's test store is open, and otherwise
            ' only its managers and store users.
            If Not s.canUseStore(roleUser.userId) Then
                msg = Resources.globalization.nopower
                Return Nothing
            End If
            ' The row is inserted before any file is written because the folder path needs the new
            ' paper id that PaperTable.add returns.
            Dim p As PaperSystem = getInstance(PaperTable.add(roleUser.userId, paperName, subjectId, paperType))
            Dim file As String = IO.Path.Combine(p.folder, ePaper.defaultPaperFileName)
            ' paperType 2 makes a WholePaper and every other value a TestPaper, the same rule
            ' openFor applies to the stored paperType; the CType gives both branches of If the
            ' common type ePaper.
            Dim paper As ePaper = If(paperType = 2, CType(WholePaper.creatNew(file), ePaper), TestPaper.creatNew(file))
            paper.title = paperName
            paper.getXMLDoc.Save(file)
            Return p
        End Function

        ''' <summary>作者 userId 删除试卷的记录（文件由调用者删除）；不是作者时返回 False。</summary>
        Public Function delPaper(ByVal userId As String, ByRef msg As String) As Boolean
            If userId <> Me.userId Then
                msg = Resources.globalization.nopower
                Return False
            End If
            PaperTable.delete(id)
            Return True
        End Function

        ''' <summary>作者 userId 要编辑的试卷文件（种类 2 为整页试卷，其余为标准试卷）；不是作者时返回 Nothing，msg 说明原因。</summary>
        Public Function openFor(ByVal userId As String, ByRef msg As String) As ePaper
            If userId <> Me.userId Then
                msg = Resources.globalization.nopower
                Return Nothing
            End If
            Dim file As String = IO.Path.Combine(folder, ePaper.defaultPaperFileName)
            ' The class is chosen from the stored paperType by the same rule as addPaper, so a
            ' file is read back by the kind of paper that wrote it.
            Return If(row("paperType") = 2, CType(WholePaper.getInstanc(file), ePaper), TestPaper.getInstanc(file))
        End Function

        ''' <summary>试卷中要编辑的文字：大题 themeId 的、试题 testId 的，都不给时为试卷的（整页试卷为其正文）。</summary>
        Public Shared Function textOf(ByVal paper As ePaper, ByVal themeId As String, ByVal testId As String) As Text
            ' A whole-page paper has only its main body, so themeId and testId are ignored for it.
            If TypeOf paper Is WholePaper Then Return CType(paper, WholePaper).main().getText()
            Dim tp As TestPaper = paper
            ' A theme id wins when both ids are given; CInt throws on text that is not a number.
            If Len(themeId) > 0 Then Return tp.getThemeById(CInt(themeId)).getText()
            ' convertToSingleTest 不查题型，其 textNode 即各种试题的题干
            If Len(testId) > 0 Then Return tp.getTestById(testId).convertToSingleTest().textNode()
            Return tp.getText()
        End Function

        ''' <summary>
        ''' 题库中的一道试题放进试卷：种类 testType（0…5，表 t0…t5）、科目 subjectId 中编号为 testId 的试题，作为一道 score 分的试题
        ''' 加到大题 theme 的末尾，其答案（编号为试卷中的试题编号，满分 score）加到 keys，注释（有时）加到 notes；题库中没有这道题时返回 Nothing。
        ''' 答案：单选、选择题为得分最高的选项字母，多选题为得分最高的答案（选项字母的组合），判断题为“1”（对）或“0”（错），
        ''' 填空题为题库中的 key 元素，问答题为参考答案。
        ''' </summary>
        Public Shared Function appendBankTest(ByVal theme As Theme, ByVal keys As Keys, ByVal notes As Notes, ByVal testType As TestClassEnum,
                                              ByVal subjectId As Long, ByVal testId As Long, ByVal score As Decimal) As Test
            ' TestTableInfo.of picks the table from the enum's integer value, and getTest filters
            ' on subjectId too, so a test of another subject also gives no rows.
            Dim rows As DataRowCollection = TestTableInfo.of(CInt(testType)).getTest(subjectId, testId).Rows
            If rows.Count = 0 Then Return Nothing
            Dim r As DataRow = rows(0), t As Test = Nothing, keyValue As String = Nothing
            Select Case testType
                Case TestClassEnum.singleTest, TestClassEnum.mulTest
                    Dim s As TestSingle = If(testType = TestClassEnum.singleTest, TestSingle.creatNew(theme, score), TestMul.creatNew(theme, score))
                    s.textNode.text = r("test")
                    keyValue = setChoices(s.choices, r, "ABCDEF")
                    ' For multiple-choice tests the key becomes the best of the keyA…keyD columns,
                    ' lowercased: sA=1, sB=3 with keyB "AC" gives "ac"; a NULL key column gives
                    ' "".
                    If testType = TestClassEnum.mulTest Then keyValue = bestOf(r, "ABCD", Function(c) If(IsDBNull(r("key" & c)), "", CStr(r("key" & c)).ToLower()))
                    t = s
                Case TestClassEnum.ChoiceTest
                    Dim c As TestChoice = TestChoice.creatNew(theme, score)
                    keyValue = setChoices(c.choices, r, "ABCD")
                    t = c
                Case TestClassEnum.fillTest
                    Dim f As FillTest = FillTest.creatNew(theme, score)
                    f.textNode.text = r("test")
                    t = f
                Case TestClassEnum.judgeTest
                    Dim j As JudgeTest = JudgeTest.creatNew(theme, score)
                    j.textNode.text = r("test")
                    ' On equal scores "1" wins: scoreYes=2, scoreNo=2 gives "1", while scoreYes=0,
                    ' scoreNo=1 gives "0".
                    keyValue = If(r("scoreYes") >= r("scoreNo"), "1", "0")
                    t = j
                Case TestClassEnum.answer
                    Dim a As AnswerTest = AnswerTest.creatNew(theme, score)
                    a.textNode.text = r("test")
                    keyValue = r("testKey")
                    t = a
            End Select
            ' The Select has no Case Else, so testType must be one of the six kinds handled above
            ' for t to be set.
            t.isPlainText = r("answerIsPlain")
            t.level = r("degree")
            ' A fill test's key is built from its stored key XML and then given the score; every
            ' other kind gets appendKey(True, score) and then its keyValue.
            Dim k As Key = If(testType = TestClassEnum.fillTest, keys.appendKey(CStr(r("testKey"))), keys.appendKey(True, score))
            If testType = TestClassEnum.fillTest Then k.score = score Else k.keyValue = keyValue
            ' The key is linked to the test's id within the paper, not the bank testId, so keys
            ' and notes follow the paper's numbering.
            k.id = t.testId
            If Not IsDBNull(r("note")) AndAlso CStr(r("note")) <> "" Then notes.appendNote(t.testId, r("note"))
            Return t
        End Function

        ''' <summary>选项为 r 中 letters 各列（xxA…）中不空的那些；返回得分（sA…）最高的选项的字母。</summary>
        Private Shared Function setChoices(ByVal choices As ChoiceList, ByVal r As DataRow, ByVal letters As String) As String
            ' given keeps, in the order of letters, only letters whose xx column is neither NULL
            ' nor empty: xxA, xxB, xxD filled and xxC empty give A, B, D.
            Dim given = letters.Where(Function(c) Not IsDBNull(r("xx" & c)) AndAlso CStr(r("xx" & c)) <> "").ToArray()
            choices.choices = given.Select(Function(c) CStr(r("xx" & c))).ToArray()
            ' bestOf sees only the given letters, so a blank option never wins; the winner is
            ' mapped to its index in given, so for A, B, D with D best the result is
            ' choices.keyOf(2).
            Return bestOf(r, New String(given), Function(c) choices.keyOf(Array.IndexOf(given, c)))
        End Function

        ''' <summary>letters 中得分（r 的列 sA…）最高的那个，由 value 给出其答案。</summary>
        Private Shared Function bestOf(ByVal r As DataRow, ByVal letters As String, ByVal value As Func(Of Char, String)) As String
            ' OrderByDescending is stable, so on equal scores the earliest letter wins (sA=sB=2
            ' gives A); First throws when letters is empty, as when every option is blank, and
            ' CDec throws on a NULL score.
            Return value(letters.OrderByDescending(Function(c) CDec(r("s" & c))).First())
        End Function

        ''' <summary>userId 的试卷（编号、标题、科目编号与名称、种类、时间），新的在前。</summary>
        Public Shared Function myList(ByVal userId As String) As DataTable
            Return PaperTable.getList("p.userId=@p0", userId)
        End Function
    End Class
End Namespace
