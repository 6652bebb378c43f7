Imports BelvoTia.TestPaperSystem
Imports WebExam.BLL.User
Imports WebExam.DAL

Namespace BLL
    ''' <summary>
    ''' 一份试卷：表 paper 中的编号、标题、科目、作者；试卷的文件（testpaper.xml 及答案、注释）在作者的
    ''' Common.Configuration.myPaperScriptPath(作者)/编号/ 中。能使用科目题库的用户可以在科目中建试卷；只有作者可以删除它。
    ''' </summary>
    Public Class PaperSystem
        Private row As DataRow

        Private Sub New(ByVal row As DataRow)
            Me.row = row
        End Sub

        ''' <summary>试卷不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal paperId As Long) As PaperSystem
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

        ''' <summary>试卷的文件夹。</summary>
        Public ReadOnly Property folder As String
            Get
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
            If Not s.canUseStore(roleUser.userId) Then
                msg = Resources.globalization.nopower
                Return Nothing
            End If
            Dim p As PaperSystem = getInstance(PaperTable.add(roleUser.userId, paperName, subjectId, paperType))
            Dim file As String = IO.Path.Combine(p.folder, ePaper.defaultPaperFileName)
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

        ''' <summary>userId 的试卷（编号、标题、科目编号与名称、种类、时间），新的在前。</summary>
        Public Shared Function myList(ByVal userId As String) As DataTable
            Return PaperTable.getList("p.userId=@p0", userId)
        End Function
    End Class
End Namespace
