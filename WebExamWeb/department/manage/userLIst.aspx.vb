' Shows the users of the department whose id is in the query string in a paged grid, and runs
' batch actions on a comma-separated list of user ids typed into TB_importUser: moving users into
' the department, deleting, resetting passwords, unlocking and setting an expiry date. Each action
' looks up the acting user's role from the login name through getUserId and passes it to every
' business-layer call, which decides whether that user may act. After a change, most actions call
' bound with the pager's current page, so the grid stays on the page the user was viewing. The
' pager counts pages from 1, while bound converts to the 0-based index that PagedDataSource
' expects.
Imports WebExam
Imports WebExam.BLL

Partial Public Class department_manage_userLIst
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Rows per grid page, handed to PagedDataSource in bound; with 40 users this gives 3 pages.
    ''' </summary>
    Private pageSize As Integer = 15   '定义每页显示的记录数
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        ' Leaves edit mode before rebinding so an edit row index from the old page is not applied
        ' to a row on the new page.
        GV_userlist.EditIndex = -1   '改变索引
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    ''' <summary>
    ''' 导入用户
    ''' </summary>
    Protected Sub Btn_importUser_Click(sender As Object, e As System.EventArgs) Handles Btn_importUser.Click
        If TB_importUser.Text = "" Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim users As String = TB_importUser.Text
        Dim userSum As Integer
        Dim msg As String
        ' Ids are not trimmed, so "a, b" passes " b" with its leading space to the business layer.
        Dim userarray As String() = users.Split(","c)
        If userarray.Length = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        ' If the acting user has no role, the handler ends without showing any message.
        Dim doerrole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(getUserId())
        If doerrole Is Nothing Then
            Exit Sub
        End If
        Dim partid As Long
        ' The same query-string id that bound uses to choose the department shown.
        Dim strPartId As String = Request.QueryString("id") '部门ID
        If String.IsNullOrEmpty(strPartId) Then
            Exit Sub
        End If
        Try
            ' A non-numeric id such as "abc" makes CLng throw, and the import stops without a
            ' message.
            partid = CLng(strPartId)  '转换错误终止
        Catch ex As Exception
            Exit Sub
        End Try
        msg = Nothing
        userSum = 0
        Dim i As Integer
        Dim targetUser As BLL.User.UserSystem
        For i = 0 To userarray.Length - 1
            ' Ids that match no user are skipped and do not count toward userSum.
            targetUser = BLL.User.UserSystem.getInstance(userarray(i))
            If targetUser Is Nothing Then
                Continue For
            End If
            If targetUser.updatePartId(doerrole, partid, msg) Then
                userSum = userSum + 1
            End If
        Next
        ' The box is cleared whether or not any user was moved.
        TB_importUser.Text = ""
        ' Any single success rebinds the grid with no message; the fail message appears only when
        ' no user was moved.
        If userSum > 0 Then
            bound(PageNumbersPager1.CurrentPageNumber)
        Else
            Master.displayMsg(Resources.globalization.fail, Frame.iconType.alert)
        End If
    End Sub
    ''' <summary>
    ''' 删除用户
    ''' </summary>
    Protected Sub Btn_del_Click(sender As Object, e As System.EventArgs) Handles Btn_del.Click
        If TB_importUser.Text = "" Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim users As String = TB_importUser.Text
        Dim userSum As Integer
        Dim msg As String
        Dim userarray As String() = users.Split(","c)
        If userarray.Length = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim userid As String = getUserId()
        Dim doerrole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userid)
        If doerrole Is Nothing Then
            Exit Sub
        End If
        msg = Nothing
        userSum = 0
        Dim i As Integer
        For i = 0 To userarray.Length - 1
            ' The acting user's own id is skipped and not counted, so nobody can delete their own
            ' account here.
            If userarray(i) = userid Then '自己不能删除自己
                Continue For
            End If
            ' Unlike the other batch actions, the first failure shows the business-layer message
            ' and stops the loop; ids after it are not tried, and deletions already done stay in
            ' place.
            If BLL.User.UserSystem.delUser(doerrole, userarray(i), msg) Then
                userSum = userSum + 1
            Else
                Master.displayMsg(msg, Frame.iconType.alert)
                Exit For
            End If
        Next
        TB_importUser.Text = ""
        If userSum > 0 Then
            bound(PageNumbersPager1.CurrentPageNumber)
        Else
            Master.displayMsg(Resources.globalization.fail, Frame.iconType.alert)
        End If
    End Sub
    Private Function getUserId() As String
        ' The authenticated login name serves as the user id in every business-layer lookup.
        Return User.Identity.Name
    End Function
    ''' <summary>
    ''' 重置用户密码为post数据中newPwd的值
    ''' </summary>
    Protected Sub Btn_resetPwd_Click(sender As Object, e As System.EventArgs) Handles Btn_resetPwd.Click
        If TB_importUser.Text = "" Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        '将输入的数据用逗号分隔
        Dim users As String = TB_importUser.Text
        Dim userarray As String() = users.Split(","c)
        If userarray.Length = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        ' The new password comes from the raw form field newPwd, not from a server control; Len of
        ' a missing field is 0, so it is rejected.
        Dim newPwd As String = Request.Form("newPwd")
        If Len(newPwd) = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim userid As String = getUserId()
        Dim doerrole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userid)
        If doerrole Is Nothing Then
            Exit Sub
        End If
        Dim msg As String = Nothing   '用来封装错误消息
        ' Successful ids are gathered so the box can be refilled with exactly those ids
        ' afterwards.
        Dim resetedUserList As New List(Of String)()      '重置密码成功的用户
        Dim i As Integer

        For i = 0 To userarray.Length - 1
            Dim currentUserId As String = userarray(i)
            Dim targetUser As BLL.User.UserSystem = BLL.User.UserSystem.getInstance(currentUserId)
            '重置用户密码，并将成功的用户加入到resetedUserList中
            If targetUser IsNot Nothing AndAlso targetUser.resetPassword(doerrole, newPwd, msg) Then
                ' Unknown ids and failed resets are dropped without a message.
                resetedUserList.Add(currentUserId)
            End If
        Next
        '将重置密码成功用户列表用逗号分隔并在输入用户文本框中显示
        Dim sbResetUser As New Text.StringBuilder()
        For Each restedUserId As String In resetedUserList
            sbResetUser.Append(restedUserId).Append(",")
        Next
        If sbResetUser.Length > 0 Then
            ' Removes the trailing comma, so "a,b," becomes "a,b" and the box lists only the reset
            ' users.
            TB_importUser.Text = sbResetUser.ToString().Substring(0, sbResetUser.Length - 1)
            ' The success message is formatted with the new password.
            Master.displayMsg(String.Format(Resources.globalization.userPassworRestOk, newPwd), Frame.iconType.ok)
        Else
            TB_importUser.Text = ""
            Master.displayMsg(Resources.globalization.fail, Frame.iconType.alert)
        End If
    End Sub
    ''' <summary>
    ''' 解锁用户
    ''' </summary>
    Protected Sub Btn_UnlockUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_UnlockUser.Click
        If TB_importUser.Text = "" Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim users As String = TB_importUser.Text
        Dim userSum As Integer
        Dim msg As String
        Dim userarray As String() = users.Split(","c)
        If userarray.Length = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim userid As String = getUserId()
        Dim doerrole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userid)
        If doerrole Is Nothing Then
            Exit Sub
        End If
        msg = Nothing
        userSum = 0
        Dim i As Integer
        ' Follows the same pattern as the import: unknown ids are skipped, and only successful
        ' unlocks count toward userSum.
        For i = 0 To userarray.Length - 1
            Dim targetUser As BLL.User.UserSystem = BLL.User.UserSystem.getInstance(userarray(i))
            If targetUser Is Nothing Then
                Continue For
            End If
            If targetUser.UnlockUser(doerrole, msg) Then
                userSum = userSum + 1
            End If
        Next
        TB_importUser.Text = ""
        If userSum > 0 Then
            bound(PageNumbersPager1.CurrentPageNumber)
        Else
            Master.displayMsg(Resources.globalization.fail, Frame.iconType.alert)
        End If
    End Sub

    Protected Sub GV_userlist_RowCancelingEdit(sender As Object, e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles GV_userlist.RowCancelingEdit
        ' Clears edit mode and rebinds, so the row shows its read-only template again.
        GV_userlist.EditIndex = -1
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub GV_userlist_RowEditing(sender As Object, e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles GV_userlist.RowEditing
        ' The edit template only appears after the grid is bound again with the new EditIndex.
        GV_userlist.EditIndex = e.NewEditIndex

        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    ''' <summary>
    ''' 设置用户的时效
    ''' </summary>
    Protected Sub Btn_changeExp_Click(sender As Object, e As System.EventArgs) Handles Btn_changeExp.Click
        If TB_importUser.Text = "" Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        Dim userids As String = TB_importUser.Text
        Dim userArray As String() = userids.Split(","c)
        If userArray.Length = 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.alert)
            Exit Sub
        End If
        ' When R_long is checked, no date is parsed and expiredDate keeps the default Date value;
        ' the isLong flag tells upExpiredDate to ignore it.
        Dim isLong As Boolean = R_long.Checked
        Dim expiredDate As Date
        If Not isLong Then
            Dim strDateValue As String = TB_exp.Text
            Dim dateError As Boolean = False
            If strDateValue = "" Then
                dateError = True
            Else
                Try
                    ' The conversion uses the current culture, so text such as "01/02/2024" is
                    ' read according to the server's regional settings.
                    expiredDate = CType(strDateValue, Date)
                Catch ex As Exception
                    dateError = True
                End Try
            End If
            If dateError Then
                Master.displayMsg(Resources.globalization.dateerror, Frame.iconType.alert)
                Exit Sub
            End If
        End If
        Dim doerrole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(getUserId())
        If doerrole Is Nothing Then
            Exit Sub
        End If
        Dim msg As String = Nothing    '用来封装错误消息
        ' Unlike the other handlers, there is no success count: each unknown id shows its own
        ' notice, and the loop carries on.
        For Each userid As String In userArray
            Dim targetUser As BLL.User.UserSystem = BLL.User.UserSystem.getInstance(userid)
            If targetUser Is Nothing Then
                Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.alert)
                Continue For
            End If
            ' A failed update shows its message; the input box keeps every id.
            If Not targetUser.upExpiredDate(doerrole, isLong, expiredDate, msg) Then
                Master.displayMsg(msg, Frame.iconType.alert)
            End If
        Next
        ' Rebinds whatever the outcome, so dates that did change show up at once.
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub



    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The grid is only bound on first load; on postbacks its rows come back from view state
        ' unless a handler calls bound.
        If (Not Me.Page.IsPostBack) Then    '判断是否是第一次加载页面
            bound(1)
            ' The pager starts on page 1 to match the page just bound; its page count was already
            ' set inside bound.
            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub

    ''' <summary>部门（QueryString id）的用户的第 page 页。</summary>
    Private Sub bound(ByVal page As Integer)
        ' Val reads leading digits, so "12abc" gives 12 and "abc" gives 0; bound therefore accepts
        ' ids that the import handler rejects.
        Dim depart As BLL.DepartmentSystem = BLL.DepartmentSystem.getInstance(Val(Request.QueryString("id")))
        ' When no department is found, the grid and pager are left as they were.
        If depart Is Nothing Then Return
        ' The 1-based page number becomes a 0-based index, so page 2 becomes CurrentPageIndex 1,
        ' which with 15 rows per page shows rows 16 to 30.
        Dim pds As New PagedDataSource With {.DataSource = depart.users().DefaultView, .AllowPaging = True, .PageSize = pageSize, .CurrentPageIndex = page - 1}
        ' Keeps the pager's page count in step with the data; 40 users give 3 pages.
        PageNumbersPager1.PageCount = pds.PageCount
        GV_userlist.DataSource = pds
        GV_userlist.DataBind()
    End Sub

End Class
