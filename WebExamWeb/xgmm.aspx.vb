' Lets the signed-in user change their password and, separately, their password question and
' answer, each through its own button and result label. Both handlers take the user id from
' User.Identity.Name and pass the work to a Membership built for that id. Each then shows either a
' localized success text or the error message Membership returned. Page_Load hides both result
' labels only on the first request, so after a postback only the label of the button just used is
' made visible again.
Imports WebExam.BLL.User

Public Class xgmm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "  Web 窗体设计器生成的代码  "


    Protected WithEvents L_userId As System.Web.UI.WebControls.Label
    Protected WithEvents TB_pwd As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator20 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TB_password As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TB_password_cf As System.Web.UI.WebControls.TextBox
    Protected WithEvents CompareValidator1 As System.Web.UI.WebControls.CompareValidator
    Protected WithEvents RequiredFieldValidator4 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents L_msg As System.Web.UI.WebControls.Label
    Protected WithEvents Btn_save As System.Web.UI.WebControls.Button

    Protected WithEvents TB_pwd2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents TB_question As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents TB_answer As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents L_msg2 As System.Web.UI.WebControls.Label
    Protected WithEvents Btn_saveAnswer As System.Web.UI.WebControls.Button

#End Region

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

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Me.L_msg2.Visible = False
            Me.L_msg.Visible = False
        End If


        ' Set on every request, postbacks included, so the label always shows the current login
        ' name.
        Me.L_userId.Text = User.Identity.Name

    End Sub


    Protected Sub Btn_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        '修改密码
        Dim userid As String = User.Identity.Name '取得当前用户ID 
        If userid = "" Then
            ' These server-side checks repeat what the validators enforce on the client, and any
            ' failure sends the user to msg.htm with the datanotvalid code.
            Response.Redirect("msg.htm?jm=datanotvalid", True)
            Exit Sub
        End If

        Dim oldPwd As String = Me.TB_pwd.Text
        If oldPwd = "" Then
            Response.Redirect("msg.htm?jm=datanotvalid", True)
            Exit Sub
        End If

        Dim newPwd As String = Me.TB_password.Text
        Dim newPwd2 As String = Me.TB_password_cf.Text

        If newPwd <> newPwd2 Then
            Response.Redirect("msg.htm?jm=datanotvalid", True)
            Exit Sub
        End If

        ' Runs after the match test because two empty boxes match: newPwd "" and newPwd2 "" pass
        ' the <> check and are rejected only here.
        If newPwd = "" Then
            Response.Redirect("msg.htm?jm=datanotvalid", True)
            Exit Sub
        End If

        Dim errmsg As String = Nothing
        Dim member As Membership = New Membership(userid)

        ' L_msg carries either the localized success text or, on failure, the text ChangePassword
        ' left in errmsg.
        If member.ChangePassword(oldPwd, newPwd, errmsg) Then
            Me.L_msg.Visible = True
            Me.L_msg.Text = Resources.globalization.success
        Else
            Me.L_msg.Visible = True
            Me.L_msg.Text = errmsg
        End If
    End Sub

    Protected Sub Btn_saveAnswer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_saveAnswer.Click
        '修改密码提示问题
        Dim userid As String = User.Identity.Name '取得当前用户ID 

        '//----参数检查----
        Dim pwd2 As String = Me.TB_pwd2.Text
        ' Unlike Btn_save_Click, missing input here just returns without a message, leaving L_msg2
        ' as it was.
        If Len(userid) = 0 OrElse Len(pwd2) = 0 Then
            Exit Sub
        End If

        Dim question As String = Me.TB_question.Value
        Dim answer As String = Me.TB_answer.Value

        If Len(question) = 0 OrElse Len(answer) = 0 Then
            Exit Sub
        End If

        Dim member As Membership = New Membership(userid)

        Dim errmsg As String = Nothing
        ' Made visible before the call so the outcome is shown whether it succeeds or fails.
        Me.L_msg2.Visible = True

        If (member.ChangePasswordQuestionAndAnswer(pwd2, question, answer, errmsg)) Then
            Me.L_msg2.Text = Resources.globalization.success
        Else
            Me.L_msg2.Text = errmsg
        End If


        ' The fields are cleared after either outcome, so a failed attempt has to be typed again
        ' in full.
        Me.TB_pwd2.Text = ""
        Me.TB_question.Value = ""
        Me.TB_answer.Value = ""

    End Sub
End Class
