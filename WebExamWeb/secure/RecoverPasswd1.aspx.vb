Imports Microsoft.VisualBasic.DateAndTime

Partial Class RecoverPasswd1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs only on first load: it looks up the member from the userid query value and fills the
    ''' question label and the user id box from it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then
            Dim userId As String
            Dim member As WebExam.BLL.User.Membership

            userId = Request.QueryString("userid")
            ' A missing userid compares equal to the empty string too, so both cases send the
            ' visitor back to the entry page.
            If (userId = "") Then
                Response.Redirect("RecoverPasswd.aspx")
            End If

            member = New WebExam.BLL.User.Membership(userId)
            If (member Is Nothing) Then
                Response.Write(Resources.globalization.userIsNotExsits)
                Response.End()
            End If

            Dim strError As String = Nothing
            Dim strQuestion As String = member.getPwdQuestion(strError)
            ' An empty question means the lookup failed, so the error text set through strError is
            ' written and the response stops.
            If Len(strQuestion) = 0 Then
                Response.Write(strError)
                Response.End()
                Return
            End If

            L_question.Text = strQuestion
            TB_userId.Text = userId

        End If

    End Sub

    ''' <summary>
    ''' The member is rebuilt from the query string, not from TB_userId. A correct answer puts the
    ''' password returned through sPass into the success message and clears the answer box;
    ''' otherwise strError is shown.
    ''' </summary>
    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click


        Dim userId As String
        userId = Request.QueryString("userid")
        Dim member As WebExam.BLL.User.Membership = New WebExam.BLL.User.Membership(userId)
        Dim sAnswer As String = Me.TB_answer.Value
        Dim sPass As String = Nothing
        Dim strError As String = Nothing

        If (member.findPasswordByAnswer(sAnswer, sPass, strError)) Then
            Me.Master.displayMsg(String.Format(Resources.globalization.passwordFound, sPass), WebExam.Web.Page.iconType.success, Nothing, WebExam.Web.Page.buttonType.ok)
            TB_answer.Value = ""
        Else
            Me.Master.displayMsg(strError, WebExam.Web.Page.iconType.error, Nothing, WebExam.Web.Page.buttonType.ok)
        End If

    End Sub
End Class
