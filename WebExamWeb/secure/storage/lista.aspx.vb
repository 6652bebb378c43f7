' Code-behind for a paged list of one subject's tests of the kind stored through SingleTestStore
' and read from T0Table, with add, edit and delete. On first load it fills the key-point drop-down
' from TestKeyWordTable and binds page 1. Every later action ends by calling bound, which asks
' T0Table for the subject's tests filtered by the chosen key point and difficulty and hands the
' DefaultView to the pager. Edits arrive as raw posted form fields rather than server-control
' values, are checked here, then go to SingleTestStore.append or update depending on T_insert. The
' subject id is read from the query string on every request, so it must always be present.
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Imports WebExam.BLL.User
Imports WebExam.DAL
Partial Class secure_storage_lista
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rows per page, passed to the pager on every bind.
    ''' </summary>
    Dim pageSize As Integer = 10
    ''' <summary>
    ''' Shows msg in the page's WebMsg control as an error with a single OK button; used for
    ''' failures reported by the store and user-role calls.
    ''' </summary>
    Private Sub displayMsg(ByVal msg As String)
        Me.WebMsg1.displayMsg(msg, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.ok)
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' CLng throws if subjectid is missing or not numeric; an unknown id returns early,
            ' leaving no subject name, no loaded key points and no bound list.
            Dim subjectId As Long = CLng(Request.QueryString("subjectid"))
            Dim subject As SubjectSystem = SubjectSystem.getInstance(subjectId)
            If subject Is Nothing Then
                Return
            End If
            Me.L_subjectName.Text = subject.fullName


            Dim reader As IDataReader = TestKeyWordTable.getBySubject(subjectId)
            Dim item As ListItem
            ' Column 0 is the key-point id (Int64) and column 1 its name; each row becomes a
            ' ListItem appended after any items the drop-down already holds.
            While reader.Read
                item = New ListItem(reader.GetString(1), CStr(reader.GetInt64(0)))
                Me.D_keyPoint.Items.Add(item)
            End While
            If Not reader Is Nothing Then
                reader.Close()
            End If

            ' bound reads the drop-downs' selected values, so the key points must be loaded first;
            ' the pager is then set to page 1 so later rebinds after edit or delete reuse it.
            bound(1)
            Me.PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub
    Protected Sub PageNumbersPager1_PageNumberChanged(sender As Object, e As WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub

    ''' <summary>
    ''' Applying new filter choices restarts at page 1, since the previous page number may not exist
    ''' in the filtered result.
    ''' </summary>
    Protected Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click
        bound(1)
    End Sub

    Protected Sub Btn_edit_Click(sender As Object, e As EventArgs) Handles Btn_edit.Click


        Dim note As String = Request.Form("T_note")
        Dim score As Decimal = CDec(Request.Form("T_score"))
        Dim anwserIsPlain As Boolean = Request.Form("T_plain") = "1"
        Dim testCont As String = Request.Form("T_test")

        Dim xxA As String = Request.Form("T_xxa")
        Dim xxB As String = Request.Form("T_xxb")
        Dim xxC As String = Request.Form("T_xxc")
        Dim xxD As String = Request.Form("T_xxd")
        Dim xxE As String = Request.Form("T_xxe")
        Dim xxF As String = Request.Form("T_xxf")
        Dim sA As Decimal = CDec(Request.Form("T_sa"))
        Dim sB As Decimal = CDec(Request.Form("T_sb"))
        Dim sC As Decimal = CDec(Request.Form("T_sc"))
        Dim sD As Decimal = CDec(Request.Form("T_sd"))
        Dim sE As Decimal = CDec(Request.Form("T_se"))
        Dim sF As Decimal = CDec(Request.Form("T_sf"))
        Dim levle As Byte = CByte(Request.Form("T_levle"))
        Dim keyPoints1 As String = Request.Form("T_kp1")

        ' Counts options given a nonzero score; at least one must score or the item is rejected
        ' with an exception. E.g. sA=5 and the rest 0 gives choice=1 and passes.
        Dim choice As Integer = 0
        If sA <> 0 Then
            choice = choice + 1
        End If
        If sB <> 0 Then
            choice = choice + 1
        End If
        If sC <> 0 Then
            choice = choice + 1
        End If
        If sD <> 0 Then
            choice = choice + 1
        End If
        If sE <> 0 Then
            choice = choice + 1
        End If
        If sF <> 0 Then
            choice = choice + 1
        End If
        If choice = 0 Then
            Throw New Exception("data error")
        End If


        ' The question text and options A and B are required; options C to F may be left empty.
        If Len(testCont) = 0 OrElse Len(xxA) = 0 Then
            Throw New Exception("data error")
        End If
        If Len(xxB) = 0 Then
            Throw New Exception("data error")
        End If

        Dim userName As String = User.Identity.Name
        Dim subjectId As Long = CLng(Request.QueryString("subjectid"))

        Dim kp As New Generic.List(Of Long)
        ' T_kp1 is a comma list of key-point ids; empty pieces are skipped, so "3,,7," yields [3,
        ' 7], while a non-numeric piece makes CLng throw.
        Dim pk() As String = keyPoints1.Split(","c)
        For i As Integer = 0 To pk.Length - 1
            If pk(i) <> "" Then
                kp.Add(CLng(pk(i)))
            End If

        Next

        Dim userRole As UserRoleSystem
        userRole = UserRoleSystem.getInstance(userName)
        If userRole Is Nothing Then
            displayMsg(Resources.globalization.userIsNotExsits)
            Return
        End If

        ' T_insert = "1" creates a new test; any other value updates the one named by T_testId. On
        ' a False result the message left in msg is shown and the list is not rebound.
        Dim isInsert As Boolean = Request.Form("T_insert") = "1"
        Dim msg As String
        msg = Nothing
        Dim testId As Long

        If isInsert Then
            If Not SingleTestStore.append(note, subjectId, userRole, anwserIsPlain, levle, testCont, xxA, xxB, xxC, xxD, xxE, xxF, sA, sB, sC, sD, sE, sF, kp, testId, msg) Then
                displayMsg(msg)
                Return
            End If
        Else
            testId = CLng(Request.Form("T_testId"))
            If Not SingleTestStore.update(note, subjectId, userRole, testId, anwserIsPlain, levle, testCont, xxA, xxB, xxC, xxD, xxE, xxF, sA, sB, sC, sD, sE, sF, kp, msg) Then
                displayMsg(msg)
                Return
            End If
        End If

        ' Rebinds the page the pager is on, so the change shows without losing the reader's
        ' position.
        bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub Btn_delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_delete.Click
        ' Checked boxes sharing the name cb_selected post their values joined by commas; with
        ' nothing checked the field is absent and the handler returns silently.
        Dim str As String = Request.Form("cb_selected")
        If str Is Nothing Then
            Return
        End If

        Dim nums() As String
        nums = str.Split(","c)
        If nums Is Nothing Then
            Return
        End If

        Dim userRole As UserRoleSystem = UserRoleSystem.getInstance(User.Identity.Name)
        If userRole Is Nothing Then
            Return
        End If

        Dim subjectId As Long = CLng(Request.QueryString("subjectid"))

        Dim msg As String = Nothing
        ' The selected ids go to the store as strings. The current page is rebound even when
        ' deletion fails, after the message is shown.
        If Not SingleTestStore.delete(subjectId, userRole, nums, msg) Then
            displayMsg(msg)
        End If
        bound(Me.PageNumbersPager1.CurrentPageNumber)

    End Sub
    ''' <summary>第 pageNumber 页的试题，按所选的知识点与难度（-1 为全部）。</summary>
    Private Sub bound(ByVal pageNumber As Integer)
        ' Both filters come straight from the drop-downs' selected values, so each must hold a
        ' numeric value or the conversion throws.
        PageNumbersPager1.bind(ListView1, DAL.T0Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
