' Lists, adds, edits and deletes the test items of one subject, chosen by the subjectid query
' string. On first load it shows the subject's name, fills the key-point dropdown and binds page
' 1. Every later action calls bound, which reloads the list through the pager using the current
' dropdown filters. These actions are a delete, an add or edit, a filter change or a page change.
' Writes go through BLL.JudgeTestStore with the current user's role, and any error text it returns
' is shown in a warning dialog.
Partial Class storage_listd
    Inherits System.Web.UI.Page

    Private Sub displayMsg(ByVal msg As String)
        ' Every message on this page uses a warning icon and a single OK button.
        WebMsg1.displayMsg(msg, WebExam.WebControls.WebMsg.iconType.Warning, Nothing, WebExam.WebControls.WebMsg.buttonType.OK)
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first request, so postbacks keep the dropdown items and list
        ' already held in view state.
        If Page.IsPostBack Then
        Else
            Dim subjectid As Long = Request.QueryString("subjectid")
            Dim subsys As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(subjectid)
            ' An unknown subject leaves the page without a title, key points or list.
            If subsys Is Nothing Then
            Else

                '设置标题
                L_subjectName.Text = subsys.fullName

                '装载关键点
                Dim reader As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectid)
                Dim litem As ListItem
                While reader.Read()
                    ' Column 0 is the key-point id, used as the item value, and column 1 is its
                    ' display text; bound later reads the selected value back as a Long.
                    litem = New ListItem(reader.GetString(1), reader.GetInt64(0))

                    D_keyPoint.Items.Add(litem)
                End While
                If Not reader Is Nothing Then
                    reader.Close()
                End If

                '绑定数据
                bound(1)

                'listview分页
                PageNumbersPager1.CurrentPageNumber = 1

            End If
        End If
    End Sub

    Protected Sub Btn_delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_delete.Click
        ' The checked rows post their ids as one comma-joined field, so "12,15" becomes
        ' {"12","15"}; with nothing checked the field is absent and nothing happens.
        Dim tids As String = Request.Form("cb_selected")
        Dim tidsArray As String() = If(tids Is Nothing, Nothing, tids.Split(","))
        If tidsArray Is Nothing Then
        Else
            ' Without a matching user role nothing is deleted, but the list is still rebound.
            Dim ur As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
            If ur Is Nothing Then
            Else
                Dim subjectid As Long = Request.QueryString("subjectid")
                Dim errStr As String = Nothing
                If BLL.JudgeTestStore.delete(subjectid, ur, tidsArray, errStr) Then
                Else
                    displayMsg(errStr)
                End If
            End If

            '重新绑定
            bound(PageNumbersPager1.CurrentPageNumber)

        End If
    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub


    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        ' Applying the filters always starts again at page 1 of the new result.
        bound(1)
    End Sub

    ''' <summary>
    ''' Rows per page for every bind call.
    ''' </summary>
    Private pageSize As Integer = 10
    Protected Sub Btn_edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_edit.Click
        Dim test As String = Request.Form("T_test")
        Dim tScoreYs As String = Request.Form("T_SY")
        Dim tScoreNs As String = Request.Form("T_SN")
        Dim levle As Byte = Request.Form("T_levle")
        Dim kp1 As String = Request.Form("T_kp1")
        Dim note As String = Request.Form("T_note")
        Dim score As Decimal = Request.Form("T_score")
        Dim plain As Boolean = (Request.Form("T_plain") = "1")
        Dim strKp1() As String
        Dim kp1List As New List(Of Long)

        ' This rejects only the case where both scores are empty; a single empty score still fails
        ' in the CDec conversion below.
        If tScoreYs = "" AndAlso tScoreNs = "" Then
            Throw New Exception("data error")
        End If
        Dim scoreY As Decimal
        Dim scoreN As Decimal
        Try
            scoreY = CDec(tScoreYs)
            scoreN = CDec(tScoreNs)
        Catch ex As Exception
            Throw New Exception("data error")
        End Try
        ' Each score is clamped to the range -1 to 1, so 1.5 becomes 1 and -3 becomes -1.
        If scoreY > Decimal.One Then
            scoreY = Decimal.One
        End If
        If scoreY < Decimal.MinusOne Then
            scoreY = Decimal.MinusOne
        End If
        If scoreN > Decimal.One Then
            scoreN = Decimal.One
        End If
        If scoreN < Decimal.MinusOne Then
            scoreN = Decimal.MinusOne
        End If
        If Len(test) = 0 Then
            Throw New Exception("data error")
        End If
        Dim strUser As String = User.Identity.Name
        Dim subjectid As Long = Request.QueryString("subjectid")

        '生成知识点列表
        strKp1 = kp1.Split(",")
        ' Empty entries from leading, trailing or doubled commas are skipped, so "3,,7," yields
        ' key points 3 and 7.
        For Each item In strKp1
            If item = "" Then
            Else
                kp1List.Add(item)
            End If
        Next

        Dim userRole As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(strUser)
        If userRole Is Nothing Then
            displayMsg(Resources.globalization.userIsNotExsits)
            Return
        End If

        Dim tid As Long
        ' When T_insert is "1", the item is appended and its new id comes back in tid; any other
        ' value updates the item whose id is posted in T_testId.
        Dim isInsert As Boolean = Request.Form("T_insert") = "1"
        Dim errStr As String = Nothing
        If isInsert Then

            '添加题库
            If BLL.JudgeTestStore.append(note, subjectid, userRole, plain, levle, test, scoreY, scoreN, kp1List, tid, errStr) Then
            Else
                displayMsg(errStr)
                Return
            End If
        Else
            tid = Request.Form("T_testId")

            '编辑题目
            If BLL.JudgeTestStore.update(note, subjectid, userRole, tid, plain, levle, test, scoreY, scoreN, kp1List, errStr) Then
            Else
                displayMsg(errStr)
                Return
            End If
        End If


        '重新绑定
        bound(PageNumbersPager1.CurrentPageNumber)

    End Sub


    ''' <summary>第 pageNumber 页的试题，按所选的知识点与难度（-1 为全部）。</summary>
    Private Sub bound(ByVal pageNumber As Integer)
        ' Filters by the subject, the selected key point and the selected difficulty, then lets
        ' the pager cut the view into pages of pageSize rows.
        PageNumbersPager1.bind(ListView1, DAL.T3Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
