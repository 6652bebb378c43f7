Imports System.IO
Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports R = Resources.globalization

''' <summary>
''' 部门与用户的规则，按页面的用法直接调用 BLL（数据库是 scripts/start 启动的站点数据库）。
''' 与 LogonTests 同一集合，不同时运行：两者都先安装。
''' </summary>
<Collection("site database")>
Public Class UsersLibraryTests
    ''' <summary>
    ''' The installed system user, which drives every setup call.
    ''' </summary>
    Private Shared ReadOnly admin As UserRoleSystem
    ''' <summary>
    ''' The first department under parent 0, used as the top of the test trees.
    ''' </summary>
    Private Shared ReadOnly top As DepartmentSystem
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Private Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()

    ''' <summary>
    ''' Runs once before this class's first test; install must precede loading the system user and
    ''' the top department.
    ''' </summary>
    Shared Sub New()
        Install.InstallApplication()
        admin = UserRoleSystem.getInstance("system")
        top = DepartmentSystem.getInstance(DepartTable.getChildrenDepart(0, Nothing).First().id)
    End Sub

    Private Shared Function child(ByVal parent As DepartmentSystem, ByVal name As String) As DepartmentSystem
        ' New departments have self-registration and self-editing of profiles turned off.
        Return DepartmentSystem.addChild(admin, idOf(parent), name & run, False, False, Nothing)
    End Function

    ''' <summary>部门编号：level 的最后一项。</summary>
    Private Shared Function idOf(ByVal d As DepartmentSystem) As Long
        ' level lists ids from the top down, separated by commas, so "1,12,15" gives 15.
        Return CLng(d.level.Split(","c).Last())
    End Function

    Private Shared Function names(ByVal d As DepartmentSystem) As String
        ' Children's names in stored order, with the run suffix stripped, for example "乙 丙 丁".
        Return String.Join(" ", d.children().Select(Function(c) c.departName.Replace(run, "")))
    End Function

    Private Shared Function newUser(ByVal userId As String, ByVal d As DepartmentSystem) As UserSystem
        ' Email is derived from the unsuffixed id; the returned instance is loaded after the add.
        Assert.True(UserSystem.AddUser(admin, idOf(d), userId & run, "pw", userId & "@example.org", Nothing, Nothing, userId, #1/2/2000#, True, Nothing, Nothing))
        Return UserSystem.getInstance(userId & run)
    End Function

    <Fact>
    Public Sub DepartmentTreeKeepsOrderAndRefusesToDeleteWhatIsInUse()
        Dim a = child(top, "甲"), msg As String = Nothing
        Dim b = child(a, "乙"), c = child(a, "丙"), d = child(a, "丁")
        Assert.Equal(top.partName & "/甲" & run & "/丙" & run, c.fullName)
        Assert.Equal(idOf(top) & "," & idOf(a) & "," & idOf(c), c.level)
        Assert.Equal("乙 丙 丁", names(a))
        ' 乙 丙 丁 becomes 乙 丁 丙.
        Assert.True(d.moveUp(admin, msg))
        Assert.Equal("乙 丁 丙", names(a))
        ' moveBottom gives 丁 丙 乙, then moveTop of 丙 gives 丙 丁 乙.
        Assert.True(b.moveBottom(admin, msg))
        Assert.True(c.moveTop(admin, msg))
        Assert.Equal("丙 丁 乙", names(a))
        ' Moving down the last child still succeeds, and the order stays the same.
        Assert.True(b.moveDown(admin, msg))
        Assert.Equal("丙 丁 乙", names(a))
        ' The cached tree-menu XML of a's children lists b with child="0".
        Assert.Contains("<item id=""" & idOf(b) & """ text=""乙" & run & """ child=""0""", File.ReadAllText(DepartmentSystem.xmlForTreeMenuCache(idOf(a))))

        ' a still has children, so it cannot be deleted.
        Assert.False(DepartmentSystem.delPart(admin, idOf(a), msg))
        Assert.Equal(R.departNotEmpty, msg)
        newUser("inb", b)
        ' b now holds a user, so it is refused as well.
        Assert.False(DepartmentSystem.delPart(admin, idOf(b), msg))
        Assert.True(DepartmentSystem.delPart(admin, idOf(c), msg))
        Assert.Null(DepartmentSystem.getInstance(idOf(c)))
        ' Deleting 丙 leaves the remaining siblings in order.
        Assert.Equal("丁 乙", names(a))
    End Sub

    <Fact>
    Public Sub OnlyManagersOfTheDepartmentOrAboveMayChangeIt()
        Dim a = child(top, "管"), other = child(top, "外"), msg As String = Nothing
        Dim manager = newUser("mgr", a), plain = newUser("plain", a), stranger = newUser("str", other)
        ' The department manager role is granted over a only.
        Assert.True(UserRoleSystem.getInstance("mgr" & run).AddRole(admin, DAL.UserRolesTable.RoleEnumData.departmentManager, idOf(a), msg))
        Dim mgr = UserRoleSystem.getInstance("mgr" & run)

        Dim sub1 = DepartmentSystem.addChild(mgr, idOf(a), "下" & run, False, False, msg)
        Assert.NotNull(sub1)
        Assert.True(sub1.updateName(mgr, "下级" & run, msg))
        Assert.True(plain.resetPassword(mgr, "new", msg))
        ' Above the manager's range, adding is refused with nopower.
        Assert.Null(DepartmentSystem.addChild(mgr, idOf(top), "越" & run, False, False, msg))
        Assert.Equal(R.nopower, msg)
        ' Cleared so the next check reads the message from updateName.
        msg = Nothing
        Assert.False(other.updateName(mgr, "x", msg))
        Assert.Equal(R.nopower, msg)
        ' The stranger is in other, outside the manager's range, so every change to that user is
        ' refused.
        Assert.False(stranger.resetPassword(mgr, "x", msg))
        Assert.False(UserSystem.delUser(mgr, "str" & run, msg))
        Assert.False(stranger.updatePartId(mgr, idOf(a), msg))
        ' A user without a role cannot add a department, even in its own.
        Assert.Null(DepartmentSystem.addChild(UserRoleSystem.getInstance("plain" & run), idOf(a), "无" & run, False, False, msg))
        Assert.False(DepartmentSystem.deleteAllCacheFile("mgr" & run, msg))
        ' Within range, the manager may delete a user, after which no instance can be loaded.
        Assert.True(UserSystem.delUser(mgr, "plain" & run, msg))
        Assert.Null(UserSystem.getInstance("plain" & run))
    End Sub

    <Fact>
    Public Sub SelfRegistrationOnlyWhereTheDepartmentAllowsIt()
        Dim a = child(top, "注"), msg As String = Nothing
        ' The department was created with self-registration off.
        Assert.False(UserSystem.register(idOf(a), "reg" & run, "pw", "r@example.org", "q", "a", "注册", #1/2/2000#, False, msg))
        Assert.Equal(R.selfRegClosed, msg)
        ' Sets the alias, turns self-registration on, leaves self-editing off, and gives 30 days
        ' of validity.
        Assert.True(a.updateSelfRegAndSelfModifyProfile(admin, "自助", True, False, 30, msg))
        Assert.True(UserSystem.register(idOf(a), "reg" & run, "pw", "r@example.org", "q", "a", "注册", #1/2/2000#, False, msg))
        Dim user As UserTable.userSecure = Nothing
        UserTable.getUser("reg" & run, user, msg)
        ' Expiry lands about 30 days ahead, within 0.1 day either side.
        Assert.InRange(user.lifeToDate.Value, Now.AddDays(29.9), Now.AddDays(30.1))
        ' Registering the same id again is refused, with the id in the message.
        Assert.False(UserSystem.register(idOf(a), "reg" & run, "pw", "", "", "", "", #1/2/2000#, False, msg))
        Assert.Equal(String.Format(R.userIdUsed, "reg" & run), msg)
        Assert.Contains(DepartmentSystem.selfRegDeparts(), Function(d) d.id = idOf(a) AndAlso d.aliasName = "自助")

        ' 部门不允许时不能自己改资料
        Assert.False(UserSystem.getInstance("reg" & run).upBaseInfoByself("改", True, #1/2/2000#, "x@example.org", msg))
        Dim created As New List(Of String)
        ' Creates b{run}_1 to b{run}_3 and records each id in created.
        Assert.True(UserSystem.addUsers(admin, idOf(a), "b" & run & "_", 1, 3, "pw", True, Nothing, created, msg))
        Assert.Equal(3, created.Count)
        ' _3 already exists, so the batch reports failure, yet _4 is still created and appended to
        ' the same list.
        Assert.False(UserSystem.addUsers(admin, idOf(a), "b" & run & "_", 3, 4, "pw", True, Nothing, created, msg))
        Assert.Equal("b" & run & "_4", created.Last())
    End Sub

    <Fact>
    Public Sub PasswordQuestionAndAnswer()
        Dim a = child(top, "密"), msg As String = Nothing, pwd As String = Nothing
        newUser("pwu", a)
        Dim m As New Membership("pwu" & run)
        ' The current password must match before the question and answer change.
        Assert.False(m.ChangePasswordQuestionAndAnswer("wrong", "猫叫什么", "咪咪", msg))
        Assert.True(m.ChangePasswordQuestionAndAnswer("pw", "猫叫什么", "咪咪", msg))
        Assert.Equal("猫叫什么", m.getPwdQuestion(msg))
        Assert.False(m.findPasswordByAnswer("旺财", pwd, msg))
        ' A correct answer returns the current password itself.
        Assert.True(m.findPasswordByAnswer("咪咪", pwd, msg))
        Assert.Equal("pw", pwd)
    End Sub
End Class
