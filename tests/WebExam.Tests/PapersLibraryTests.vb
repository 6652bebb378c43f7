Imports BelvoTia.TestPaperSystem
Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports R = Resources.globalization

''' <summary>
''' 试卷的规则：题库不开放的科目中不能建试卷；只有作者能删除试卷、把它做成练习；题库的试题连同答案与注释放进试卷，删去时一起删去。
''' </summary>
<Collection("site database")>
Public Class PapersLibraryTests
    <Fact>
    Public Sub OnlyStoreUsersCreateAndOnlyTheAuthorDeletesOrShares()
        ' Each test calls InstallApplication itself, so it can run on its own against the shared
        ' site database.
        Install.InstallApplication()
        Dim admin = UserRoleSystem.getInstance("system"), run = SubjectsPagesTests.run, msg As String = Nothing
        ' The new child of subject 1 gets the run suffix so that repeated runs do not collide.
        ' setTestSecure then closes it, which is why a user not added to it is refused below.
        Dim s = SubjectSystem.addChild(admin, 1, "闭" & run, Nothing)
        Assert.True(s.setTestSecure(admin, True, True, Nothing))
        Assert.True(UserSystem.AddUser(admin, 1, "pl" & run, "pw", "", Nothing, Nothing, "pl", #1/2/2000#, True, Nothing, Nothing))
        Dim stranger = UserRoleSystem.getInstance("pl" & run)
        ' The closed subject's id is read back as the last of subject 1's children. This relies on
        ' the newest child being listed last.
        Dim closed = SubjectTable.getChildrenSubject(1).Last().id
        ' Without rights in the subject, addPaper returns Nothing and sets msg to the nopower
        ' text.
        Assert.Null(PaperSystem.addPaper(stranger, "卷", closed, 1, msg))
        Assert.Equal(R.nopower, msg)
        Dim p = PaperSystem.addPaper(admin, "卷" & run, closed, 2, Nothing)
        ' The new paper's folder already holds testpaper.xml, and that file's text contains
        ' whole_1.0.
        Assert.Contains("whole_1.0", IO.File.ReadAllText(IO.Path.Combine(p.folder, "testpaper.xml")))
        ' The stranger is not the author, so making the paper into an exercise fails, and so does
        ' deleting it.
        Assert.False(Exercise.add("pl" & run, p.id, closed, Nothing, msg))
        Assert.False(p.delPaper("pl" & run, msg))
        Assert.Equal(R.nopower, msg)
        Assert.True(p.delPaper("system", Nothing))
    End Sub

    <Fact>
    Public Sub ABankQuestionComesWithItsKeyAndNoteAndLeavesWithThem()
        Install.InstallApplication()
        Dim s = SubjectsPagesTests.Subject("入卷")
        ' The single-choice item has options 1, 2 and 3, and only sB is 1, so its key reads back
        ' as b below.
        Dim one = CLng(Site.Sql("INSERT INTO t0 (subjectId, degree, userId, answerIsPlain, test, xxA, xxB, xxC, sA, sB, sC, sD, sE, sF, note) " &
                                "VALUES (@p0, 2, 'system', 1, '1+1=?', '1', '2', '3', 0, 1, 0, 0, 0, 0, '注'); SELECT LAST_INSERT_ID()", s))
        ' The fill-in key is stored as XML: an outer key worth 1 holds one blank (for=0). Its text
        ' is what getStandedKey returns at index 0.
        Dim fill = CLng(Site.Sql("INSERT INTO t2 (subjectId, degree, userId, answerIsPlain, test, testKey, note) " &
                                 "VALUES (@p0, 1, 'system', 1, '首都是____', '<key score=""1""><key score=""1"" for=""0"">北京</key></key>', '填'); SELECT LAST_INSERT_ID()", s))
        Dim file = IO.Path.Combine(PaperSystem.addPaper(UserRoleSystem.getInstance("system"), "卷", s, 1, Nothing).folder, "testpaper.xml")
        Dim tp = TestPaper.getInstanc(file)
        ' Each bank item goes into a new theme of its own type. appendBankTest is handed the
        ' paper's keys and notes so the key and note are copied along with the question. Scores 5
        ' and 4 give the full score of 9 checked below.
        Dim t = PaperSystem.appendBankTest(tp.themes.appendTheme(TestClassEnum.singleTest, "单选"), tp.getKeys, tp.getNotes, TestClassEnum.singleTest, s, one, 5)
        Dim f = PaperSystem.appendBankTest(tp.themes.appendTheme(TestClassEnum.fillTest, "填空"), tp.getKeys, tp.getNotes, TestClassEnum.fillTest, s, fill, 4)
        Assert.True(tp.save(Nothing))
        ' Reloading from the file shows that the save wrote the question, key and note to disk,
        ' not only to the paper in memory.
        tp = TestPaper.getInstanc(file)
        Assert.Equal({"1", "2", "3"}, tp.getTestById(t.testId).convertToSingleTest.choices.choices)
        Assert.Equal("b", tp.getKeys.getKeyById(t.testId).keyValue)
        Assert.Equal("北京", tp.getKeys.getKeyById(f.testId).getStandedKey()(0))
        Assert.Equal("注", tp.getNotes.getNoteById(t.testId).noteValue)
        Assert.Equal("9", tp.fullScoreNode.fullScore)
        ' removeTest also drops the key and note that share the test's id, while the other
        ' question's note stays.
        tp.removeTest(t.testId)
        Assert.True(tp.save(Nothing))
        tp = TestPaper.getInstanc(file)
        Assert.Null(tp.getKeys.getKeyById(t.testId))
        Assert.Null(tp.getNotes.getNoteById(t.testId))
        Assert.Equal("填", tp.getNotes.getNoteById(f.testId).noteValue)
    End Sub
End Class
