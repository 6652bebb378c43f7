' Handles the submit of the new-paper form. It checks the title and the subject id from the query
' string, gets the current user's role, and asks PaperSystem.addPaper to create the paper. On
' failure the message returned through msg is shown in L_exmsg. On success a client script reloads
' the parent's right frame, closes the modal and opens the new paper for editing in a new window.
Imports WebExam.WebControls.Pagers
Imports WebExam.BLL

Partial Class exam_editpaper_creatPaper
   Inherits PageBase

    Private Sub tj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tj.Click
        If Not Page.IsValid Then Return
        Dim userId As String = Me.getUserId
        Dim paperName As String = Trim(sjbt.Value)
        If paperName = "" Then Return
        Dim sid = Page.Request.QueryString("id")
        If Len(sid) = 0 Then Return
        Dim subid As Long = -1
        Try
            ' A non-numeric or out-of-range id makes CLng throw; the empty Catch leaves subid at
            ' -1, so the next check returns early.
            subid = CLng(sid)
        Catch ex As Exception

        End Try

        If subid = -1 Then Return
        Dim userRole As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(userId)
        If userRole Is Nothing Then Return
        Me.L_exmsg.Visible = False

        Dim msg As String = Nothing
        Dim paperType As Integer = 1
        If Me.R_z.Checked Then paperType = 2
        Dim p = PaperSystem.addPaper(userRole, paperName, subid, paperType, msg)
        If p Is Nothing Then
            L_exmsg.Visible = True
            L_exmsg.Text = msg
            Return
        End If
        Dim jss = String.Format("parent.rightIframe.location=parent.rightIframe.location;parent.$.modal.close();var newDoc=window.open('loadpaper.aspx?paperid={0}&edit=1');newDoc.focus();", p.id)

        ' The key "kk" keeps the script from being registered twice in one request.
        If Not Page.ClientScript.IsClientScriptBlockRegistered("kk") Then Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "kk", jss, True)

    End Sub

    Private Sub CustomValidatorTitle_ServerValidate(ByVal source As Object, ByVal args As System.Web.UI.WebControls.ServerValidateEventArgs) Handles CustomValidatorTitle.ServerValidate


    End Sub

End Class
