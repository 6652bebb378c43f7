' Lets a user manage the key points of one subject, named by the subjectid query value, and set
' that subject's two secure switches. Each handler reads and converts subjectid on its own. It
' then calls a KeyPointSystem or SubjectSystem method with the current user, and on success calls
' databound. databound reloads the grid and resets both checkboxes from the stored subject. The
' grid is bound by hand through DataSource, so editing, cancelling and deleting all rebind it
' themselves. The business layer returns errors as a string, which is shown in the master page's
' message box.
Imports WebExam.BLL

Partial Class secure_storage_keypoint
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Dim strSubjectID As String = Request.QueryString.Item("subjectid")
            Dim subjectID As Long = -1
            ' CType gives 0 for a missing value and throws on text that is not a number; the empty
            ' Catch swallows that, so subjectID stays -1. Only a positive ID is bound, so for
            ' example "?subjectid=abc" leaves the page unbound.
            Try
                subjectID = CType(strSubjectID, Long)
            Catch ex As Exception

            End Try

            If subjectID > 0 Then
                databound(subjectID)
            End If
        End If
    End Sub

    Protected Sub Btn_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_add.Click
        ' Stops before any data is touched if a validator on the page has failed.
        If Page.IsValid = False Then
            Return
        End If

        ' When no user matches the login name, the add is dropped without any message.
        Dim _user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If _user Is Nothing = True Then
            Return
        End If

        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        ' A failed conversion leaves -1 and a missing subjectid converts to 0; neither names a
        ' subject.
        If subjectID <= 0 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            Return
        End If

        Dim kp As New KeyPointSystem(subjectID)
        Dim exception As String = Nothing
        ' append returns False and fills exception with the message shown below; on success the
        ' grid is reloaded so the new row appears.
        If kp.append(_user, TB_new.Text, exception) = True Then
            databound(subjectID)
        Else
            Master.displayMsg(exception, Frame.iconType.error, Nothing, Frame.buttonType.OK)
        End If
    End Sub

    Protected Sub GridView1_RowCancelingEdit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCancelEditEventArgs) Handles GridView1.RowCancelingEdit
        ' Leaving edit mode only shows once the grid is rebound below, since the grid is bound by
        ' hand.
        GridView1.EditIndex = -1

        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        ' Only -1, which a failed conversion leaves, stops the handler here; in that case the grid
        ' is not rebound.
        If subjectID = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            Return
        End If

        databound(subjectID)
    End Sub

    Protected Sub GridView1_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles GridView1.RowDeleting
        Dim _user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If _user Is Nothing = True Then
            e.Cancel = True
            Return
        End If

        ' The key point ID is read from the first column's text, so that column must show the raw
        ' number; any other text makes CType throw.
        Dim kpid As Long = CType(GridView1.Rows.Item(e.RowIndex).Cells.Item(0).Text, Long)

        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        If subjectID = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            e.Cancel = True
            Return
        End If

        Dim kp As New KeyPointSystem(subjectID)
        Dim exception As String = Nothing
        If kp.delete(_user, kpid, exception) = True Then
            databound(subjectID)
        Else
            Master.displayMsg(exception, Frame.iconType.error, Nothing, Frame.buttonType.OK)
        End If
        ' The cancel is set on every path, which keeps the GridView from running its own delete;
        ' the row was already handled through kp.delete.
        e.Cancel = True
    End Sub

    Protected Sub GridView1_RowEditing(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewEditEventArgs) Handles GridView1.RowEditing
        ' Setting EditIndex alone does not redraw the row; the edit controls appear only after
        ' databound runs below.
        GridView1.EditIndex = e.NewEditIndex

        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        If subjectID = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            Return
        End If

        databound(subjectID)
    End Sub

    Protected Sub GridView1_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles GridView1.RowUpdating
        Dim _user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If _user Is Nothing = True Then
            e.Cancel = True
            Return
        End If

        Dim kpid As Long = CType(GridView1.Rows.Item(e.RowIndex).Cells.Item(0).Text, Long)

        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        If subjectID = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            e.Cancel = True
            Return
        End If

        Dim kp As New KeyPointSystem(subjectID)
        Dim exception As String = Nothing

        ' In edit mode, the first control in the second cell must be the TextBox with the edited
        ' text; a different column layout makes this cast fail.
        Dim keyPoint As String = CType(GridView1.Rows.Item(e.RowIndex).Cells.Item(1).Controls.Item(0), TextBox).Text
        If kp.update(_user, kpid, keyPoint, exception) = True Then
            ' The row leaves edit mode only when the update succeeds; on failure it stays editable
            ' with the user's text, so the user can retry.
            GridView1.EditIndex = -1
            databound(subjectID)
        Else
            Master.displayMsg(exception, Frame.iconType.error, Nothing, Frame.buttonType.OK)
        End If

        e.Cancel = True

    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strSubjectID As String = Request.QueryString.Item("subjectid")
        Dim subjectID As Long = -1
        Try
            subjectID = CType(strSubjectID, Long)
        Catch ex As Exception

        End Try

        If subjectID = -1 Then
            Master.displayMsg(Resources.globalization.dataerror, Frame.iconType.error, Nothing, Frame.buttonType.OK)
            Return
        End If

        Dim subject As BLL.SubjectSystem = BLL.SubjectSystem.getInstance(subjectID)
        If subject Is Nothing = False Then
            Dim _user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
            If _user Is Nothing = False Then
                Dim exception As String = Nothing
                ' On failure only the message is shown. The databound call below always runs and
                ' resets both checkboxes to the stored values, so a rejected change visibly
                ' reverts.
                If subject.setTestSecure(_user, CheckBox1.Checked, CheckBox2.Checked, exception) = False Then
                    Master.displayMsg(exception, Frame.iconType.error, Nothing, Frame.buttonType.OK)
                End If
            End If
        End If
        databound(subjectID)
    End Sub

    ''' <summary>科目的知识点，以及科目的两个开关。</summary>
    Private Sub databound(ByVal subjectId As Long)
        GridView1.DataSource = DAL.TestKeyWordTable.getBySubject(subjectId)
        GridView1.DataBind()
        ' If the subject is not found, the checkboxes keep their current state, while the grid is
        ' still bound to whatever the key point query returned.
        Dim subject As BLL.SubjectSystem = BLL.SubjectSystem.getInstance(subjectId)
        If subject IsNot Nothing Then
            CheckBox1.Checked = subject.testSecure
            CheckBox2.Checked = subject.paperSecure
        End If
    End Sub
End Class
