Imports MySqlConnector

Namespace DAL
    ''' <summary>
    ''' 数据库访问：每次调用打开一个连接；SQL 中的值以 @p0、@p1… 参数传入。
    ''' </summary>
    Friend Module Db
        Friend Function Command(ByVal conn As MySqlConnection, ByVal sql As String, ByVal args As Object()) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, conn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' The connection is already open, and the caller must dispose of it.
        ''' </summary>
        Friend Function Open() As MySqlConnection
            Dim conn As New MySqlConnection(Common.Configuration.ConnectionString)
            conn.Open()
            Return conn
        End Function

        Friend Function Execute(ByVal sql As String, ByVal ParamArray args As Object()) As Integer
            ' Using closes the connection once the command has finished, so each call uses its own
            ' connection.
            Using conn As MySqlConnection = Open()
                Return Command(conn, sql, args).ExecuteNonQuery()
            End Using
        End Function

        Friend Function Scalar(ByVal sql As String, ByVal ParamArray args As Object()) As Object
            Using conn As MySqlConnection = Open()
                Return Command(conn, sql, args).ExecuteScalar()
            End Using
        End Function

        Friend Function Table(ByVal sql As String, ByVal ParamArray args As Object()) As DataTable
            Using conn As MySqlConnection = Open()
                Dim t As New DataTable()
                ' Load reads every row before the connection closes, so the table can still be
                ' used after the method returns.
                t.Load(Command(conn, sql, args).ExecuteReader())
                Return t
            End Using
        End Function

        ''' <summary>按 ids 的先后重写表 table（主键 idColumn）中同级节点的次序 orderNo。</summary>
        Friend Sub setOrder(ByVal table As String, ByVal idColumn As String, ByVal ids As List(Of Long))
            ' Positions start at 1: ids [7, 3, 9] set orderNo 1 on 7, 2 on 3 and 3 on 9. Each row
            ' is a separate Execute call with its own connection.
            For i As Integer = 0 To ids.Count - 1
                Execute("UPDATE " & table & " SET orderNo=@p1 WHERE " & idColumn & "=@p0", ids(i), i + 1)
            Next
        End Sub
    End Module
End Namespace
