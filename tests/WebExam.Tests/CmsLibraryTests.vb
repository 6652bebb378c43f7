Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.UserRolesTable
Imports R = Resources.globalization

''' <summary>内容与日志的规则，按页面的用法直接调用 BLL、DAL（数据库是 scripts/start 启动的站点数据库）。</summary>
<Collection("site database")>
Public Class CmsLibraryTests
    ''' <summary>
    ''' The "system" user, looked up once in the shared constructor and passed as the acting
    ''' administrator when the helpers add users and roles.
    ''' </summary>
    Private Shared ReadOnly admin As UserRoleSystem
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Private Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()

    ''' <summary>
    ''' The shared constructor runs once, before the first test of the class. InstallApplication
    ''' runs first so that the install step has completed before the system user is looked up.
    ''' </summary>
    Shared Sub New()
        Install.InstallApplication()
        admin = UserRoleSystem.getInstance("system")
    End Sub

    ''' <summary>新用户 name，role 不为学生时有该角色于范围 rangeId。</summary>
    Private Shared Function user(ByVal name As String, Optional ByVal role As RoleEnumData = RoleEnumData.学生, Optional ByVal rangeId As Long = 0) As UserRoleSystem
        ' Each account is created in department 1 with password "pw", and its name gets the run
        ' suffix so that rows left by earlier runs do not clash with it.
        Assert.True(UserSystem.AddUser(admin, 1, name & run, "pw", "", Nothing, Nothing, name, #1/2/2000#, True, Nothing, Nothing))
        ' A student gets no role row. Any other role is granted only within rangeId, which the
        ' tests set to a subject id.
        If role <> RoleEnumData.学生 Then Assert.True(UserRoleSystem.getInstance(name & run).AddRole(admin, role, rangeId, Nothing))
        Return UserRoleSystem.getInstance(name & run)
    End Function

    ''' <summary>userId 在科目 subjectId 中写的文章。</summary>
    Private Shared Function write(ByVal userId As String, ByVal subjectId As Long) As Content
        ' Article.add is expected to fill file. The content id is read back from the file name
        ' without its extension, so a file named 42.html gives content 42.
        Dim file As String = Nothing
        Assert.True(Article.add(userId & run, "文" & run, subjectId, "正文", file, Nothing))
        Return Content.getInstance(CLng(IO.Path.GetFileNameWithoutExtension(file)), Nothing)
    End Function

    <Fact>
    Public Sub OnlyTheAuthorOrAContentManagerOfTheSubjectMayChangeContent()
        ' A fresh child subject of subject 1 is created. Its id is taken as the last entry of
        ' getChildrenSubject(1), which assumes the newest child is listed last.
        SubjectSystem.addChild(admin, 1, "甲" & run, Nothing)
        Dim a = SubjectTable.getChildrenSubject(1).Last().id
        ' There are three actors: the author, a stranger with no role, and a content manager whose
        ' range covers only subject a.
        Dim writer = user("au"), stranger = user("st"), manager = user("cm", RoleEnumData.cmsManager, a), msg As String = Nothing
        ' One article is written in subject 1, which is outside the manager's range, and one is
        ' written in subject a, which is inside it.
        Dim inOpenTop = write("au", 1), inA = write("au", a)
        ' The second row of the author's article list is expected to have allowed status.
        Assert.Equal(CInt(ContentTable.statusEnum.allowed), CInt(Content.myList("au" & run, Content.contentEnum.Article).Rows(1)("status")))
        ' The stranger is neither the author nor a manager of the subject, so delete fails and
        ' sets msg to the no-power text.
        Assert.False(inOpenTop.delete(stranger, msg))
        Assert.Equal(R.nopower, msg)
        ' update takes a user id rather than an instance. Called with the stranger's id, it is
        ' refused.
        Assert.False(inOpenTop.update("st" & run, "改", "改", Nothing, msg))
        ' The manager's role covers subject a, not subject 1, so the manager cannot change the
        ' status of the article in subject 1.
        Assert.False(inOpenTop.setStatus(manager, ContentTable.statusEnum.denied, msg))
        ' The manager's review list is expected to hold exactly one row, and that row must be by
        ' the author.
        Dim reviewable = Content.reviewList("cm" & run).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("userId"))).ToList()
        Assert.Equal({"au" & run}, reviewable)
        ' Inside its own range the same manager may deny an article.
        Assert.True(inA.setStatus(manager, ContentTable.statusEnum.denied, msg))
        ' msg is cleared so the next check sees only the message that News.add sets.
        msg = Nothing
        ' News uses subject -1. A content manager of a subject may not add news, and the call
        ' fails with the no-power text.
        Assert.False(News.add("cm" & run, "新闻", -1, "正文", Nothing, msg))
        Assert.Equal(R.nopower, msg)
    End Sub

    <Fact>
    Public Sub LogPagesGoBackAndForthInTime()
        ' The base time is in 1990 and is shifted by the run suffix modulo 1000 days, so the log
        ' rows of different runs are unlikely to share timestamps.
        Dim t0 = New Date(1990, 1, 1).AddDays(CInt(run) Mod 1000)
        For i As Integer = 1 To 3
            ' Three entries are written at t0 plus 100, 200 and 300 ms.
            Site.Sql("INSERT INTO log (logTime, message) VALUES (@p0, @p1)", t0.AddMilliseconds(100 * i), "第" & i & "条" & run)
        Next
        ' Paging forward from the 100 ms entry with size 2 returns rows 3 and then 2. The row at
        ' the boundary is left out, and the newest row comes first.
        Dim newer = LogTable.getPage(False, t0.AddMilliseconds(100), 2).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("message")))
        Assert.Equal({"第3条" & run, "第2条" & run}, newer)
        ' Paging backward from the 300 ms entry with size 1 returns only row 2, the nearest older
        ' entry.
        Dim older = LogTable.getPage(True, t0.AddMilliseconds(300), 1).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("message")))
        Assert.Equal({"第2条" & run}, older)
    End Sub
End Class
