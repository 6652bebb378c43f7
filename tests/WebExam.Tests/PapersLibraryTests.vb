Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports R = Resources.globalization

''' <summary>试卷的规则：题库不开放的科目中不能建试卷；只有作者能删除试卷、把它做成练习。</summary>
<Collection("site database")>
Public Class PapersLibraryTests
    <Fact>
    Public Sub OnlyStoreUsersCreateAndOnlyTheAuthorDeletesOrShares()
        Install.InstallApplication()
        Dim admin = UserRoleSystem.getInstance("system"), run = SubjectsPagesTests.run, msg As String = Nothing
        Dim s = SubjectSystem.addChild(admin, 1, "闭" & run, Nothing)
        Assert.True(s.setTestSecure(admin, True, True, Nothing))
        Assert.True(UserSystem.AddUser(admin, 1, "pl" & run, "pw", "", Nothing, Nothing, "pl", #1/2/2000#, True, Nothing, Nothing))
        Dim stranger = UserRoleSystem.getInstance("pl" & run)
        Dim closed = SubjectTable.getChildrenSubject(1).Last().id
        Assert.Null(PaperSystem.addPaper(stranger, "卷", closed, 1, msg))
        Assert.Equal(R.nopower, msg)
        Dim p = PaperSystem.addPaper(admin, "卷" & run, closed, 2, Nothing)
        Assert.Contains("whole_1.0", IO.File.ReadAllText(IO.Path.Combine(p.folder, "testpaper.xml")))
        Assert.False(Exercise.add("pl" & run, p.id, closed, Nothing, msg))
        Assert.False(p.delPaper("pl" & run, msg))
        Assert.Equal(R.nopower, msg)
        Assert.True(p.delPaper("system", Nothing))
    End Sub
End Class
