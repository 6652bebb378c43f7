Partial Class secure_restNewPwd
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On first load both loginId and checkcode must be non-empty, or the data error text is
    ''' written and the page stops. The id is HTML-encoded before display because it comes straight
    ''' from the URL.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Dim userid As String = Request.QueryString("loginId")
            Dim checkcode As String = Request.QueryString("checkcode")
            If (Len(userid) = 0 OrElse Len(checkcode) = 0) Then
                Response.Write(Resources.globalization.dataerror)
                Response.End()
                Return
            End If
            L_userId.Text = Server.HtmlEncode(userid)
        End If
    End Sub

    ''' <summary>
    ''' On postback, loginId and checkcode are read from the query string again, and the new
    ''' password is checked against the mailed code by resetPasswordByMailCode. Success shows a
    ''' message that links to logon.aspx; failure shows the returned message.
    ''' </summary>
    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        If Not Page.IsValid Then Return

        Dim userid As String = Request.QueryString("loginId")
        Dim checkcode As String = Request.QueryString("checkcode")

        Dim newPwd As String = Me.TB_password.Text

        Dim targetUser As WebExam.BLL.User.UserSystem = WebExam.BLL.User.UserSystem.getInstance(userid)

        If (targetUser Is Nothing) Then
            Me.Master.displayMsg(Resources.globalization.userIsNotExsits, WebExam.Web.Page.iconType.error, Nothing, WebExam.Web.Page.buttonType.ok)
            ' An unknown user disables the save button, so the form cannot be submitted again.
            Btn_save.Enabled = False
        Else
            Dim strMsg As String = Nothing
            If (targetUser.resetPasswordByMailCode(newPwd, checkcode, strMsg)) Then
                Me.Master.displayMsg(Resources.globalization.success, WebExam.Web.Page.iconType.success, "logon.aspx", WebExam.Web.Page.buttonType.ok)
            Else
                Me.Master.displayMsg(strMsg, WebExam.Web.Page.iconType.error, Nothing, WebExam.Web.Page.buttonType.ok)
            End If

        End If

    End Sub

End Class
