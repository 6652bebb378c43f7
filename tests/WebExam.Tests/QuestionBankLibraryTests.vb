Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports R = Resources.globalization

''' <summary>题库的规则中页面测试没有走到的：别的科目的试题与知识点、ranTest 所用的道数（数据库是 scripts/start 启动的站点数据库）。</summary>
<Collection("site database")>
Public Class QuestionBankLibraryTests
    ''' <summary>
    ''' The system account is loaded once, after installing, and acts as the user in every call.
    ''' </summary>
    Private Shared ReadOnly admin As UserRoleSystem

    Shared Sub New()
        Install.InstallApplication()
        admin = UserRoleSystem.getInstance("system")
    End Sub

    ''' <summary>科目 subjectId 的新知识点的编号。</summary>
    Private Shared Function point(ByVal subjectId As Long, ByVal name As String) As Long
        ' append only reports success, so the new id is read back as the subject's largest
        ' keyPointId.
        Assert.True(New KeyPointSystem(subjectId).append(admin, name, Nothing))
        Return CLng(Site.Sql("SELECT MAX(keyPointId) FROM keypoint WHERE subjectId = @p0", subjectId))
    End Function

    <Fact>
    Public Sub QuestionsAndKeyPointsStayInTheirSubject()
        Dim a = SubjectsPagesTests.Subject("库甲"), b = SubjectsPagesTests.Subject("库乙"), msg As String = Nothing, id As Long
        Dim kpA = point(a, "甲点"), kpB = point(b, "乙点")
        ' A judge question is added in subject a, with knowledge points from both a and b. id
        ' receives the new question's id.
        Assert.True(JudgeTestStore.append("", a, admin, True, 1, "对吗", 1, 0, New List(Of Long) From {kpA, kpB}, id, msg))
        ' Updating through subject b fails with testNotExists, because the question is looked up
        ' within the subject given.
        Assert.False(JudgeTestStore.update("", b, admin, id, True, 1, "对吗", 1, 0, New List(Of Long), msg))
        Assert.Equal(R.testNotExists, msg)
        ' A knowledge point can only be changed through its own subject, so kpA cannot be renamed
        ' through b.
        Assert.False(New KeyPointSystem(b).update(admin, kpA, "改", msg))
        Assert.Equal(R.objnotexist, msg)
        Assert.Equal(1, T3Table.getCount(a, kpA))
        ' Counting by kpB in subject a gives 0, so only kpA's link was kept.
        Assert.Equal(0, T3Table.getCount(a, kpB))
        ' With a degree argument only questions of that degree are counted: 1 for degree 1, 0 for
        ' degree 2.
        Assert.Equal(1, T3Table.getCount(a, kpA, CByte(1)))
        Assert.Equal(0, T3Table.getCount(a, CByte(2)))
        ' Subject -1 matches nothing, so the delete is refused with objnotexist.
        Assert.False(JudgeTestStore.delete(-1, admin, {id.ToString()}, msg))
        Assert.Equal(R.objnotexist, msg)
    End Sub
End Class
