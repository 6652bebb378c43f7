' Manages which users may reach a subject's stored tests. The subject id is parsed from the query
' string in each handler. databound reads the subject's secure flag, sets the two radio buttons to
' match, and fills the user grid only when the subject is secure. The add, delete and radio
' handlers act on behalf of the signed-in user's UserRoleSystem, then rebind the grid or call
' databound again so the page shows the stored state.
Imports System.Web.UI.WebControls
Imports WebExam.DAQ
Imports WebExam.DAQ.TableData
Imports WebExam.BLL.User
Imports WebExam.BLL

Partial Class storage_index
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Dim subjectid As String = Request.QueryString("subjectid")
            ' -1 marks an unparsed id; for example "abc" makes CLng throw, leaving -1, so nothing
            ' is bound.
            Dim id As Int64 = -1
            Try
                id = CLng(subjectid)
            Catch ex As Exception
            End Try
            ' This check rejects zero and negative ids, while the handlers below reject only -1.
            If id > 0 Then
                databound(id)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shared by Page_Load and setSecure, so the radio buttons always show the stored flag rather
    ''' than the user's click.
    ''' </summary>
    Private Sub databound(ByVal subjectid As Int64)
        Dim subject As SubjectSystem = SubjectSystem.getInstance(subjectid)
        If Not subject Is Nothing Then
            If subject.testSecure Then
                RB_secure.Checked = True
                RB_public.Checked = False
                Dim ds As StoreUsersData = StoreUsersTable.getUsersBySubject(subjectid)
                GridView1.DataSource = ds
                GridView1.DataMember = "StoreUsers"
                GridView1.DataBind()
                Panel1.Visible = True
            Else
                RB_public.Checked = True
                RB_secure.Checked = False
                Panel1.Visible = False
            End If
        End If
    End Sub

    Protected Sub L_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_add.Click
        Dim ur As UserRoleSystem = UserRoleSystem.getInstance(User.Identity.Name)

        If Not ur Is Nothing Then
            Dim id As Int64 = -1
            Dim s_id As String = Request.QueryString("subjectid")
            Try
                id = CLng(s_id)
            Catch ex As Exception

            End Try
            ' Stops before any store call when the query string has no numeric subjectid.
            If id = -1 Then
                Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                Return
            End If
            Dim Msg As String = Nothing
            ' On failure, Msg holds the text the call placed there, which is then shown in the
            ' message box.
            If StoreUsers.addUser(ur, id, TB_user.Text, Msg) Then
                Dim ds As StoreUsersData = StoreUsersTable.getUsersBySubject(id)
                GridView1.DataSource = ds
                GridView1.DataMember = "StoreUsers"
                GridView1.DataBind()
            Else
                Master.displayMsg(Msg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            End If

        End If
    End Sub

    Protected Sub B_delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_delete.Click
        ' Checkboxes that share the name "select" post their values as one comma-joined string,
        ' split below; Len of a missing field is 0, so nothing happens.
        Dim select_id As String = Request.Form("select")
        If Len(select_id) <= 0 Then Return
        Dim ur As UserRoleSystem = UserRoleSystem.getInstance(User.Identity.Name)
        If ur Is Nothing Then Return
        Dim Msg As String = Nothing
        Dim ds As StoreUsersData
        Dim users As String() = select_id.Split(","c)
        Dim id As Int64 = -1
        Dim s_id As String = Request.QueryString("subjectid")
        Try
            id = CLng(s_id)
        Catch ex As Exception
        End Try
        If id = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            Return
        End If
        ' Deletion stops at the first failure; users removed before it stay removed, and the grid
        ' is still rebound below.
        For Each u As String In users
            If Not StoreUsers.deleteUser(ur, id, u, Msg) Then
                Master.displayMsg(Msg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                Exit For
            End If
        Next


        ds = StoreUsersTable.getUsersBySubject(id)
        GridView1.DataSource = ds
        GridView1.DataMember = "StoreUsers"
        GridView1.DataBind()

    End Sub

    Protected Sub RB_public_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_public.CheckedChanged
        ' Both radio buttons can raise CheckedChanged on one postback, so only the newly checked
        ' button acts.
        If RB_public.Checked Then
            setSecure(False)
        End If

    End Sub

    Private Sub setSecure(ByVal secure As Boolean)
        Dim s_id As String = Request.QueryString("subjectid")
        Dim id As Int64 = -1
        Try
            id = CLng(s_id)
        Catch ex As Exception
        End Try
        If id = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.ok)
            Return
        End If
        Dim subject As SubjectSystem = SubjectSystem.getInstance(id)
        If Not subject Is Nothing Then
            Dim ur As UserRoleSystem = UserRoleSystem.getInstance(User.Identity.Name)
            If Not ur Is Nothing Then
                Dim Msg As String = Nothing
                If Not subject.setTestSecure(ur, secure, False, Msg) Then
                    Master.displayMsg(Msg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                End If
            End If
        End If
        ' Runs whether or not the update succeeded, resetting the radio buttons and grid from the
        ' stored subject.
        databound(id)
    End Sub

    Protected Sub RB_secure_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_secure.CheckedChanged
        If RB_secure.Checked Then
            setSecure(True)
        End If
    End Sub

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' This depends on column order: the user name is in the second cell (HTML-encoded by
            ' the BoundField) and a hyperlink is the first control of the third.
            Dim name As String = Server.HtmlDecode(e.Row.Cells(1).Text)
            Dim link As HyperLink = CType(e.Row.Cells(2).Controls(0), HyperLink)
            ' Escaping lets a name such as O'Neil sit inside the single-quoted script argument as
            ' O\'Neil.
            link.NavigateUrl = String.Format("javascript:userInfo_onclick('{0}')", HttpUtility.JavaScriptStringEncode(name))
        End If
    End Sub
End Class
