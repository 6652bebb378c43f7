Imports WebExam.BLL
Imports WebExam.DAL
Imports System.Web
Imports System.Web.UI
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports Resources

Partial Class secure_edituserinfo
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Lets a manager edit another user's profile (name, birthday, email, gender, photo) and remove
    ''' that user's roles, where the user is named by the "userid" query string. On the first
    ''' request, Page_Load loads the user and fills the form, then boundingRole binds the role grid,
    ''' whose RowDataBound localizes each row and wires a delete confirmation. RowDeleting and
    ''' Btn_save_Click each re-read "userid" and act on behalf of the logged-in user, whose
    ''' UserRoleSystem is looked up from User.Identity.Name and passed to the business calls. After
    ''' a role is deleted the grid is rebound, and after a successful save the uploaded photo is
    ''' written as "&lt;userid&gt;.jpg".
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Dim userId As String = Request.QueryString("userid")
            '用户id不为空
            If userId <> "" Then
                Dim sysUser As WebExam.BLL.User.UserSystem
                sysUser = WebExam.BLL.User.UserSystem.getInstance(userId)
                If Not sysUser Is Nothing Then
                    '绑定角色
                    Call boundingRole(userId)

                    Me.L_userId.Text = userId
                    '获取基本属性
                    Me.TB_userName.Text = sysUser.userName
                    ' The short date uses the current culture, and Btn_save_Click parses it back
                    ' with CDate under the same culture.
                    Me.TB_birthday.Text = sysUser.userBirthday.ToShortDateString()
                    Me.TB_email.Value = sysUser.userEmail
                    ' "1" and "0" are the gender list values that Btn_save_Click maps back to a
                    ' Boolean.
                    If sysUser.userIsMan = True Then
                        Me.gender.SelectedValue = "1"
                    Else
                        Me.gender.SelectedValue = "0"
                    End If
                Else
                    ' The id is HTML-encoded before being echoed, then the response ends so no
                    ' form is rendered.
                    Response.Write(Server.HtmlEncode(userId) + globalization.userIsNotExsits)
                    Response.End()
                End If
            End If
        End If
        '加载userId用户的基本信息
    End Sub

    ''' <summary>
    ''' Shared by the initial load and by RowDeleting, which rebinds through it after a successful
    ''' removal so the grid reflects the new role list.
    ''' </summary>
    Private Sub boundingRole(ByVal userId As String)
        Dim sysUserRole As WebExam.BLL.User.UserRoleSystem
        sysUserRole = WebExam.BLL.User.UserRoleSystem.getInstance(userId)
        If sysUserRole Is Nothing Then
            Response.Write(globalization.userIsNotExsits)
            Response.End()
        Else
            Dim roles As List(Of WebExam.DAL.UserRolesTable.UserRoleData) = sysUserRole.GetRolesForUser()
            Me.GV_roles.DataSource = roles
            Me.GV_roles.DataBind()
        End If
    End Sub

    Protected Sub GV_roles_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GV_roles.RowDataBound
        Select Case e.Row.RowType
            Case DataControlRowType.DataRow
                Dim L_roletype As Label = CType(e.Row.Cells(0).FindControl("L_roleData"), Label)
                '获取到行中 角色范围的lable
                Dim L_range_value As Label = CType(e.Row.Cells(1).FindControl("L_rangeData"), Label)

                '获取到行中 角色范围名称的 lable
                Dim L_range As Label = CType(e.Row.Cells(3).FindControl("L_range"), Label)
                '获取到行中 角色名称的 lable
                Dim L_rolename As Label = CType(e.Row.Cells(2).FindControl("L_role"), Label)

                ' Cell 4's first control is taken to be the grid's delete LinkButton. Returning
                ' confirmdel()'s result from onclick lets a false answer cancel the postback.
                Dim bntDel As LinkButton = CType(e.Row.Cells(4).Controls(0), LinkButton)
                bntDel.Attributes.Add("onclick", "return confirmdel();")
                '根据角色的不同 获取不同的名称,  如果是部门经理 查询部门名称 ，是学科负责人 查询学科名称

                Select Case L_roletype.Text
                    Case UserRolesTable.RoleEnumData.departmentManager.ToString
                        L_rolename.Text = globalization.roleNameDepartManager
                        Dim dep As WebExam.BLL.DepartmentSystem = WebExam.BLL.DepartmentSystem.getInstance(L_range_value.Text)
                        If Not dep Is Nothing Then
                            L_range.Text = dep.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.teacher.ToString
                        L_rolename.Text = globalization.roleNameTeacher
                        Dim dep As WebExam.BLL.DepartmentSystem = WebExam.BLL.DepartmentSystem.getInstance(L_range_value.Text)
                        If Not dep Is Nothing Then
                            L_range.Text = dep.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.testManager.ToString
                        L_rolename.Text = globalization.testManager

                        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(L_range_value.Text)
                        If Not subject Is Nothing Then
                            L_range.Text = subject.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.cmsManager.ToString
                        L_rolename.Text = globalization.cmsManager
                        Dim subject As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(L_range_value.Text)
                        If Not subject Is Nothing Then
                            L_range.Text = subject.fullName
                        Else
                            L_range.Text = "unKown"
                        End If
                    Case UserRolesTable.RoleEnumData.systemAdmin.ToString
                        L_rolename.Text = globalization.roleNameSystem
                        ' Delete is disabled for system admin and guest rows, so these roles
                        ' cannot be removed from this grid.
                        Dim bnt As LinkButton = CType(e.Row.Cells(4).Controls(0), LinkButton)
                        bnt.Enabled = False
                    Case UserRolesTable.RoleEnumData.guest.ToString
                        L_rolename.Text = globalization.roleNameGuest
                        Dim bnt As LinkButton = CType(e.Row.Cells(4).Controls(0), LinkButton)
                        bnt.Enabled = False
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Runs when a row's delete button posts back. It rebuilds the role type and range id from the
    ''' row's labels and asks the target user's UserRoleSystem to remove that role.
    ''' </summary>
    Protected Sub GV_roles_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles GV_roles.RowDeleting
        '删除角色 
        Dim userId As String = Request.QueryString("userid")
        If userId = "" Then
            Exit Sub
        End If

        ' Cancelling stops the GridView's own delete, which has no data source to act on. Removal
        ' is done only through RemoveRole below.
        e.Cancel = True

        ' Guards against a row index that no longer exists in the current grid.
        If e.RowIndex >= Me.GV_roles.Rows.Count Then
            Exit Sub
        End If

        Dim L_roletype As Label = CType(Me.GV_roles.Rows(e.RowIndex).Cells(0).FindControl("L_roleData"), Label)
        Dim L_range_value As Label = CType(Me.GV_roles.Rows(e.RowIndex).Cells(1).FindControl("L_rangeData"), Label)

        '取得当前登录用户对象
        Dim curUserRole As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If curUserRole Is Nothing Then
            Exit Sub
        End If

        Dim userRoleSys As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(Request.QueryString("userid"))

        If userRoleSys Is Nothing Then
            Exit Sub
        End If

        Dim errorStatus As String = Nothing

        Dim roletype As WebExam.DAL.UserRolesTable.RoleEnumData

        ' Converts the label text back to the enum member with the same name. Guest rows exit
        ' without a message, and any unknown text shows a data error.
        Select Case L_roletype.Text
            Case UserRolesTable.RoleEnumData.departmentManager.ToString
                roletype = UserRolesTable.RoleEnumData.departmentManager
            Case UserRolesTable.RoleEnumData.systemAdmin.ToString
                roletype = UserRolesTable.RoleEnumData.systemAdmin
            Case UserRolesTable.RoleEnumData.teacher.ToString
                roletype = UserRolesTable.RoleEnumData.teacher
            Case UserRolesTable.RoleEnumData.testManager.ToString
                roletype = UserRolesTable.RoleEnumData.testManager
            Case UserRolesTable.RoleEnumData.cmsManager.ToString
                roletype = UserRolesTable.RoleEnumData.cmsManager
            Case UserRolesTable.RoleEnumData.guest.ToString
                Exit Sub
            Case Else
                Master.displayMsg(globalization.dataerror, WebExam.Web.Page.iconType.errorLog, Nothing, WebExam.Web.Page.buttonType.none)
                Exit Sub
        End Select
        ' CLng expects the range label to hold a numeric id. On failure, errorStatus holds the
        ' text to display.
        If userRoleSys.RemoveRole(curUserRole, roletype, CLng(L_range_value.Text), errorStatus) Then
            '删除成功
            Call boundingRole(userId)
        Else
            Master.displayMsg(errorStatus, WebExam.Web.Page.iconType.errorLog, Nothing, WebExam.Web.Page.buttonType.none)
        End If
    End Sub

    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        ' Server-side validators must all pass before anything is read or saved.
        If Not Page.IsValid Then
            Exit Sub
        End If
        Dim userId As String = Request.QueryString("userid")
        Dim userName As String = Me.TB_userName.Text

        Dim userbrith As DateTime
        ' An empty birthday leaves userbrith at the DateTime default. Otherwise CDate parses it
        ' with the current culture.
        If TB_birthday.Text <> "" Then
            userbrith = CDate(TB_birthday.Text)
        End If

        Dim userEmail As String = TB_email.Value
        Dim usergender As Boolean
        usergender = False
        If gender.SelectedValue = "1" Then
            usergender = True
        End If

        ' The photo is checked before the profile is saved, so a bad photo blocks the whole
        ' update. An empty upload (length 0) skips the checks and later skips saving.
        Dim MyFile As HttpPostedFile = Fpath.PostedFile
        If Not MyFile Is Nothing Then
            Dim MyFileLen As Integer
            MyFileLen = MyFile.ContentLength
            '用户提交了 用户头像
            If MyFileLen > 0 Then
                Dim strFileName As String = Path.GetFileName(MyFile.FileName)   '用户上传的文件
                Dim extensionName As String = Path.GetExtension(strFileName)

                ' Only the file name's extension is compared, case-insensitively, so ".JPG" is
                ' accepted.
                If extensionName.ToLower() <> ".jpg" Then
                    Master.displayMsg(globalization.photoFormatMsg, WebExam.Web.Page.iconType.errorLog, Nothing, WebExam.Web.Page.buttonType.none)
                    Exit Sub
                End If
                '大小不能超过50K
                If MyFileLen > 50 * 1024 Then
                    Master.displayMsg(globalization.photoFormatMsg, WebExam.Web.Page.iconType.errorLog, Nothing, WebExam.Web.Page.buttonType.none)
                    Exit Sub
                End If
            End If
        End If
        '保存基本信息
        Dim sysUser As WebExam.BLL.User.UserSystem = WebExam.BLL.User.UserSystem.getInstance(userId)
        Dim errorstatus As String = ""
        Dim blnSuccess As Boolean
        blnSuccess = False
        If Not sysUser Is Nothing Then
            '修改用户信息
            Dim userRole As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
            If Not userRole Is Nothing Then
                ' Passes the logged-in user's role object together with the new values. The
                ' Boolean result decides between the success text and errorstatus.
                blnSuccess = sysUser.upBaseInfoByManager(userRole, userName, usergender, userbrith, userEmail, errorstatus)
            Else
                errorstatus = globalization.userIsNotExsits
                blnSuccess = False
            End If
        End If

        If blnSuccess = True Then
            '修改成功  上传头像
            Call savePhto(userId, MyFile)
            L_msg.Visible = True
            L_msg.Text = globalization.success
        Else
            '修改失败
            L_msg.Visible = True
            L_msg.Text = errorstatus
        End If

    End Sub

    Private Sub savePhto(ByVal userid As String, ByVal MyFile As HttpPostedFile)
        If MyFile Is Nothing Then
            Exit Sub
        End If
        Dim MyFileLen As Integer
        MyFileLen = MyFile.ContentLength
        '用户提交了 用户头像
        If MyFileLen > 0 Then
            Dim photodir As String = HttpContext.Current.Server.MapPath("/") + "\data\usersphoto\"
            Dim info As New DirectoryInfo(photodir)
            '判断是否存在此上传目录
            If (Not info.Exists) Then
                info.Create()
            End If
            ' Both paths are normalized (collapsing the doubled backslash and any ".." segments),
            ' and the file is written only if it resolves inside the photo folder. Otherwise the
            ' method returns without saving.
            Dim photoRoot As String = Path.GetFullPath(photodir)
            Dim photoFile As String = Path.GetFullPath(photodir + "\" + userid + ".jpg")
            If Not photoFile.StartsWith(photoRoot, StringComparison.OrdinalIgnoreCase) Then
                Exit Sub
            End If
            MyFile.SaveAs(photoFile)
        End If
    End Sub

End Class
