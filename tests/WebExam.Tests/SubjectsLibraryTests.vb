Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.UserRolesTable
Imports R = Resources.globalization

''' <summary>科目的规则，按页面的用法直接调用 BLL（数据库是 scripts/start 启动的站点数据库）。</summary>
<Collection("site database")>
Public Class SubjectsLibraryTests
    ''' <summary>
    ''' The installed "system" user, which acts for every setup call.
    ''' </summary>
    Private Shared ReadOnly admin As UserRoleSystem
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Private Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()

    ''' <summary>
    ''' Runs once before this class's first test: installs the application, then loads the system
    ''' user it relies on.
    ''' </summary>
    Shared Sub New()
        Install.InstallApplication()
        admin = UserRoleSystem.getInstance("system")
    End Sub

    ''' <summary>由 doer 在 parentId（1 为安装时建立的顶层科目）下加科目 name，返回其编号；不能加时为 0，msg 说明原因。</summary>
    Private Shared Function child(ByVal doer As UserRoleSystem, ByVal parentId As Long, ByVal name As String, Optional ByRef msg As String = Nothing) As Long
        ' addChild returns Nothing when refused and leaves the reason in msg. The run suffix is
        ' added to name here.
        If SubjectSystem.addChild(doer, parentId, name & run, msg) Is Nothing Then Return 0
        ' The new subject's id is taken as the last child listed under parentId, so this relies on
        ' newest children being listed last.
        Return SubjectTable.getChildrenSubject(parentId).Last().id
    End Function

    ''' <summary>新用户，有角色 role 于范围 rangeId。</summary>
    Private Shared Function user(ByVal name As String, ByVal role As RoleEnumData, ByVal rangeId As Long) As UserRoleSystem
        Dim msg As String = Nothing
        ' Adds the user to department 1 with its id suffixed, while the display name stays
        ' unsuffixed.
        Assert.True(UserSystem.AddUser(admin, 1, name & run, "pw", "", Nothing, Nothing, name, #1/2/2000#, True, Nothing, Nothing))
        Assert.True(UserRoleSystem.getInstance(name & run).AddRole(admin, role, rangeId, msg))
        ' Loaded again after AddRole, so the returned instance carries the new role.
        Return UserRoleSystem.getInstance(name & run)
    End Function

    <Fact>
    Public Sub OnlyTestManagersOfTheSubjectOrAboveMayChangeIt()
        ' Two sibling subjects under the top level, so rights on one can be tested against the
        ' other.
        Dim a = child(admin, 1, "甲"), b = child(admin, 1, "乙"), msg As String = Nothing
        Dim manager = user("tm", RoleEnumData.testManager, a)
        Dim a1 = child(manager, a, "甲一")
        Assert.NotEqual(0L, a1)
        ' b is outside the manager's range, so the add is refused with the nopower message.
        Assert.Equal(0L, child(manager, b, "乙一", msg))
        Assert.Equal(R.nopower, msg)
        ' Cleared so the next assertion sees the message from setCMSSecure, not the one left from
        ' the previous call.
        msg = Nothing
        ' Adding under a is allowed, yet changing a1's CMS review setting is refused to the same
        ' manager.
        Assert.False(SubjectSystem.getInstance(a1).setCMSSecure(manager, True, msg))
        Assert.Equal(R.nopower, msg)
        ' Refused even for admin because a1 now sits under a.
        Assert.False(SubjectSystem.delPart(admin, a, msg))
        Assert.Equal(R.subjectNotEmpty, msg)
    End Sub

    <Fact>
    Public Sub AClosedStoreIsForItsManagersAndItsStoreUsers()
        Dim a = child(admin, 1, "库"), msg As String = Nothing
        Dim manager = user("sm", RoleEnumData.testManager, a)
        ' A teacher with range 0 and no link to the store.
        user("su", RoleEnumData.teacher, 0)
        Dim s = SubjectSystem.getInstance(a)
        ' While the store is open, the teacher may use it.
        Assert.True(s.canUseStore("su" & run))
        Assert.True(s.setTestSecure(manager, True, False, msg))
        ' A fresh instance confirms the setting was stored, not only held in s.
        Assert.True(SubjectSystem.getInstance(a).testSecure)
        ' Once closed, only the store's managers and listed store users pass.
        Assert.False(s.canUseStore("su" & run))
        Assert.True(s.canUseStore("sm" & run))
        ' A row in store_users is what lists a user for a closed store.
        Site.Sql("INSERT INTO store_users (subjectId, userId) VALUES (@p0, @p1)", a, "su" & run)
        Assert.True(s.canUseStore("su" & run))
    End Sub
End Class
