' Landing page for a logged-in user: it sends anonymous visitors to logon.aspx, lists the user's
' check tasks when a UserSystem instance exists for them and its exam state is not locked, and
' shows the client's IP address.
Imports MySqlConnector
Imports WebExam.BLL.User

Public Class assignment
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents LL_ip As System.Web.UI.WebControls.Label
    Protected WithEvents Repeater_msg As System.Web.UI.WebControls.Repeater
    Protected WithEvents Repeater_check As System.Web.UI.WebControls.Repeater

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#Region "  Web 窗体设计器生成的代码  "


#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim uid As String = getUserId()
        ' Len returns 0 for Nothing as well as "", so both cases count as not logged in.
        If Len(uid) = 0 Then
            Response.Redirect("logon.aspx")
            Exit Sub
        End If

        '//如果有已经开始的作业，就把检查作业情况的列表显示出来，否则隐藏起来
        Dim usys As UserSystem = UserSystem.getInstance(getUserId())
        If Not (usys Is Nothing) AndAlso Not usys.lockedExamState Then
            Dim taskReader As MySqlDataReader
            taskReader = usys.myCheckTask()
            Repeater_check.DataSource = taskReader
            Repeater_check.DataBind()

            ' DataBind has already read every row into Repeater_check.Items, so the reader can be
            ' closed here; Items.Count below then tells whether any task came back.
            If Not (taskReader Is Nothing) Then taskReader.Close()

            If Me.Repeater_check.Items.Count = 0 Then
                Me.Repeater_check.Visible = False
            End If
        End If


        Me.LL_ip.Text = Request.UserHostAddress()

    End Sub

End Class
