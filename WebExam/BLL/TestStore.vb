Imports WebExam.BLL.User
Imports WebExam.DAL
Imports WebExam.DAQ.TableData

Namespace BLL
    ''' <summary>
    ''' 一种试题的题库：TTable 为其表（T0Table…T5Table），TData 为 getByTestId 给出的数据（一个与表同名的表）。
    ''' 题库的试题由能管理该科目的人（系统管理员或范围含该科目或其上级科目的题库管理员）读取、添加、修改和删除；
    ''' 不能时 msg 为原因（科目不存在、没有权限）。试题的知识点只取属于该科目的。
    ''' </summary>
    Public MustInherit Class TestStore(Of TData As {DataSet, New}, TTable)
        ''' <summary>
        ''' Fixed per instance and used only by getByTestId; the shared methods take subjectId as an
        ''' argument instead.
        ''' </summary>
        Private ReadOnly subjectId As Long

        Protected Sub New(ByVal subjectId As Long)
            Me.subjectId = subjectId
        End Sub

        ''' <summary>
        ''' Shared, so instance and shared methods use the same table, resolved from the type
        ''' argument TTable on each access.
        ''' </summary>
        Private Shared ReadOnly Property table As TestTableInfo
            Get
                ' TestTableInfo.of(Type) maps the table class to its table info; PaperSystem
                ' reaches the same info through TestTableInfo.of with the enum's integer.
                Return TestTableInfo.of(GetType(TTable))
            End Get
        End Property

        ''' <summary>本科目中的试题 testId（不在本科目中时，data 中的表没有行）及其知识点（编号与名称）。</summary>
        Public Function getByTestId(ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByRef data As TData, ByRef keyPoints As Dictionary(Of Long, String), ByRef msg As String) As Boolean
            ' Reading a test needs management rights, not just canUseStore.
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            ' The New constraint on TData allows creating the typed DataSet; when the check above
            ' fails, data and keyPoints are left as the caller passed them.
            data = New TData()
            data.Tables.Add(table.getTest(subjectId, testId))
            ' Key points are fetched by testId even when the test row was not found in this
            ' subject.
            keyPoints = table.keyPoints(testId)
            ' Returns True even when no test was found; callers see that from an empty table in
            ' data.
            Return True
        End Function

        ''' <summary>删除科目中编号为 testIds 的试题（不在科目中的编号不删）。</summary>
        Public Shared Function delete(ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testIds As String(), ByRef msg As String) As Boolean
            ' One permission check covers the whole list.
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            For Each id As String In testIds
                ' CLng throws on an id that is not a number, and the ids before it in the list are
                ' already deleted by then.
                table.delete(subjectId, CLng(id))
            Next
            ' True means the permission check passed, not that any row was deleted.
            Return True
        End Function

        ''' <summary>空的选填文字存为 NULL。</summary>
        Private Shared Function blankAsNull(ByVal value As Object) As Object
            ' Only the empty String becomes Nothing, so "" gives Nothing while "B" and a score of
            ' 0D come back as they are.
            Return If(TypeOf value Is String AndAlso CStr(value) = "", Nothing, value)
        End Function

        ''' <summary>加一道试题：values 为表的题目内容各列的值；testId 为新试题的编号。</summary>
        Protected Shared Function appendTest(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte,
                                             ByVal values As Object(), ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' Permission is checked against the subjectId argument, so an instance's own subjectId
            ' plays no part here.
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            ' values must follow the order of the table's content columns; insert returns the new
            ' test's id, which is written to testId.
            testId = table.insert(subjectId, roleUser.userId, level, answerIsPlain, note, values.Select(AddressOf blankAsNull).ToArray())
            ' Key points are set after the insert because they need the new test id.
            table.setKeyPoints(subjectId, testId, keyPointIds)
            Return True
        End Function

        ''' <summary>改科目中的试题 testId；不在科目中时 msg 为“试题不存在”。</summary>
        Protected Shared Function updateTest(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte,
                                             ByVal values As Object(), ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            ' On a False return key points are left untouched, since the method returns before
            ' setKeyPoints.
            If Not table.update(subjectId, testId, level, answerIsPlain, note, values.Select(AddressOf blankAsNull).ToArray()) Then
                ' testNotExists is set only for a missing test; a permission failure keeps the
                ' message canManage gave.
                msg = Resources.globalization.testNotExists
                Return False
            End If
            ' Key points are replaced only after the row update succeeded.
            table.setKeyPoints(subjectId, testId, keyPointIds)
            Return True
        End Function
    End Class

    ''' <summary>单选题（表 t0）：题干，选项 A…F（A、B 必填），选各项所得的分值。</summary>
    Public Class SingleTestStore
        Inherits TestStore(Of T0Data, T0Table)

        ''' <summary>
        ''' The subjectId fixes which subject getByTestId reads from.
        ''' </summary>
        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String, ByVal f As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal, ByVal sE As Decimal, ByVal sF As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' 13 values: stem, options a…f, scores sA…sF; with a, b, c filled and d, e, f empty,
            ' the three blank options become Nothing through blankAsNull while all six scores are
            ' kept.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {test, a, b, c, d, e, f, sA, sB, sC, sD, sE, sF}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String, ByVal f As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal, ByVal sE As Decimal, ByVal sF As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            ' Same value order as append, so the same columns are written.
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {test, a, b, c, d, e, f, sA, sB, sC, sD, sE, sF}, keyPointIds, msg)
        End Function
    End Class

    ''' <summary>多选题（表 t1）：题干，选项 A…F，答案（选项字母的组合）A…D 及其分值，其他答案的分值。</summary>
    Public Class MulTestStore
        Inherits TestStore(Of T1Data, T1Table)

        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String, ByVal f As String,
                                      ByVal keyA As String, ByVal keyB As String, ByVal keyC As String, ByVal keyD As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal, ByVal sOther As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' 16 values: stem, options a…f, keyA…keyD, the scores sA…sD of those keys, then
            ' sOther; appendBankTest takes the key with the highest of sA…sD as the paper's
            ' answer.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {test, a, b, c, d, e, f, keyA, keyB, keyC, keyD, sA, sB, sC, sD, sOther}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String, ByVal f As String,
                                      ByVal keyA As String, ByVal keyB As String, ByVal keyC As String, ByVal keyD As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal, ByVal sOther As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {test, a, b, c, d, e, f, keyA, keyB, keyC, keyD, sA, sB, sC, sD, sOther}, keyPointIds, msg)
        End Function
    End Class

    ''' <summary>填空题（表 t2）：题干与答案（KeyPaperSystem 的 key 元素的 XML）。</summary>
    Public Class FillTestStore
        Inherits TestStore(Of T2Data, T2Table)

        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal keyXml As String, ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' keyXml is stored as given; appendBankTest later builds a fill test's key from the
            ' stored key XML.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {test, keyXml}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal keyXml As String, ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {test, keyXml}, keyPointIds, msg)
        End Function
    End Class

    ''' <summary>判断题（表 t3）：题干，答“对”与答“错”所得的分值。</summary>
    Public Class JudgeTestStore
        Inherits TestStore(Of T3Data, T3Table)

        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal scoreYes As Decimal, ByVal scoreNo As Decimal, ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' appendBankTest compares these two scores, and equal scores make "right" (1) the
            ' answer.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {test, scoreYes, scoreNo}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal scoreYes As Decimal, ByVal scoreNo As Decimal, ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            ' The scores are stored as given; nothing here requires either to be above zero.
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {test, scoreYes, scoreNo}, keyPointIds, msg)
        End Function
    End Class

    ''' <summary>问答题（表 t4）：题干与参考答案。</summary>
    Public Class AnswerTestStore
        Inherits TestStore(Of T4Data, T4Table)

        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal key As String, ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' key is the reference answer that appendBankTest copies as the key value.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {test, key}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte, ByVal test As String,
                                      ByVal key As String, ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {test, key}, keyPointIds, msg)
        End Function
    End Class

    ''' <summary>选择题（表 t5）：没有题干，选项 A…D（A、B 必填）及选各项所得的分值。</summary>
    Public Class ChoiceTestStore
        Inherits TestStore(Of T5Data, T5Table)

        Public Sub New(ByVal subjectId As Long)
            MyBase.New(subjectId)
        End Sub

        Public Shared Function append(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal answerIsPlain As Boolean, ByVal level As Byte,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef testId As Long, ByRef msg As String) As Boolean
            ' No stem, so values start at option a: 8 values, options a…d then scores sA…sD.
            Return appendTest(note, subjectId, roleUser, answerIsPlain, level, {a, b, c, d, sA, sB, sC, sD}, keyPointIds, testId, msg)
        End Function

        Public Shared Function update(ByVal note As String, ByVal subjectId As Long, ByVal roleUser As UserRoleSystem, ByVal testId As Long, ByVal answerIsPlain As Boolean, ByVal level As Byte,
                                      ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String,
                                      ByVal sA As Decimal, ByVal sB As Decimal, ByVal sC As Decimal, ByVal sD As Decimal,
                                      ByVal keyPointIds As List(Of Long), ByRef msg As String) As Boolean
            ' Only the option and score columns change; there is no stem to update.
            Return updateTest(note, subjectId, roleUser, testId, answerIsPlain, level, {a, b, c, d, sA, sB, sC, sD}, keyPointIds, msg)
        End Function
    End Class
End Namespace
