' Lists a subject's stored questions, filtered by the key point and difficulty drop-downs, and
' lets the user delete the checked rows or add or update one question from posted form fields. The
' first load shows the subject's name, fills the key-point list from the database and shows page
' one. Every later handler calls MulTestStore and then refreshes the list through bound. Each
' handler reads the subject from the "subjectid" query string, and delete and edit act on the
' UserRoleSystem found from the signed-in name.
Imports System.Web.UI.WebControls
Imports WebExam.DAL
Imports WebExam.BLL
Imports WebExam.BO
Imports WebExam.Utility
Imports Telerik.Web.UI

Partial Public Class storage_listb
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rows per page, passed to the pager on every bound call.
    ''' </summary>
    Dim pageSize As Integer = 10
    Private Sub displayMsg(ByVal msg As String)
        WebMsg1.displayMsg(msg, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.ok)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.Page.IsPostBack = False Then
            ' A missing value converts to 0, and a non-numeric one throws.
            Dim subjectId As Long = Request.QueryString("subjectid")

            Dim subject As SubjectSystem = SubjectSystem.getInstance(subjectId)
            If subject Is Nothing = False Then
                Me.L_subjectName.Text = subject.fullName
                'keyPoint list
                Dim dr As IDataReader = TestKeyWordTable.getBySubject(subjectId)
                Dim lst As ListItem
                While dr.Read
                    ' Column 0 of the reader becomes the item value and column 1 the shown text.
                    lst = New ListItem(dr.GetString(1), dr.GetInt64(0))
                    Me.D_keyPoint.Items.Add(lst)

                End While
                If dr IsNot Nothing Then
                    dr.Close()
                End If

                ' This must come after the list is filled, because bound reads
                ' D_keyPoint.SelectedValue.
                bound(1)
                'showList
                Me.PageNumbersPager1.CurrentPageNumber = 1
            End If
        End If

    End Sub

    Protected Sub Btn_delete_Click(sender As Object, e As EventArgs) Handles Btn_delete.Click

        ' Checkboxes posted under one name arrive as a single comma-joined string, so "4,9" means
        ' rows 4 and 9 were checked.
        Dim strlst As String = Request.Form("cb_selected")
        If strlst Is Nothing Then
            Exit Sub
        End If
        Dim idlst As String() = strlst.Split(",")
        If idlst Is Nothing Then
            Exit Sub
        End If

        Dim usr As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(User.Identity.Name)
        If usr Is Nothing = False Then
            ' The subject id is read again here, so the query string must still carry it on
            ' postback.
            Dim subjectId As Long = Request.QueryString("subjectid")
            Dim msg As String = Nothing
            ' On failure, delete returns False and puts the message in msg.
            If Not WebExam.BLL.MulTestStore.delete(subjectId, usr, idlst, msg) Then
                displayMsg(msg)


            End If

        End If

        ' The current page is refreshed even when the delete failed or no user was found.
        bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(sender As Object, e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    ''' <summary>
    ''' Applies the current filter choices and starts again at page one.
    ''' </summary>
    Protected Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click
        bound(1)
    End Sub

    Protected Sub Btn_edit_Click(sender As Object, e As EventArgs) Handles Btn_edit.Click

        '获得数据
        Dim note As String = Request.Form("T_note")

        ' The conversion throws if this field is empty or not a number.
        Dim score As Decimal = Request.Form("T_score")

        Dim _plain As Boolean = Request.Form("T_plain") = "1"

        Dim test As String = Request.Form("T_test")
        Dim xxa As String = Request.Form("T_xxa")
        Dim xxb As String = Request.Form("T_xxb")
        Dim xxc As String = Request.Form("T_xxc")
        Dim xxd As String = Request.Form("T_xxd")
        Dim xxe As String = Request.Form("T_xxe")
        Dim xxf As String = Request.Form("T_xxf")

        Dim sa As String = Request.Form("T_sa")
        Dim sb As String = Request.Form("T_sb")
        Dim sc As String = Request.Form("T_sc")
        Dim sd As String = Request.Form("T_sd")
        Dim so As String = Request.Form("T_so")
        Dim sa_s As Decimal = 0
        Dim sb_s As Decimal = 0
        Dim sc_s As Decimal = 0
        Dim sd_s As Decimal = 0
        Dim so_s As Decimal = 0
        ' An empty field leaves the value at 0, and non-numeric text throws.
        If Len(sa) > 0 Then
            sa_s = sa
        End If
        If Len(sb) > 0 Then
            sb_s = sb
        End If
        If Len(sc) > 0 Then
            sc_s = sc
        End If
        If Len(sd) > 0 Then
            sd_s = sd
        End If
        If Len(so) > 0 Then
            so_s = so
        End If

        Dim ka As String = Request.Form("T_ka")
        Dim kb As String = Request.Form("T_kb")
        Dim kc As String = Request.Form("T_kc")
        Dim kd As String = Request.Form("T_kd")
        ' The text must be a whole number from 0 to 255, or the conversion to Byte throws.
        Dim level As Byte = Request.Form("T_levle")

        Dim kp1 As String = Request.Form("T_kp1")

        ' Counts the non-empty fields among ka through kd, and a count of zero throws.
        Dim keyCount As Integer = 0
        If ka <> "" Then
            keyCount = keyCount + 1
        End If
        If kb <> "" Then
            keyCount = keyCount + 1
        End If
        If kc <> "" Then
            keyCount = keyCount + 1
        End If
        If kd <> "" Then
            keyCount = keyCount + 1
        End If
        If keyCount = 0 Then
            Throw New Exception("data error")

        End If


        ' test, xxa and xxb must all be non-empty, while xxc to xxf may be left blank.
        If Len(test) <> 0 AndAlso Len(xxa) <> 0 AndAlso Len(xxb) <> 0 Then

        Else
            Throw New Exception("data error")

        End If

        Dim username As String = User.Identity.Name
        Dim subjectId As Long = Request.QueryString("subjectid")

        Dim keypointidlst As List(Of Long) = New List(Of Long)
        ' Empty entries are skipped, so "3,,7," gives the ids 3 and 7, and any other non-numeric
        ' entry throws.
        Dim lstidx As String() = kp1.Split(",")
        For i = 0 To lstidx.Length - 1
            If lstidx(i) <> "" Then
                Dim id As Long = lstidx(i)

                keypointidlst.Add(id)

            End If

        Next

        Dim usr As WebExam.BLL.User.UserRoleSystem = WebExam.BLL.User.UserRoleSystem.getInstance(username)
        If usr Is Nothing Then
            displayMsg(Resources.globalization.userIsNotExsits)

            Exit Sub
        End If

        ' "1" appends a new question, and anything else updates the question whose id is posted in
        ' T_testId.
        Dim isInsert As Boolean = Request.Form("T_insert") = "1"
        Dim errorstr As String = Nothing
        If isInsert Then


            Dim id As Long
            ' On success append sets id, and on failure it sets errorstr and returns False, so the
            ' page leaves without refreshing.
            If WebExam.BLL.MulTestStore.append(note, subjectId, usr, _plain, level, test, xxa, xxb, xxc, xxd, xxe, xxf,
                                               ka, kb, kc, kd, sa_s, sb_s, sc_s, sd_s, so_s, keypointidlst, id, errorstr) Then


            Else
                displayMsg(errorstr)


                Exit Sub
            End If
        Else

            Dim id As Long = Request.Form("T_testId")

            If WebExam.BLL.MulTestStore.update(note, subjectId, usr, id, _plain, level, test, xxa, xxb, xxc, xxd, xxe, xxf,
                                               ka, kb, kc, kd, sa_s, sb_s, sc_s, sd_s, so_s, keypointidlst, errorstr) Then

            Else
                displayMsg(errorstr)


                Exit Sub
            End If
        End If

        ' Stays on the current page so the change shows up in place.
        bound(Me.PageNumbersPager1.CurrentPageNumber)

    End Sub

    ''' <summary>第 pageNumber 页的试题，按所选的知识点与难度（-1 为全部）。</summary>
    Private Sub bound(ByVal pageNumber As Integer)
        ' The subject, key point and difficulty are read fresh on each call, so the list always
        ' matches the current drop-down choices.
        PageNumbersPager1.bind(ListView1, DAL.T1Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
