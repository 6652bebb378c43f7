' Lists the tests of the subject named by the subjectid query string, filtered by knowledge point
' and difficulty and shown pageSize rows at a time, and lets the user delete checked tests or
' insert or update one test from posted form fields. Every action ends in bound, which re-queries
' the tests and rebinds the pager and list view. Editing first runs checkInputFillKey, which
' validates the three answer strings and normalizes them in place. saveFillKey then turns them
' into key XML through the recursive creatFillKey before the test is stored.
Imports System.Text.RegularExpressions
Imports BelvoTia.KeyPaperSystem

Partial Public Class storage_listc

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rows per page, passed to the pager on every rebind.
    ''' </summary>
    Private pageSize As Integer = 10


    ''' <summary>
    ''' Shows msg with an error icon and a single OK button.
    ''' </summary>
    Private Sub displayMsg(ByVal msg As String)
        Me.WebMsg1.displayMsg(msg, WebExam.WebControls.WebMsg.iconType._error, Nothing, WebExam.WebControls.WebMsg.buttonType.ok)
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Runs only on the first request; postbacks keep the dropdown items and the list through
        ' view state.
        If Not Me.Page.IsPostBack Then

            Dim subId = CLng(Me.Request.QueryString("subjectid"))
            Dim subject = BLL.SubjectSystem.getInstance(subId)
            If Not subject Is Nothing Then
                Me.L_subjectName.Text = subject.fullName
                Dim dr = DAL.TestKeyWordTable.getBySubject(subId)
                While dr.Read()
                    ' Column 0 of the reader is the knowledge point id and column 1 its name; the
                    ' id becomes the item value that bound parses with CLng.
                    Dim listitem As New ListItem(dr.GetString(1), CStr(dr.GetInt64(0)))
                    Me.D_keyPoint.Items.Add(listitem)
                End While
                If (Not dr Is Nothing) Then
                    dr.Close()
                End If
                ' Binds the first page before the pager is told its current page is 1.
                Me.bound(1)

                Me.PageNumbersPager1.CurrentPageNumber = 1

            End If

        End If

    End Sub


    Protected Sub Btn_delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_delete.Click
        ' Checkboxes sharing the name cb_selected post their values as one comma-joined string.
        ' When none is checked the field is absent and the method returns without rebinding.
        Dim slt = Me.Request.Form("cb_selected")
        If slt Is Nothing Then
            Return
        End If
        Dim dats = slt.Split(","c)
        If dats Is Nothing Then
            Return
        End If
        Dim u = BLL.User.UserRoleSystem.getInstance(Me.User.Identity.Name)
        Dim msg As String = Nothing
        If Not u Is Nothing Then
            Dim subId = CLng(Me.Request.QueryString("subjectid"))
            If Not BLL.FillTestStore.delete(subId, u, dats, msg) Then
                Me.displayMsg(msg)
            End If

        End If

        ' Rebinds the current page whether or not the delete succeeded, so the list reflects what
        ' is actually stored.
        Me.bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        Me.bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub


    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        ' Applying a new knowledge point or difficulty filter restarts at page 1.
        Me.bound(1)
    End Sub


    Private Shared Function checkInputFillKey(ByRef key0 As String, ByRef key1 As String, ByRef key2 As String) As Boolean
        ' Each string has whitespace runs collapsed to single spaces and is then trimmed, and the
        ' ByRef parameters carry these forms back to the caller. Only key0 must be non-empty after
        ' this.
        key0 = Regex.Replace(key0, "\s+", " ")
        key0 = Trim(key0)
        If Len(key0) = 0 Then
            Return False
        End If

        key1 = Regex.Replace(key1, "\s+", " ")
        key1 = Trim(key1)
        key2 = Regex.Replace(key2, "\s+", " ")
        key2 = Trim(key2)

        ' Each pattern matches @0 or @1 only as a whole space-delimited token, so "@0" in "a @0 b"
        ' matches but "x@0" does not.
        Dim pattern0 As String = "(?<=\s)@0(?=\s)|^@0(?=\s)|(?<=\s)@0$|^@0$"
        Dim pattern1 As String = "(?<=\s)@1(?=\s)|^@1(?=\s)|(?<=\s)@1$|^@1$"

        ' A group may not refer to itself: key1 is group 0 and key2 is group 1.
        If Regex.IsMatch(key1, pattern0) Then
            Return False
        End If
        If Regex.IsMatch(key2, pattern1) Then
            Return False
        End If

        Dim has0 As Boolean = False
        Dim has1 As Boolean = False
        If Regex.IsMatch(key0, pattern0) Then
            has0 = True
        End If
        If Regex.IsMatch(key0, pattern1) Then
            has1 = True
        End If

        ' When key0 uses a group, that group may not point back to the other group's token.
        ' Together with the self-reference checks, this rejects every cycle creatFillKey could
        ' reach.
        If has0 AndAlso Regex.IsMatch(key2, pattern0) Then
            Return False
        End If
        If has1 AndAlso Regex.IsMatch(key1, pattern1) Then
            Return False
        End If
        ' Any referenced group must have tokens, whether key0 or the other group refers to it.
        If has0 AndAlso key1 = "" Then
            Return False
        End If
        If has1 AndAlso key2 = "" Then
            Return False
        End If
        If Regex.IsMatch(key1, pattern1) AndAlso key2 = "" Then
            Return False
        End If
        If Regex.IsMatch(key2, pattern0) AndAlso key1 = "" Then
            Return False
        End If
        ' key0 may contain @1 at most once, while @0 may repeat.
        If Regex.Matches(key0, pattern1).Count > 1 Then
            Return False
        End If
        If Regex.Matches(key1, pattern0).Count > 1 Then
            Return False
        End If

        Return True
    End Function


    Protected Sub Btn_edit_Click(sender As Object, e As EventArgs) Handles Btn_edit.Click

        Dim testId As Int64
        Dim note As String = Me.Request.Form("T_note")
        Dim score As Decimal = CDec(Me.Request.Form("T_score"))
        Dim objective As Boolean = (Me.Request.Form("T_plain") = "1")
        Dim subId As Int64 = CLng(Me.Request.QueryString("subjectid"))
        Dim testText As String = Me.Request.Form("T_test")

        Dim key0 = Me.Request.Form("T_k0")
        Dim key1 = Me.Request.Form("T_k1")
        Dim key2 = Me.Request.Form("T_k2")
        Dim level As Byte = CByte(Me.Request.Form("T_levle"))
        Dim kp1 = Me.Request.Form("T_kp1")
        ' A missing answer or test text raises an exception instead of showing a message.
        If key0 = "" Then
            Throw New System.Exception("data error")
        End If
        If Len(testText) = 0 Then
            Throw New System.Exception("data error")
        End If

        Dim userName = Me.User.Identity.Name

        If Not checkInputFillKey(key0, key1, key2) Then
            displayMsg(Resources.globalization.dataerror)
            Return
        End If

        ' checkInputFillKey left key0 single-spaced, so splitting on one space yields no empty
        ' tokens. With T_score 2 and key0 "a @0 b", blankCount is 3 and the full score passed on
        ' is 6.
        Dim keyss = key0.Split(" "c)
        Dim blankCount As Int32 = keyss.Length
        Dim keyxml As String = saveFillKey(score * blankCount, key0, key1, key2)

        Dim keyPri As New List(Of Int64)

        ' Empty entries are skipped, so "3,5," gives ids 3 and 5.
        For Each ss In kp1.Split(","c)
            If Not ss = "" Then
                keyPri.Add(CLng(ss))
            End If
        Next

        Dim user = BLL.User.UserRoleSystem.getInstance(userName)
        If user Is Nothing Then
            displayMsg(Resources.globalization.userIsNotExsits)
            Return
        End If

        ' For an insert, append returns the new id in testId. For an update, the id comes from
        ' T_testId.
        Dim isInsert As Boolean = (Me.Request.Form("T_insert") = "1")
        Dim msg As String = Nothing
        If isInsert Then
            If Not BLL.FillTestStore.append(note, _
                                            subId, user, objective, level, testText, keyxml, keyPri, testId, msg) Then
                displayMsg(msg)
                Return
            End If
        Else
            testId = CLng(Me.Request.Form("T_testId"))
            If Not BLL.FillTestStore.update(note, subId, user, testId, objective, level, testText, keyxml, keyPri, msg) Then
                displayMsg(msg)
                Return
            End If
        End If


        Me.bound(Me.PageNumbersPager1.CurrentPageNumber)

    End Sub

    Private Shared Function saveFillKey(ByVal fullscore As Decimal, ByVal key0 As String, ByVal key1 As String, ByVal key2 As String) As String
        ' The paper only serves to create the root key; only that key's XML is returned.
        Dim paper = KeyPaper.creatNew("")

        Dim mykey = paper.keys().appendKey()
        mykey.score = fullscore

        Dim keyss = key0.Split(" "c)
        Dim blankCount As Int32 = keyss.Length
        ' Each key gets the per-blank score, for example 6 / 3 = 2.
        creatFillKey(keyss, key1, key2, mykey, fullscore / blankCount, True)
        Return mykey.outXmlNode.OuterXml
    End Function

    Private Shared Sub creatFillKey(ByVal keyArr As String(),
                                    ByVal group0 As String, ByVal group1 As String,
                                    ByRef mykey As Key,
                                    ByVal score As Decimal, ByVal first As Boolean)
        ' Positions of @0 and @1 tokens are gathered so each group becomes one sub-key covering
        ' all its positions.
        Dim keys0 As New List(Of Integer)
        Dim keys1 As New List(Of Integer)

        Dim c = keyArr.Length

        For i As Int32 = 0 To c - 1
            Dim dd = keyArr(i)
            Select Case dd
                Case "@0"
                    keys0.Add(i)
                Case "@1"
                    keys1.Add(i)
                Case Else
                    ' Each literal token becomes its own child key. Only at the top level does it
                    ' record its position, so the tokens inside a group carry no positions.
                    Dim writelist As New List(Of Int32)
                    writelist.Add(i)
                    Dim key = mykey.appendKey(True, score)
                    key.keyValue = dd
                    If first Then
                        key.forKey = writelist
                    End If
            End Select
        Next

        If keys0.Count > 0 Then
            Dim subkey = mykey.appendKey(True, score)
            ' Each group sub-key uses averaget mode, and its children come from the group's own
            ' tokens. first is False in the recursion, so forKey is set only at the top level.
            subkey.scoreMode = Key.scoreModeEnum.averaget
            If first Then
                subkey.forKey = keys0
            End If
            ' If group 0 contains @1, this call recurses into group 1; the checks in
            ' checkInputFillKey keep that recursion from looping.
            creatFillKey(group0.Split(" "c), group0, group1, subkey, score, False)
        End If

        If keys1.Count > 0 Then
            Dim subkey = mykey.appendKey(True, score)
            subkey.scoreMode = Key.scoreModeEnum.averaget
            If first Then
                subkey.forKey = keys1
            End If
            creatFillKey(group1.Split(" "c), group0, group1, subkey, score, False)
        End If

    End Sub

    ''' <summary>第 pageNumber 页的试题，按所选的知识点与难度（-1 为全部）。</summary>
    Private Sub bound(ByVal pageNumber As Integer)
        ' Both dropdown values are parsed on every call, so each must hold a numeric value.
        PageNumbersPager1.bind(ListView1, DAL.T2Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
