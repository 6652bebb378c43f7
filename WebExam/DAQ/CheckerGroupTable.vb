Imports WebExam.DAL

Namespace DAQ
    ''' <summary>阅卷组表 checker_group，见 schema.sql。</summary>
    Public Class CheckerGroupTable
        ''' <summary>
        ''' Mirrors the three columns of checker_group: exam, checker user id and group number.
        ''' </summary>
        Public Class CheckerGroupData
            Public Property examId As String
            Public Property checker As String
            Public Property groupNo As Integer
        End Class

        ''' <summary>userId 在考试 examId 中的阅卷组；不是阅卷人时为 Nothing。</summary>
        Public Shared Function getCheckerGroup(ByVal examId As String, ByVal userId As String, ByRef msg As String) As Integer?
            Dim g As Object = Db.Scalar("SELECT groupNo FROM checker_group WHERE examId=@p0 AND checker=@p1", examId, userId)
            ' A Nothing scalar means userId has no group in this exam and gives a Nothing result;
            ' any other value is converted to Integer.
            Return If(g Is Nothing, Nothing, CType(CInt(g), Integer?))
        End Function

        Public Shared Function deleteGroup(ByVal examId As String, ByRef msg As String) As Boolean
            ' Removes every checker's group for the exam in one statement and returns True
            ' whatever was deleted. addCheckerGroup can then rebuild the groups.
            Db.Execute("DELETE FROM checker_group WHERE examId=@p0", examId)
            Return True
        End Function

        Public Shared Function addCheckerGroup(ByVal examId As String, ByVal checker As String, ByVal groupNo As Integer, ByRef msg As String) As Boolean
            ' If (examId, checker) is a unique key, REPLACE INTO moves an existing checker to the
            ' new groupNo instead of failing.
            Db.Execute("REPLACE INTO checker_group (examId, checker, groupNo) VALUES (@p0, @p1, @p2)", examId, checker, groupNo)
            Return True
        End Function

        ''' <summary>考试的阅卷组：表 checker_group（examId、checker、groupNo），按组排列。</summary>
        Public Shared Function getGroupsByExamId(ByVal examId As String, ByRef msg As String) As TableData.CheckGroupData
            Dim ds As New TableData.CheckGroupData()
            ' Sorted by group, then checker, so the rows of one group are adjacent.
            Dim t As DataTable = Db.Table("SELECT examId, checker, groupNo FROM checker_group WHERE examId=@p0 ORDER BY groupNo, checker", examId)
            ' The table is named checker_group so that callers of CheckGroupData find it under the
            ' name its summary gives.
            t.TableName = "checker_group"
            ds.Tables.Add(t)
            Return ds
        End Function

        ''' <summary>userId 做阅卷人的考试编号，新的在前。</summary>
        Friend Shared Function myExams(ByVal userId As String) As MySqlConnector.MySqlDataReader
            ' CommandBehavior.CloseConnection closes the command's connection when the reader is
            ' closed, so the caller must close or dispose the returned reader. Only exams with
            ' endCheckTask 0 are listed, latest endTime first.
            Return Db.Command(Db.Open(), "SELECT g.examId FROM checker_group g JOIN exam x ON x.examId=g.examId WHERE g.checker=@p0 AND x.endCheckTask=0 ORDER BY x.endTime DESC", {userId}).ExecuteReader(CommandBehavior.CloseConnection)
        End Function
    End Class
End Namespace

Namespace DAQ.TableData
    ''' <summary>阅卷组：表 "checker_group"。</summary>
    Public Class CheckGroupData
        Inherits DataSet
    End Class
End Namespace
