' Admin page that reads and edits the SMTP settings in the application's web.config, stores the
' uKeyPort app setting, sends a test mail and saves an uploaded file under the application root.
' On first load it fills the text boxes from the system.net/mailSettings group and from
' appSettings. The test and save handlers both parse the mail server box as "host:port", falling
' back to port 25. Saving with a blank password box reuses the stored password through
' GetStoredMailPassword, so an existing password is not erased.
Imports System.IO
Imports System.Net.Configuration
Imports System.Web
Imports System.Web.Configuration


Partial Class secure_onlysystem_config
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' The configuration is opened at the application path, so each first load re-reads the
            ' current web.config values.
            Dim config As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration(System.Web.HttpContext.Current.Request.ApplicationPath)
            Dim section As MailSettingsSectionGroup = CType(config.GetSectionGroup("system.net/mailSettings"), MailSettingsSectionGroup)
            If Not section Is Nothing Then
                ' Host and port are joined as "host:port" because the test and save handlers split
                ' this same box on the colon to get them back.
                TB_mailServer.Text = section.Smtp.Network.Host & ":" & section.Smtp.Network.Port
                ' RequiredFieldValidator4 is enabled only when web.config holds no password; once
                ' one is stored, leaving the field blank is allowed and keeps it.
                RequiredFieldValidator4.Enabled = String.IsNullOrEmpty(section.Smtp.Network.Password)
                TB_userId.Text = section.Smtp.Network.UserName
                TB_send.Text = section.Smtp.From
            End If
            TB_port.Text = WebExam.Common.Utilities.Config.GetSetting("uKeyPort")
        End If
    End Sub

    Protected Sub Btn_saveLockPort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_saveLockPort.Click
        If Page.IsValid Then
            L_msg.Visible = False
            ' Only appSettings/uKeyPort changes in web.config, and ASP.NET normally restarts the
            ' application when that file changes.
            WebExam.Common.Utilities.Config.SetSetting("uKeyPort", TB_port.Text)
            ' Refreshing the cached appSettings section makes later ConfigurationManager reads in
            ' this process see the new value.
            System.Configuration.ConfigurationManager.RefreshSection("appSettings")
            Master.displayMsg(Resources.globalization.success)
        End If

    End Sub

    Protected Sub Btn_test_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_test.Click
        If Page.IsValid Then
            Dim retstring As String = Nothing
            L_msg.Visible = True
            Dim port As Integer = 25
            ' For "host:2525" the split gives two parts and port becomes 2525. For "host" there is
            ' one part and port stays 25. For "host:abc" the conversion fails, the exception is
            ' swallowed and port stays 25. Text with more than one colon also keeps 25 and uses
            ' only the first part as the host.
            Dim addstr() As String = TB_mailServer.Text.Split(New Char() {":"c})
            Dim mailserver As String = addstr(0)
            If addstr.Length = 2 Then
                Try
                    port = CType(addstr(1), Integer)
                Catch ex As Exception
                End Try
            End If
            ' The test mail goes to the sender address through the server and port entered here. On
            ' failure, the message shows retstring as SendMail left it.
            If BLL.EmailServer.SendMail(TB_send.Text, "test email server", "test email server", False, Nothing, Nothing, Nothing, retstring, mailserver, port) Then
                L_msg.Text = Resources.globalization.TestEmailServerOk
            Else
                L_msg.Text = String.Format(Resources.globalization.TestEmailServerFail, retstring)
            End If
        End If


    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim postedFile As HttpPostedFile = Fpath.PostedFile

        If Not postedFile Is Nothing Then
            Dim postedFileLength As Integer = postedFile.ContentLength

            ' A zero-length upload is ignored and no message is shown.
            If postedFileLength > 0 Then
                Dim fileName As String = Path.GetFileName(postedFile.FileName)
                ' Whatever the uploaded file is called, its content is written to the fixed name
                ' my.QZn under appRoot, overwriting any file already there.
                postedFile.SaveAs(Common.Configuration.appRoot & "my.QZn")
                Master.displayMsg(Resources.globalization.success)
            End If
        End If
    End Sub

    Protected Sub Btn_saveEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_saveEmail.Click
        If Page.IsValid Then
            L_msg.Visible = True
            Dim port As Integer = 25
            Dim addstr() As String = TB_mailServer.Text.Split(New Char() {":"c})
            Dim mailserver As String = addstr(0)
            If addstr.Length = 2 Then
                Try
                    port = CType(addstr(1), Integer)
                Catch ex As Exception
                End Try
            End If
            Dim password As String = TB_password.Text
            ' A blank password box means "keep the current password", so the stored value is read
            ' back instead of an empty one being saved.
            If String.IsNullOrEmpty(password) Then
                password = GetStoredMailPassword()
            End If
            ' The host and port passed here come from the parsing above, not from the original box
            ' text.
            BLL.EmailServer.setMailServer(mailserver, port, TB_userId.Text, password, TB_send.Text)
            L_msg.Text = Resources.globalization.success
        End If
    End Sub

    Private Function GetStoredMailPassword() As String
        Dim config As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration(Request.ApplicationPath)
        Dim section As MailSettingsSectionGroup = CType(config.GetSectionGroup("system.net/mailSettings"), MailSettingsSectionGroup)
        ' When there is no mail settings group or no password, an empty string comes back, so the
        ' caller never passes Nothing as the password.
        If section Is Nothing OrElse section.Smtp.Network.Password Is Nothing Then
            Return String.Empty
        End If
        Return section.Smtp.Network.Password
    End Function


End Class
