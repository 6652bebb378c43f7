Imports System.IO
Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAL.ContentTable

Namespace BLL
    ''' <summary>
    ''' 一条内容（文章、新闻、练习）：标题、作者、所在科目、审核状态；文章与新闻的正文是 data/cms/ 下的一个文件。
    ''' 在须审核后发布的科目（cmsSecure）中，新加或改过的内容待审核，其余的直接发布。作者可以修改、删除自己的内容；
    ''' 系统管理员或范围含该科目（或其上级科目）的内容管理员可以修改、删除、审核（新闻不在科目中：须范围含全部）。
    ''' </summary>
    Public Class Content
        ''' <summary>
        ''' Stored as a number in the kind column; delete compares it to choose whether an exercise
        ''' folder is removed too.
        ''' </summary>
        Public Enum contentEnum
            Article = 1
            News = 2
            myExercise = 3
        End Enum

        ''' <summary>
        ''' Every property reads this row; update and setStatus write to the table but do not
        ''' refresh it, so subject keeps its old value on this object.
        ''' </summary>
        Private row As DataRow

        ''' <summary>内容不存在时返回 Nothing，msg 说明原因。</summary>
        Public Shared Function getInstance(ByVal id As Long, ByRef msg As String) As Content
            ' msg is only set on failure.
            Dim c As Content = load(Of Content)(id)
            If c Is Nothing Then msg = Resources.globalization.objnotexist
            Return c
        End Function

        ''' <summary>内容 id 读作 T；不存在时为 Nothing。不分内容的种类。</summary>
        Protected Shared Function load(Of T As {Content, New})(ByVal id As Long) As T
            Dim row As DataRow = ContentTable.getContent(id)
            ' Shared by the subclasses through New T; the kind is not checked, so News.getInstance
            ' on an article id gives a News object.
            Return If(row Is Nothing, Nothing, New T With {.row = row})
        End Function

        Public ReadOnly Property subject As String
            Get
                Return row("subject")
            End Get
        End Property

        ''' <summary>正文的文件。</summary>
        Public ReadOnly Property fullFile As String
            Get
                ' The file name is the content id plus .html, e.g. id 42 gives 42.html in the cms
                ' folder.
                Return file(row("contentId"))
            End Get
        End Property

        ''' <summary>正文。</summary>
        Public ReadOnly Property content As String
            Get
                ' The file is read on every access; nothing is cached.
                Return IO.File.ReadAllText(fullFile)
            End Get
        End Property

        ''' <summary>由 userId 改标题与正文；改后的状态同新加的内容。htmlName 为正文的文件名。</summary>
        Public Function update(ByVal userId As String, ByVal subject As String, ByVal content As String, ByRef htmlName As String, ByRef msg As String) As Boolean
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If doer Is Nothing Then msg = Resources.globalization.userIsNotExsits
            ' A missing user sets msg and returns False before canChange runs, since OrElse stops
            ' at the first True.
            If doer Is Nothing OrElse Not canChange(doer, msg) Then Return False
            ' Status is worked out again from the subject, so an edited item in a subject that
            ' needs review goes back to waiting.
            ContentTable.update(row("contentId"), subject, newStatus(row("subjectId")))
            ' The same id-based file is overwritten, so htmlName stays the same as before.
            htmlName = save(row("contentId"), content)
            Return True
        End Function

        Public Function delete(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            If Not canChange(doer, msg) Then Return False
            ' The row goes first, then the body file, then for exercises the whole exercise
            ' folder, recursively.
            ContentTable.delete(row("contentId"))
            IO.File.Delete(fullFile)
            ' 练习的试卷在 Exercise.add 复制到的文件夹里
            If row("kind") = contentEnum.myExercise Then Directory.Delete(Common.Configuration.folder("exercise", CStr(row("contentId"))), True)
            Return True
        End Function

        ''' <summary>审核：由系统管理员或管理本科目的内容管理员设置状态。</summary>
        Public Function setStatus(ByVal doer As UserRoleSystem, ByVal status As statusEnum, ByRef msg As String) As Boolean
            ' Only managers pass here; being the author is not enough to review.
            If Not SubjectSystem.canManageContent(doer, row("subjectId"), msg) Then Return False
            ContentTable.setStatus(row("contentId"), status)
            Return True
        End Function

        ''' <summary>作者本人，或能管理本科目内容的人。</summary>
        Private Function canChange(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            ' The manager check, and so any msg it sets, runs only when doer is not the author.
            Return doer.userId = CStr(row("userId")) OrElse SubjectSystem.canManageContent(doer, row("subjectId"), msg)
        End Function

        ''' <summary>userId 的 kind 内容，新的在前。</summary>
        Public Shared Function myList(ByVal userId As String, ByVal kind As contentEnum) As DataTable
            ' Values bind to @p0 and @p1 in order; kind is passed as its integer value.
            Return ContentTable.getList("userId=@p0 AND kind=@p1", userId, CInt(kind))
        End Function

        ''' <summary>userId 可以审核的全部内容，新的在前。</summary>
        Public Shared Function reviewList(ByVal userId As String) As DataTable
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(userId)
            ' The filter TRUE takes every content row before permissions are checked one by one.
            Dim t As DataTable = ContentTable.getList("TRUE")
            ' Select() returns a separate array, so marking rows deleted inside the loop does not
            ' disturb it; AcceptChanges then removes them from the returned table.
            For Each r As DataRow In t.Select()
                ' When the user does not exist, every row is removed and the table comes back
                ' empty.
                If doer Is Nothing OrElse Not SubjectSystem.canManageContent(doer, r("subjectId"), Nothing) Then r.Delete()
            Next
            t.AcceptChanges()
            Return t
        End Function

        ''' <summary>userId 在科目 subjectId 中加一条 kind 的内容；htmlName 为正文的文件名。</summary>
        Friend Shared Function add(ByVal kind As contentEnum, ByVal userId As String, ByVal subject As String, ByVal subjectId As Long, ByVal content As String, ByRef htmlName As String, ByRef msg As String) As Boolean
            If UserRoleSystem.getInstance(userId) Is Nothing Then
                msg = Resources.globalization.userIsNotExsits
                Return False
            End If
            ' The row is inserted first to get its id, and the body file is named after that id.
            htmlName = save(ContentTable.add(kind, userId, subject, subjectId, newStatus(subjectId)), content)
            Return True
        End Function

        Friend Shared Function newStatus(ByVal subjectId As Long) As statusEnum
            Dim s As SubjectSystem = SubjectSystem.getInstance(subjectId)
            ' A subject that cannot be found, or one without cmsSecure, gives allowed.
            Return If(s IsNot Nothing AndAlso s.cmsSecure, statusEnum.waiting, statusEnum.allowed)
        End Function

        Private Shared Function file(ByVal id As Long) As String
            Return Common.Configuration.folder("cms") & id & ".html"
        End Function

        ''' <summary>写正文文件（UTF-8），返回其文件名。</summary>
        Private Shared Function save(ByVal id As Long, ByVal content As String) As String
            ' Overwrites any existing file for this id.
            IO.File.WriteAllText(file(id), content, Text.Encoding.UTF8)
            Return Path.GetFileName(file(id))
        End Function
    End Class

    ''' <summary>新闻：不在科目中（subjectId 为 -1），由系统管理员或范围含全部的内容管理员发布。</summary>
    Public Class News
        Inherits Content

        ''' <summary>不存在时返回 Nothing；不分内容的种类。</summary>
        Public Overloads Shared Function getInstance(ByVal id As Long) As News
            Return load(Of News)(id)
        End Function

        Public Shared Function add(ByVal userId As String, ByVal subject As String, ByVal subjectId As Long, ByVal content As String, ByRef htmlName As String, ByRef msg As String) As Boolean
            Dim doer As UserRoleSystem = UserRoleSystem.getInstance(userId)
            ' When the user does not exist, the permission check is skipped and Content.add
            ' reports the missing user instead.
            If doer IsNot Nothing AndAlso Not SubjectSystem.canManageContent(doer, subjectId, msg) Then Return False
            Return BLL.Content.add(contentEnum.News, userId, subject, subjectId, content, htmlName, msg)
        End Function

        ''' <summary>已发布的新闻，新的在前。</summary>
        Public Shared Function publicList() As DataTable
            ' Only news whose status is allowed; waiting items are left out.
            Return ContentTable.getList("kind=@p0 AND status=@p1", CInt(contentEnum.News), CInt(statusEnum.allowed))
        End Function
    End Class

    ''' <summary>文章：用户写在一个栏目（科目）中。</summary>
    Public Class Article
        Inherits Content

        ''' <summary>不存在时返回 Nothing；不分内容的种类。</summary>
        Public Overloads Shared Function getInstance(ByVal id As Long) As Article
            Return load(Of Article)(id)
        End Function

        ''' <summary>outId 为正文的文件名（编号.html）。</summary>
        Public Shared Function add(ByVal userId As String, ByVal subject As String, ByVal subjectId As Long, ByVal content As String, ByRef outId As String, ByRef msg As String) As Boolean
            ' Unlike News.add, no subject permission is checked; only the user's existence is,
            ' inside Content.add.
            Return BLL.Content.add(contentEnum.Article, userId, subject, subjectId, content, outId, msg)
        End Function
    End Class
End Namespace
