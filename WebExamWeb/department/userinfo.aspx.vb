Imports WebExam.BLL.User
Imports System.Web.UI
Partial Class department_userinfo
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request, so a postback does not reset the controls to the stored
        ' values.
        If Page.IsPostBack = False Then
            Dim userid As String = Request.QueryString("userid")
            ' A missing userid query value is Nothing, which VB compares equal to "", so the page
            ' then stays empty.
            If userid<>"" then
                Dim user As UserSystem = UserSystem.getInstance(userid)
                If Not user Is Nothing Then
                    L_userId.Text = Server.HtmlEncode(userid)
                    TB_userName.Text = user.userName
                    TB_birthday.Text = user.userBirthday.ToShortDateString
                    L_mail.Text = Server.HtmlEncode(user.userEmail)
                    L_mail.NavigateUrl = String.Format("mailto:{0}", user.userEmail)
                    ' The gender list uses "1" for a man and "0" otherwise.
                    If user.userIsMan Then
                        gender.SelectedValue = "1"
                    Else 
                        gender.SelectedValue = "0"
                    End If
                else
                    Response.Write(Server.HtmlEncode(userid) & Resources.globalization.userIsNotExsits)
                    ' Ends the response here, so only the not-found message is sent.
                    Response.End()
                End If
            End If
        End If
    End Sub

End Class
