' Lists the tests stored for one subject a page at a time, filtered by key point and difficulty,
' and lets the user add, edit or delete tests. The first load fills the key point drop-down and
' shows page 1. Later postbacks carry form fields, which Btn_edit_Click and Btn_delete_Click read
' straight from Request.Form. Each change ends in bound, which queries the tests again with the
' current filters and gives them to the pager to show one page in ListView1.
Imports WebExam.WebControls.Pagers
Imports WebExam.BLL
Imports System.Data

Partial Class storage_liste
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Number of tests per page, passed to the pager on every bind.
    ''' </summary>
    Dim pageSize As Integer = 10
    Private Sub displayMsg(ByVal msg As String)
        WebMsg1.displayMsg(msg, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.OK)
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' The query value is converted implicitly: a missing value gives 0, and text that is
            ' not a number throws.
            Dim subjectID As Long = Request.QueryString.Item("subjectid")
            Dim _subject As BLL.SubjectSystem = BLL.SubjectSystem.getInstance(subjectID)
            If _subject Is Nothing = True Then
                Return
            End If
            L_subjectName.Text = _subject.fullName

            Dim reader As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectID)
            Dim item As ListItem
            While reader.Read
                ' Column 1 of each row becomes the label and column 0 the ID stored as the item
                ' value, which bound later turns back into a number with CLng.
                item = New ListItem(reader.GetString(1), reader.GetInt64(0))
                D_keyPoint.Items.Add(item)
            End While
            If reader Is Nothing = False Then
                reader.Close()
            End If

            bound(1)
            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub
    Protected Sub Btn_delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_delete.Click
        Dim select_cb_value As String = Request.Form.Item("cb_selected")
        If select_cb_value Is Nothing Then
            Return
        End If
        ' Checkboxes that share the name cb_selected post their checked values joined by commas,
        ' so "12,15" becomes {"12","15"}.
        Dim cb_value_array As String() = select_cb_value.Split(",")
        If cb_value_array Is Nothing = True Then
            Return
        End If
        Dim _user As BLL.User.UserRoleSystem = Global.WebExam.BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If _user Is Nothing = False Then
            Dim subjectID As Long = Request.QueryString.Item("subjectid")
            Dim exception As String = Nothing
            If BLL.AnswerTestStore.delete(subjectID, _user, cb_value_array, exception) = False Then
                displayMsg(exception)
            End If
        End If
        ' The current page is rebound whether or not the delete succeeded and whether or not a
        ' user was found.
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub
    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ok.Click
        ' Applying new filters starts again from page 1.
        bound(1)
    End Sub

    Protected Sub Btn_edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_edit.Click
        Dim score As Decimal = Request.Form.Item("T_score")
        ' Only the exact value "1" counts as True; anything else, including a missing field, gives
        ' False.
        Dim plain As Boolean = Request.Form.Item("T_plain") = "1"
        Dim test As String = Request.Form.Item("T_test")
        Dim note As String = Request.Form.Item("T_note")
        Dim key As String = Request.Form.Item("T_key")
        Dim level As Byte = Request.Form.Item("T_levle")
        Dim k1 As String = Request.Form.Item("T_kp1")

        If key = "" Then
            Throw New Exception("data error")
        End If
        If Len(test) = 0 Then
            Throw New Exception("data error")
        End If

        Dim userName As String = User.Identity.Name
        Dim subjectID As Long = Request.QueryString.Item("subjectid")

        Dim kp As New List(Of Long)
        ' Empty entries are skipped, so "3,,7," gives the IDs 3 and 7; an entry that is not a
        ' number makes CLng throw.
        Dim strkp1() As String = k1.Split(",")
        For i As Integer = 0 To strkp1.Length - 1
            If strkp1(i) <> "" Then
                kp.Add(CLng(strkp1(i)))
            End If
        Next

        Dim _user As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userName)
        If _user Is Nothing Then
            displayMsg(Resources.globalization.userIsNotExsits)
            Return
        End If

        ' The value "1" means a new test; otherwise T_testId names the test to update.
        Dim isInsert As Boolean = Request.Form.Item("T_insert") = "1"
        Dim testID As Long
        Dim exception As String = Nothing
        If isInsert Then
            If AnswerTestStore.append(note, subjectID, _user, plain, level, test, key, kp, testID, exception) = True Then
            Else
                displayMsg(exception)
                Return
            End If
        Else
            testID = Request.Form.Item("T_testId")
            If AnswerTestStore.update(note, subjectID, _user, testID, plain, level, test, key, kp, exception) = False Then
                displayMsg(exception)
                Return
            End If
        End If
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub
    ''' <summary>第 pageNumber 页的试题，按所选的知识点与难度（-1 为全部）。</summary>
    Private Sub bound(ByVal pageNumber As Integer)
        ' The selected values of D_keyPoint and D_dgree are the filters, and the pager cuts the
        ' returned view into pages of pageSize rows and shows the requested one.
        PageNumbersPager1.bind(ListView1, DAL.T4Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
