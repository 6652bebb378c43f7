' Creates a batch of user accounts for the department whose id arrives in the partId query string.
' On first load, the page fills the length list with 1 to 100, checks that the department exists,
' shows its name, sets the lifetime list to "l" and hides the length list. On save, the handler
' checks the department id, page validation and the logged-in user. It then turns the lifetime and
' length choices into an optional expiry date and passes the start-to-end number range to
' UserSystem.addUsers, which returns the created user ids.
Imports WebExam.BLL

Partial Public Class newUsers
    Inherits WebExam.Web.PageBase

    Protected Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_save.Click
        Dim partId As String = Me.Request.QueryString("partId")
        ' A missing partId stops the handler before validation or parsing, so CLng never sees an
        ' empty string.
        If Len(partId) = 0 Then
            webMsg1.displayMsg(Resources.globalization.dataerror, WebControls.WebMsg.iconType.critical, Nothing, WebControls.WebMsg.buttonType.ok)
            Exit Sub
        End If
        If Me.Page.IsValid = False Then Exit Sub
        Dim partIdLong As Long = CLng(partId)
        Dim userId As String = TB_userId.Text
        Dim password As String = TB_password.Text
        Dim isGenderMale As Boolean = Me.gender.Items(0).Selected

        Dim msg As String = Nothing
        Dim loginId As String = Me.getUserId
        ' Without a login id there is no actor to pass to UserRoleSystem, so the user is sent back
        ' to the logon page.
        If Len(loginId) = 0 Then
            Me.Response.Redirect("~/secure/logon.aspx")
            Exit Sub
        End If

        Dim lifeDate As Date?
        Dim daysCount As Integer? = Nothing
        Select Case Me.DDL_lifeDate.SelectedValue
            Case "y"
                ' The length list's index 0 holds "1", so index plus one is the chosen count. For
                ' example, "m" with index 2 gives 3 × 30 = 90 days.
                daysCount = Me.DDL_len.SelectedIndex + 1
                daysCount = daysCount * 365
                ' The list is shown again because first load hid it and a unit other than "l" is
                ' now chosen.
                DDL_len.Style("display") = "block"
            Case "m"
                daysCount = Me.DDL_len.SelectedIndex + 1
                daysCount = daysCount * 30
                DDL_len.Style("display") = "block"
            Case "d"
                daysCount = Me.DDL_len.SelectedIndex + 1
                DDL_len.Style("display") = "block"
            ' Any other value, including the "l" set on first load, leaves daysCount and lifeDate
            ' as Nothing.
            Case Else
        End Select

        If daysCount.HasValue Then
            lifeDate = Date.Now.AddDays(daysCount.Value)
        End If

        Dim addedUsers As List(Of String) = New List(Of String)
        Dim addedUser As String

        Dim doer As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(loginId)
        If IsNothing(doer) Then
            Exit Sub
        End If
        ' When addUsers returns False, the message it fills in msg is shown.
        If BLL.User.UserSystem.addUsers(doer, partIdLong, userId, CInt(TB_start.Text), CInt(TB_end.Text), _
                                      password, isGenderMale, lifeDate, addedUsers, msg) = False Then
            webMsg1.displayMsg(msg, WebControls.WebMsg.iconType.critical, Nothing, WebControls.WebMsg.buttonType.ok)
        End If
        ' The created ids are written space-separated, even after a failure, so partly created
        ' batches are still listed.
        TextBox1.Text = ""
        For Each addedUser In addedUsers
            Me.TextBox1.Text &= addedUser & " "
        Next

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.Page.IsPostBack Then Exit Sub
        ' Items are added only on the first request, and view state keeps them across postbacks.
        For i As Integer = 1 To 100
            Me.DDL_len.Items.Add(i.ToString)
        Next

        Dim partId As String = Me.Request.QueryString("partId")
        If Len(partId) = 0 Then
            webMsg1.displayMsg(Resources.globalization.dataerror, WebControls.WebMsg.iconType.critical, Nothing, WebControls.WebMsg.buttonType.ok)
            Exit Sub
        End If
        Dim partIdLong As Long = CLng(partId)
        Dim part As DepartmentSystem = DepartmentSystem.getInstance(partIdLong)
        If IsNothing(part) Then
            webMsg1.displayMsg(Resources.globalization.departNotExsit, WebControls.WebMsg.iconType.information, Nothing, WebControls.WebMsg.buttonType.ok)
            Exit Sub
        End If
        Me.L_fullPartName.Text = part.partName

        Me.DDL_lifeDate.SelectedValue = "l"
        DDL_len.Style("display") = "none"


    End Sub

End Class
