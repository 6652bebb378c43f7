Imports Microsoft.VisualBasic.DateAndTime

Public Class RecoverPasswd
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Only after the page validators pass, sends the entered user id, URL-encoded, to the
    ''' question-based recovery page as its userid query value.
    ''' </summary>
    Protected Sub BtnFind1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFind1.Click
        If Not Page.IsValid Then Return

        Response.Redirect(String.Format("RecoverPasswd1.aspx?userid={0}", Server.UrlEncode(TB_user.Text)))
    End Sub

    ''' <summary>
    ''' Same validation and encoding as BtnFind1, but routes to the second recovery page.
    ''' </summary>
    Protected Sub BtnFind2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFind2.Click
        If Not Page.IsValid Then Return

        Response.Redirect(String.Format("RecoverPasswd2.aspx?userid={0}", Server.UrlEncode(TB_user.Text)))
    End Sub

End Class
