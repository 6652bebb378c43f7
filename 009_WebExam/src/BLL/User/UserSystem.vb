Imports MySqlConnector
Imports WebExam.DAL

Namespace BLL.User
    ''' <summary>一个用户的资料。</summary>
    Public Class UserSystem
        Private ReadOnly row As DataRow

        Private Sub New(ByVal row As DataRow)
            Me.row = row
        End Sub

        ''' <summary>用户不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal userId As String) As UserSystem
            Dim t As DataTable = Db.Table("SELECT * FROM users WHERE userId=@p0", userId)
            If t.Rows.Count = 0 Then Return Nothing
            Return New UserSystem(t.Rows(0))
        End Function

        ''' <summary>用户正处在锁定的考试状态。</summary>
        Public ReadOnly Property lockedExamState As Boolean
            Get
                Return CBool(row("lockedExamState"))
            End Get
        End Property

        ''' <summary>用户的阅卷任务；阅卷部分加入前没有任务。</summary>
        Public Function myCheckTask() As MySqlDataReader
            Return Nothing
        End Function
    End Class
End Namespace
