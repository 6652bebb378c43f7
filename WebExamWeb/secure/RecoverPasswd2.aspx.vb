' Second step of password recovery: it takes a user id from the query string, shows it, and on a
' valid postback asks Membership.findPasswordByEmail to recover the password for that id and the
' e-mail typed in. Page_Load runs only on the first request and sends the visitor back to
' RecoverPasswd.aspx when no id is given. BtnFind2_Click reads the same query string again, since
' the form posts back to the same URL, and reports the outcome through the master page.
Imports WebExam.BLL.User

Public Class secure_RecoverPasswd2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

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

    Protected WithEvents TB_userId As System.Web.UI.WebControls.Label
    Protected WithEvents TB_email As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents BtnFind2 As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Casts the master page to Page so BtnFind2_Click can call its displayMsg.
    ''' </summary>
    Public Shadows ReadOnly Property Master() As Page
        Get
            Return CType(MyBase.Master, Page)
        End Get
    End Property
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Dim userid As String = Request.QueryString("userid")
            ' QueryString gives Nothing when the key is missing, and VB's string = treats Nothing
            ' as "", so a missing id and an empty id both redirect; the one-argument Redirect ends
            ' the response, so the lines below do not run.
            If userid = "" Then
                Response.Redirect("RecoverPasswd.aspx")
            End If
            Dim member As Membership = New Membership(userid)

            If member Is Nothing Then
                Response.Write(Resources.globalization.userIsNotExsits)
                Response.End()
                Exit Sub
            End If

            Me.TB_userId.Text = userid

        End If
    End Sub


    Protected Sub BtnFind2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFind2.Click
        '找回密码
        '根据用户名和Email来找回
        If Page.IsValid Then '验证通过执行下面的函数
            Dim userid As String = Request.QueryString("userid")
            Dim email As String = Me.TB_email.Text
            Dim msg As String = Nothing

            If Membership.findPasswordByEmail(userid, email, msg) Then
                Me.Master.displayMsg(Resources.globalization.passwordSended, WebExam.Web.Page.iconType.Success, "logon.aspx")
            Else
                Me.Master.displayMsg(msg, WebExam.Web.Page.iconType.Error)
            End If

        End If

    End Sub
End Class
