Namespace DAL
    ''' <summary>
    ''' 一种试题的表（t0…t5，见 schema.sql）：表名、种类号（test_keypoint.testType）与题目内容的列。
    ''' 各表都有 testId、subjectId、degree、userId、answerIsPlain、note。
    ''' </summary>
    Friend Class TestTableInfo
        ''' <summary>
        ''' The physical table name. It is put into statements directly, so it comes only from the
        ''' fixed entries below.
        ''' </summary>
        Friend ReadOnly name As String
        ''' <summary>
        ''' The test kind stored in test_keypoint.testType, which separates testIds from different
        ''' tables there.
        ''' </summary>
        Friend ReadOnly type As Integer
        ''' <summary>题目内容的列，即 BLL 的 append/update 依次给出的值。</summary>
        Friend ReadOnly columns As String()

        Private Shared ReadOnly tables As New Dictionary(Of Type, TestTableInfo) From {
            {GetType(T0Table), New TestTableInfo("t0", 0, "test,xxA,xxB,xxC,xxD,xxE,xxF,sA,sB,sC,sD,sE,sF")},
            {GetType(T1Table), New TestTableInfo("t1", 1, "test,xxA,xxB,xxC,xxD,xxE,xxF,keyA,keyB,keyC,keyD,sA,sB,sC,sD,sOther")},
            {GetType(T2Table), New TestTableInfo("t2", 2, "test,testKey")},
            {GetType(T3Table), New TestTableInfo("t3", 3, "test,scoreYes,scoreNo")},
            {GetType(T4Table), New TestTableInfo("t4", 4, "test,testKey")},
            {GetType(T5Table), New TestTableInfo("t5", 5, "xxA,xxB,xxC,xxD,sA,sB,sC,sD")}}

        ''' <summary>
        ''' Private, so the six dictionary entries are the only instances. The comma list is split
        ''' once here.
        ''' </summary>
        Private Sub New(ByVal name As String, ByVal type As Integer, ByVal columns As String)
            Me.name = name
            Me.type = type
            Me.columns = columns.Split(","c)
        End Sub

        ''' <summary>表 T0Table…T5Table 的说明。</summary>
        Friend Shared Function [of](ByVal table As Type) As TestTableInfo
            ' A Type that is not one of the six classes throws KeyNotFoundException.
            Return tables(table)
        End Function

        ''' <summary>种类号为 testType（0…5）的表的说明。</summary>
        Friend Shared Function [of](ByVal testType As Integer) As TestTableInfo
            ' First throws InvalidOperationException when no table has this kind, such as 6.
            Return tables.Values.First(Function(t) t.type = testType)
        End Function

        ''' <summary>科目中的试题的条件；keyPointId、degree 小于 0 时不限。参数 @p0 科目、@p1 知识点、@p2 难度。</summary>
        Private ReadOnly Property filter As String
            Get
                ' A negative @p1 or @p2 switches that condition off inside SQL, so count and list
                ' share one statement. The key-point subquery is restricted to this table's kind
                ' because testIds repeat across tables. For example, subject 7 with -1 and degree
                ' 3 matches every test of subject 7 with difficulty 3.
                Return " FROM " & name & " WHERE subjectId=@p0 AND (@p1<0 OR testId IN (SELECT testId FROM test_keypoint WHERE testType=" & type &
                    " AND keyPointId=@p1)) AND (@p2<0 OR degree=@p2)"
            End Get
        End Property

        Friend Function count(ByVal subjectId As Long, ByVal keyPointId As Long, ByVal degree As Integer) As Integer
            Return CInt(Db.Scalar("SELECT COUNT(*)" & filter, subjectId, keyPointId, degree))
        End Function

        ''' <summary>科目中的试题（全部列），按编号排列。</summary>
        Friend Function list(ByVal subjectId As Long, ByVal keyPointId As Long, ByVal degree As Integer) As DataTable
            Return Db.Table("SELECT *" & filter & " ORDER BY testId", subjectId, keyPointId, degree)
        End Function

        ''' <summary>科目中编号为 testId 的试题（没有时为空表），表名为 name。</summary>
        Friend Function getTest(ByVal subjectId As Long, ByVal testId As Long) As DataTable
            ' Also filters by subjectId, so a testId from another subject yields an empty table.
            Dim t As DataTable = Db.Table("SELECT * FROM " & name & " WHERE subjectId=@p0 AND testId=@p1", subjectId, testId)
            ' The result carries the name of the test table it came from.
            t.TableName = name
            Return t
        End Function

        ''' <summary>加一道试题，values 为 columns 各列的值；返回其编号。</summary>
        Friend Function insert(ByVal subjectId As Long, ByVal userId As String, ByVal degree As Byte, ByVal plain As Boolean, ByVal note As String, ByVal values As Object()) As Long
            ' The five fixed values take @p0…@p4, and column i takes @p(i+5). For t3 that is test,
            ' scoreYes, scoreNo at @p5, @p6, @p7. values must therefore have exactly
            ' columns.Length items in column order.
            Dim names As String = String.Join(", ", columns)
            Dim params As String = String.Join(", ", columns.Select(Function(c, i) "@p" & (i + 5)))
            Return CLng(Db.Scalar("INSERT INTO " & name & " (subjectId, userId, degree, answerIsPlain, note, " & names & ") VALUES (@p0, @p1, @p2, @p3, @p4, " &
                params & "); SELECT LAST_INSERT_ID()", New Object() {subjectId, userId, degree, plain, note}.Concat(values).ToArray()))
        End Function

        ''' <summary>改科目中的试题 testId；没有这道试题时返回 False。</summary>
        Friend Function update(ByVal subjectId As Long, ByVal testId As Long, ByVal degree As Byte, ByVal plain As Boolean, ByVal note As String, ByVal values As Object()) As Boolean
            ' Uses the same numbering as insert, with testId at @p1 in place of userId, so the
            ' test's author is never changed.
            Dim sets As String = String.Join(", ", columns.Select(Function(c, i) c & "=@p" & (i + 5)))
            Return Db.Execute("UPDATE " & name & " SET degree=@p2, answerIsPlain=@p3, note=@p4, " & sets & " WHERE subjectId=@p0 AND testId=@p1",
                New Object() {subjectId, testId, degree, plain, note}.Concat(values).ToArray()) > 0
        End Function

        ''' <summary>删除科目中的试题 testId 及其知识点。</summary>
        Friend Sub delete(ByVal subjectId As Long, ByVal testId As Long)
            ' Key-point links are removed only when a test row was actually deleted. A testId from
            ' another subject therefore leaves the links alone.
            If Db.Execute("DELETE FROM " & name & " WHERE subjectId=@p0 AND testId=@p1", subjectId, testId) > 0 Then
                Db.Execute("DELETE FROM test_keypoint WHERE testType=@p0 AND testId=@p1", type, testId)
            End If
        End Sub

        ''' <summary>试题 testId 的知识点：编号与名称。</summary>
        Friend Function keyPoints(ByVal testId As Long) As Dictionary(Of Long, String)
            ' The rows are read in full, then turned into keyPointId → name pairs.
            Return Db.Table("SELECT k.keyPointId, k.keyPoint FROM test_keypoint t JOIN keypoint k ON k.keyPointId=t.keyPointId " &
                "WHERE t.testType=@p0 AND t.testId=@p1 ORDER BY k.keyPointId", type, testId).Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) CLng(r(0)), Function(r) CStr(r(1)))
        End Function

        ''' <summary>试题 testId 的知识点改为 keyPointIds 中属于科目 subjectId 的那些。</summary>
        Friend Sub setKeyPoints(ByVal subjectId As Long, ByVal testId As Long, ByVal keyPointIds As List(Of Long))
            ' Old links are cleared first, then each id is re-added. The INSERT … SELECT from
            ' keypoint finds no row for ids outside the subject, so those are silently dropped.
            ' INSERT IGNORE skips key conflicts.
            Db.Execute("DELETE FROM test_keypoint WHERE testType=@p0 AND testId=@p1", type, testId)
            For Each id As Long In keyPointIds
                Db.Execute("INSERT IGNORE INTO test_keypoint (testType, testId, keyPointId) " &
                    "SELECT @p0, @p1, keyPointId FROM keypoint WHERE keyPointId=@p2 AND subjectId=@p3", type, testId, id, subjectId)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' 试题表 T0Table…T5Table 共有的查询；T 为表的类型（T0Table 等）。
    ''' </summary>
    Public MustInherit Class TestTable(Of T)
        ''' <summary>
        ''' GetType(T) is the concrete marker class, so each of T0Table…T5Table reaches its own
        ''' table entry.
        ''' </summary>
        Friend Shared ReadOnly Property info As TestTableInfo
            Get
                Return TestTableInfo.of(GetType(T))
            End Get
        End Property

        ''' <summary>科目中这种试题的道数。</summary>
        Public Shared Function getCount(ByVal subjectId As Long) As Integer
            ' -1 switches off both the key-point and the difficulty conditions.
            Return info.count(subjectId, -1, -1)
        End Function

        ''' <summary>科目中属于知识点 keyPointId 的这种试题的道数。</summary>
        Public Shared Function getCount(ByVal subjectId As Long, ByVal keyPointId As Long) As Integer
            Return info.count(subjectId, keyPointId, -1)
        End Function

        ''' <summary>科目中难度为 difficulty 的这种试题的道数。</summary>
        Public Shared Function getCount(ByVal subjectId As Long, ByVal difficulty As Byte) As Integer
            Return info.count(subjectId, -1, difficulty)
        End Function

        Public Shared Function getCount(ByVal subjectId As Long, ByVal keyPointId As Long, ByVal difficulty As Byte) As Integer
            ' Both limits apply together; a Byte difficulty is never negative, so difficulty is
            ' always filtered here.
            Return info.count(subjectId, keyPointId, difficulty)
        End Function

        ''' <summary>科目中的这种试题（表的全部列），按编号排列；keyPointId、difficulty 小于 0 时不限。</summary>
        Public Shared Function getTests(ByVal subjectId As Long, ByVal keyPointId As Long, ByVal difficulty As Integer) As DataTable
            ' difficulty is an Integer here, so callers can pass -1 for no limit.
            Return info.list(subjectId, keyPointId, difficulty)
        End Function
    End Class

    ''' <summary>单选题表 t0。</summary>
    Public Class T0Table
        Inherits TestTable(Of T0Table)
    End Class

    ''' <summary>多选题表 t1。</summary>
    Public Class T1Table
        Inherits TestTable(Of T1Table)
    End Class

    ''' <summary>填空题表 t2。</summary>
    Public Class T2Table
        Inherits TestTable(Of T2Table)
    End Class

    ''' <summary>判断题表 t3。</summary>
    Public Class T3Table
        Inherits TestTable(Of T3Table)
    End Class

    ''' <summary>问答题表 t4。</summary>
    Public Class T4Table
        Inherits TestTable(Of T4Table)
    End Class

    ''' <summary>选择题表 t5。</summary>
    Public Class T5Table
        Inherits TestTable(Of T5Table)
    End Class

    ''' <summary>知识点表 keypoint：科目的知识点。</summary>
    Public Class TestKeyWordTable
        ''' <summary>科目的知识点：列 0 编号（Int64），列 1 名称；按编号排列。</summary>
        Public Shared Function getBySubject(ByVal subjectId As Long) As IDataReader
            ' The DataTable is read completely first. CreateDataReader then walks that in-memory
            ' copy, so no database connection stays open for the caller.
            Return Db.Table("SELECT keyPointId, keyPoint FROM keypoint WHERE subjectId=@p0 ORDER BY keyPointId", subjectId).CreateDataReader()
        End Function

        Friend Shared Sub add(ByVal subjectId As Long, ByVal keyPoint As String)
            ' No check is made for an existing key point with the same name.
            Db.Execute("INSERT INTO keypoint (subjectId, keyPoint) VALUES (@p0, @p1)", subjectId, keyPoint)
        End Sub

        ''' <summary>改科目中知识点的名称；没有这个知识点时返回 False。</summary>
        Friend Shared Function rename(ByVal subjectId As Long, ByVal keyPointId As Long, ByVal keyPoint As String) As Boolean
            Return Db.Execute("UPDATE keypoint SET keyPoint=@p2 WHERE subjectId=@p0 AND keyPointId=@p1", subjectId, keyPointId, keyPoint) > 0
        End Function

        ''' <summary>删除科目中的知识点，试题不再属于它；没有这个知识点时返回 False。</summary>
        Friend Shared Function delete(ByVal subjectId As Long, ByVal keyPointId As Long) As Boolean
            If Db.Execute("DELETE FROM keypoint WHERE subjectId=@p0 AND keyPointId=@p1", subjectId, keyPointId) = 0 Then Return False
            ' The links are removed only after the keypoint row is gone. They are matched by
            ' keyPointId alone, across all test kinds.
            Db.Execute("DELETE FROM test_keypoint WHERE keyPointId=@p0", keyPointId)
            Return True
        End Function
    End Class
End Namespace
