' Lets the signed-in user view and edit their own profile, keyed by the login name from
' User.Identity.Name. On the first request Page_Load fills the form from the stored user record.
' On save, Btn_save_Click first checks any uploaded photo and then updates the base info through
' the user object. Only when that update succeeds does savePhto write the photo to disk. The
' result is shown in L_msg.
Imports WebExam.BLL
Imports System.IO
Partial Public Class secure_editselfinfo
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState  '实现接口使用session

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Filling the form only on the first request stops postbacks from overwriting the user's
        ' edits with stored values.
        If Page.IsPostBack = False Then
            Dim userid As String = User.Identity.Name
            If userid = "" Then
            Else
                Dim sysUser As BLL.User.UserSystem = BLL.User.UserSystem.getInstance(userid)
                If Not sysUser Is Nothing Then
                    L_userId.Text = userid
                    TB_userName.Text = sysUser.userName '显示
                    TB_birthday.Text = sysUser.userBirthday.ToShortDateString()
                    TB_email.Value = sysUser.userEmail
                    ' The gender list uses "1" for male and "0" for female, and Btn_save_Click
                    ' reads it back with the same mapping.
                    If sysUser.userIsMan Then
                        gender.SelectedValue = "1"
                    Else
                        gender.SelectedValue = "0"
                    End If
                Else
                    ' For an unknown user, the message is written and Response.End stops the rest
                    ' of the page from rendering.
                    Response.Write(userid + Resources.globalization.userIsNotExsits)
                    Response.End()
                End If
            End If
        End If
    End Sub

    '保存头像
    Private Sub savePhto(ByVal userid As String, ByVal MyFile As HttpPostedFile)
        If Not (MyFile Is Nothing) Then
            '获取上载的文件大小
            Dim i As Integer = MyFile.ContentLength
            ' A file input with no file chosen gives a length of zero, so nothing is written.
            If i > 0 Then
                '相对路径
                Dim dir As String = System.Web.HttpContext.Current.Server.MapPath("/") + "\data\usersphoto\"
                Dim diInfo As New DirectoryInfo(dir)
                If Not diInfo.Exists Then
                    diInfo.Create()
                End If
                ' The file is named after the user id plus ".jpg", so each new upload replaces
                ' that user's previous photo.
                MyFile.SaveAs(dir + "\" + userid + ".jpg")

            End If

        End If
    End Sub


    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        If Page.IsValid Then
            Dim userid As String = User.Identity.Name
            Dim RealName As String = TB_userName.Text
            Dim Birthday As DateTime
            ' An empty box leaves Birthday at DateTime's default value, and that value is still
            ' passed to the update.
            If Not TB_birthday.Text = "" Then
                Birthday = CDate(TB_birthday.Text)
            End If
            Dim email As String = TB_email.Value

            Dim isman As Boolean = (gender.SelectedValue = "1")
            '上传头像
            Dim myfile As System.Web.HttpPostedFile = Fpath.PostedFile
            If Not (myfile Is Nothing) Then
                Dim i As Integer = myfile.ContentLength    '获取上载的文件大小
                If i > 0 Then '大于0则有文件上载
                    Dim filename As String = Path.GetFileName(myfile.FileName)
                    Dim filetype As String = Path.GetExtension(filename)
                    ' Only the extension is checked, without regard to case, so "photo.JPG"
                    ' passes.
                    If Not filetype.ToLower.Equals(".jpg") Then
                        Master.displayMsg(Resources.globalization.photoFormatMsg, WebExam.Web.Page.iconType.warning, Nothing, WebExam.Web.Page.buttonType.ok)
                        Exit Sub
                    End If
                    ' 51200 bytes is 50 × 1024. A 51,201-byte file gets the same message as a
                    ' wrong format, and the save is abandoned before any data changes.
                    If i > 51200 Then  '限定50KB 
                        Master.displayMsg(Resources.globalization.photoFormatMsg, WebExam.Web.Page.iconType.warning, Nothing, WebExam.Web.Page.buttonType.ok)
                        Exit Sub
                    End If
                End If
            End If

            Dim UserModel As BLL.User.UserSystem = BLL.User.UserSystem.getInstance(userid)
            Dim msg As String = ""
            Dim suc As Boolean = False
            ' If the user record is missing, suc stays False and msg stays empty, so L_msg is
            ' shown blank.
            If Not UserModel Is Nothing Then
                ' A role record must also exist for the login name before the update is tried.
                Dim Role As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
                If (Role Is Nothing) Then
                    msg = Resources.globalization.userIsNotExsits
                    suc = False
                Else '修改基本信息
                    ' msg is handed in so that its text can be shown when the update returns
                    ' False.
                    suc = UserModel.upBaseInfoByself(RealName, isman, Birthday, email, msg)
                End If
            End If
            If suc Then
                ' The photo is written only after the profile update succeeds, so a failed update
                ' leaves the old photo file untouched.
                savePhto(userid, myfile)
                L_msg.Visible = True
                L_msg.Text = Resources.globalization.success
            Else
                L_msg.Visible = True
                L_msg.Text = msg
            End If




        End If
    End Sub


End Class
