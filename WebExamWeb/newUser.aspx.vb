Imports System.Web
Imports System.Web.UI.WebControls
Imports WebExam.BLL.User
Imports WebExam.BLL
Imports WebExam.DAL
Partial Public Class newUser
    Inherits PageBase

    ''' <summary>
    ''' Called from client script as a page method. The first character of the result is "1" only
    ''' when the id passes the format check and no user is found; otherwise it is "0". After that
    ''' come an icon tag and a localized message. For example, a well-formed id that already exists
    ''' returns "0", the error icon and the userIdUsed text.
    ''' </summary>
    <System.Web.Services.WebMethod()> _
    Public Shared Function CheckUser(ByVal userName As String) As String
        ' The format check runs first, so a malformed id never reaches the user lookup and gets
        ' the userIdRegex message instead.
        If WebExam.BLL.User.Membership.ValidatorUserId(userName) Then
            Dim user As DAL.UserTable.userSecure = Nothing
            ' The id is treated as free when user is still Nothing after this lookup.
            UserTable.getUser(userName, user, Nothing)
            If Not user Is Nothing Then
                Return "0" & "<img src='images/check_error.gif'/>" & String.Format(Resources.globalization.userIdUsed, userName)
            Else
                Return "1" & "<img src='images/check_right.gif'/>" & String.Format(Resources.globalization.userIdIsFree, userName)
            End If
        Else
            Return "0" & "<img src='images/check_error.gif'/>" & Resources.globalization.userIdRegex
        End If

    End Function
    ''' <summary>
    ''' Serves two paths: an admin creating an account (fromadmin=1) and self-registration. Both
    ''' paths need partId to parse as Int64 before anything else runs.
    ''' </summary>
    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        Dim deptId As String = Request.QueryString("partId")
        Dim deptIdLong As Int64
        If Not Int64.TryParse(deptId, deptIdLong) Then
            Master.displayMsg(Resources.globalization.dataerror, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
            Exit Sub
        End If
        ' Validators are checked only after the department id, so a bad partId shows dataerror
        ' even when the form is also invalid.
        If Page.IsValid = False Then
            Exit Sub
        End If
        Dim userId = TB_userId.Text
        Dim pwd = TB_password.Text
        Dim email = TB_email.Value
        Dim question = TB_question.Value
        Dim answer = TB_answer.Value
        Dim isMan = gender.Items(0).Selected
        Dim userName = TB_userName.Text
        ' CDate converts using the current culture and throws InvalidCastException on text it
        ' cannot read as a date.
        Dim birthday = CDate(TB_birthday.Text)
        Dim error_msg As String = Nothing
        Dim Filesize As Integer
        Dim Filename As String
        Dim ext As String

        ' The photo is optional. With no file, or a zero-length upload, both checks are skipped
        ' and savePhto later writes nothing.
        Dim file As HttpPostedFile = Fpath.PostedFile
        If Not file Is Nothing Then
            Filesize = file.ContentLength
            If Filesize > 0 Then
                Filename = IO.Path.GetFileName(file.FileName)
                ext = System.IO.Path.GetExtension(Filename)
                ' The extension comparison ignores case, so "me.JPG" is accepted.
                If ext.ToLower <> ".jpg" Then
                    Master.displayMsg(Resources.globalization.photoFormatMsg, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                    Exit Sub
                End If
                ' 51200 bytes is 50 × 1024. Exactly 51200 bytes is accepted, while 51201 is
                ' rejected.
                If Filesize > 51200 Then '50k
                    Master.displayMsg(Resources.globalization.photoFormatMsg, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                    Exit Sub
                End If
            End If
        End If

        '管理员帮助用户注册
        If Request.QueryString("fromadmin") = "1" Then
            ' Admin mode needs a logged-in user; an empty id sends the browser to the logon page
            ' instead.
            Dim loginId As String = getUserId
            If Len(loginId) = 0 Then
                Response.Redirect("secure/logon.aspx")
                Exit Sub
            End If

            Dim lifeLen As Integer?

            lifeLen = Nothing
            ' DDL_lifeDate gives the unit and DDL_len the count. "y" means 365-day years, "m"
            ' means 30-day months and "d" means days. Any other value, such as "l", leaves lifeLen
            ' Nothing, so no expiry date is set. Example: "m" with index 2 selected gives (2 + 1)
            ' × 30 = 90 days.
            Dim flag As String = DDL_lifeDate.SelectedValue

            If flag = "y" Then
                lifeLen = (DDL_len.SelectedIndex + 1) * 365
            ElseIf flag = "m" Then
                lifeLen = (DDL_len.SelectedIndex + 1) * 30
            ElseIf flag = "d" Then
                lifeLen = (DDL_len.SelectedIndex + 1)
            End If

            Dim LifeToDate As DateTime? = Nothing

            If lifeLen.HasValue Then
                ' The expiry date is counted from the current server time.
                LifeToDate = DateTime.Now.AddDays(lifeLen.Value)
            End If

            Dim userRole As WebExam.BLL.User.UserRoleSystem
            ' If no role object is returned for the logged-in id, the handler ends without adding
            ' a user or showing any message.
            userRole = UserRoleSystem.getInstance(loginId)
            If Not userRole Is Nothing Then
                ' On failure the text in error_msg is shown. On success the photo is saved under
                ' the new id, and only the id, email and name boxes are cleared for the next
                ' entry.
                If UserSystem.AddUser(userRole, deptIdLong, userId, pwd, email, question, answer, userName, birthday, isMan, LifeToDate, error_msg) Then
                    savePhto(userId, file)
                    Master.displayMsg(String.Format(Resources.globalization.newUserOk, userId), WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                    TB_userId.Text = ""
                    TB_email.Value = ""
                    TB_userName.Text = ""
                Else
                    L_msg.Visible = False
                    Master.displayMsg(error_msg, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)

                End If
            End If
        Else
            '用户自己申请新帐号
            If UserSystem.register(deptIdLong, userId, pwd, email, question, answer, userName, birthday, isMan, error_msg) Then
                ' The photo is written only after registration succeeds, so a rejected
                ' registration leaves no file behind.
                savePhto(userId, file)
                '以一分钟内有效的身份票据登录，密码不进网址
                Dim ticket As New System.Web.Security.FormsAuthenticationTicket(userId, False, 1)
                ' The encrypted ticket is URL-encoded because it travels in the query string as
                ' parameter t.
                Response.Redirect(String.Format("secure/logon.aspx?t={0}", Server.UrlEncode(System.Web.Security.FormsAuthentication.Encrypt(ticket))))
            Else
                Master.displayMsg(error_msg, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                Exit Sub

            End If

        End If

    End Sub
    Private Sub savePhto(ByVal userid As String, ByVal MyFile As HttpPostedFile)
        If Not MyFile Is Nothing Then
            Dim Filesize As Integer
            Filesize = MyFile.ContentLength
            If Filesize > 0 Then
                Dim UploadDir As String = HttpContext.Current.Server.MapPath("/") & "\data\usersphoto\"
                Dim dirInfo As New IO.DirectoryInfo(UploadDir)
                If dirInfo.Exists() = False Then
                    dirInfo.Create()
                End If
                ' Both paths are normalized with GetFullPath. An id containing segments such as
                ' "..\" therefore resolves outside baseDir and fails the prefix test; in that case
                ' nothing is saved and no message is shown.
                Dim baseDir As String = IO.Path.GetFullPath(UploadDir)
                Dim targetPath As String = IO.Path.GetFullPath(IO.Path.Combine(baseDir, userid & ".jpg"))
                If Not targetPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                    Exit Sub
                End If
                MyFile.SaveAs(targetPath)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Setup runs on the first load only. Filling DDL_len with 1 to 100 means SelectedIndex i
    ''' stands for a count of i + 1, the same mapping the save handler uses.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            For i As Integer = 1 To 100
                DDL_len.Items.Add(i.ToString)
            Next

            Dim deptId As String = Request.QueryString("partId")
            Dim partId As Int64
            If Not Int64.TryParse(deptId, partId) Then
                Master.displayMsg(Resources.globalization.dataerror, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                Exit Sub
            End If

            ' When the department is not found, departNotExsit is shown and the rest of the setup
            ' is skipped.
            Dim dept As DepartmentSystem = DepartmentSystem.getInstance(partId)

            If dept Is Nothing Then
                Master.displayMsg(Resources.globalization.departNotExsit, WebExam.Web.Page.iconType.err, Nothing, WebExam.Web.Page.buttonType.OKonly)
                Exit Sub
            End If
            If Request.QueryString("fromadmin") = "1" Then

                ' In admin mode the unit starts at "l" with the count list hidden, and the full
                ' partName is shown. Self-registration shows aliasName instead.
                DDL_lifeDate.SelectedValue = "l"
                DDL_len.Style.Item("display") = "none"
                L_fullPartName.Text = dept.partName
            Else
                L_fullPartName.Text = dept.aliasName
                TB_password.TextMode = TextBoxMode.Password
                TB_password_cf.TextMode = TextBoxMode.Password

                ' selfRegEx is a day count, split back into the largest unit that fits using
                ' integer division. For 400, 400 \ 365 = 1, giving a year at index 0. For 90, 90 \
                ' 365 = 0 and 90 \ 30 = 3, giving a month at index 2. For 10, the result is days
                ' at index 9.
                Dim selfRegEx As Integer? = dept.selfRegEx
                If selfRegEx.HasValue Then
                    DDL_len.Style.Item("display") = "block"
                    If selfRegEx.Value \ 365 <> 0 Then
                        DDL_lifeDate.SelectedValue = "y"
                        DDL_len.SelectedIndex = selfRegEx.Value \ 365 - 1
                    ElseIf selfRegEx.Value \ 30 <> 0 Then
                        DDL_lifeDate.SelectedValue = "m"
                        DDL_len.SelectedIndex = selfRegEx.Value \ 30 - 1
                    Else
                        DDL_lifeDate.SelectedValue = "d"
                        DDL_len.SelectedIndex = selfRegEx.Value - 1
                    End If
                Else
                    DDL_lifeDate.SelectedValue = "l"
                    DDL_len.Style.Item("display") = "none"
                End If
                ' Self-registering users can see the department's validity period but cannot
                ' change it.
                DDL_len.Enabled = False
                DDL_lifeDate.Enabled = False
            End If
        End If

    End Sub
End Class
