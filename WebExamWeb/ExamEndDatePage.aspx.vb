' Lists the rows that the stored procedure sl_exam_finish returns for a chosen end time and binds
' them to a data grid. Page_Init builds one command and connection for each request. Page_Load
' then sets the connection string, so it must run before any query. The first request queries with
' the current time, and the query button reruns the query with a posted date. Both paths go
' through FillGrid, which opens and closes the shared connection.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports MySqlConnector

Public Class ExamEndDatePage
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState
    Protected WithEvents Label_date As Label
    Protected WithEvents DataGrid2 As DataGrid
    Protected WithEvents BtnQ As Button

    Protected WithEvents sqlConnection As MySqlConnection
    Protected WithEvents cmd As MySqlCommand

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        sqlConnection = New MySqlConnection()

        cmd = New MySqlCommand()

        'cmd
        cmd.CommandText = "sl_exam_finish"
        cmd.CommandType = System.Data.CommandType.StoredProcedure
        cmd.Connection = sqlConnection
        cmd.Parameters.Add(New MySqlParameter("@endTime", MySqlDbType.DateTime))

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Binds the grid straight from a forward-only reader, so DataBind has to finish before the
    ''' reader closes. The Finally block closes the connection even if ExecuteReader or binding
    ''' throws.
    ''' </summary>
    Private Sub FillGrid(ByVal currentSqlCommand As MySqlCommand)

        Dim currentDataReader As MySqlDataReader

        sqlConnection.Open()
        Try
            currentDataReader = currentSqlCommand.ExecuteReader()

            DataGrid2.DataSource = currentDataReader
            DataGrid2.DataBind()
            currentDataReader.Close()
        Finally
            sqlConnection.Close()
        End Try

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        sqlConnection.ConnectionString = Common.Configuration.ConnectionString
        ' Only the first request queries with the current time. Postbacks leave a new query to the
        ' button handler.
        If Not Page.IsPostBack Then
            Dim endTime As DateTime = Now()

            Label_date.Text = endTime.ToString
            cmd.Parameters.Item("@endTime").Value = endTime
            FillGrid(cmd)
        End If

    End Sub
    Private Sub BtnQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnQ.Click
        Dim endTime As DateTime
        Dim dstr As String

        dstr = Request.Form("enddatebox")
        Try
            endTime = DateTime.Parse(dstr)
        Catch ex As FormatException
            ' Exit Sub stops the handler from going on with an unset date if execution continues
            ' after the redirect.
            Response.Redirect("msg.htm?jm=errordateform")
            Exit Sub
        End Try

        ' Dates later than now are clamped. A posted date of tomorrow therefore queries with the
        ' current time, while the label still shows the posted text.
        If endTime > Now() Then
            endTime = Now()
        End If
        Label_date.Text = dstr
        cmd.Parameters.Item("@endTime").Value = endTime

        FillGrid(cmd)
    End Sub

    Protected Sub BtnQ_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnQ.PreRender
        ' The client-side check() must return true before the button posts back.
        BtnQ.Attributes.Add("onclick", "return check();")

    End Sub
End Class
