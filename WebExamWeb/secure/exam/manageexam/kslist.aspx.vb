Imports System.Web.UI.WebControls
Imports WebExam.BLL.Exam
Imports WebExam.BLL
Imports System.Text
Partial Class examuserlist
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Manages the examinee list of the exam whose id is in the "id" query string: adding examinees
    ''' by sub-department, department, user list or group, deleting them, letting them re-enter,
    ''' binding allowed IP addresses, and opening score or print pages. The handlers look up the
    ''' exam with ExamSystem.getExamSystem and call the exam or its ExamineeList with the current
    ''' user id and a msg variable, which they show when a call returns False. Most successful
    ''' changes end in refreshPage, which rebinds the grid through the pager. IP text is checked by
    ''' checkIpForm and checkIpRange before alignExameeIp is called.
    ''' </summary>
    Public Sub New()
    End Sub

    Private Sub btnaddUserFromDepart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnaddUserFromDepart.Click
        Dim strExamid As String
        Dim strPart As String
        Dim lPart As Long
        Dim strUsers As String
        Dim strGroup As String
        Dim lGroup As Long
        Dim ExamineeList As ExamineeListSystem
        Dim msg As String

        strExamid = Request.QueryString("id")
        strUsers = Request.Form("addUsersBox")
        strPart = Request.Form("addPartBox")
        strGroup = Request.Form("addSubPartBox")
        ' The three box values are converted to Long by implicit conversion; a value of -1 or less
        ' marks that source as not chosen.
        lPart = strPart
        lGroup = strGroup

        If Not (strExamid = "") Then
            ' The null-conditional gives Nothing when the exam does not exist, and then nothing is
            ' added and the page is not refreshed.
            ExamineeList = ExamSystem.getExamSystem(strExamid)?.ExamineeList
            If Not ExamineeList Is Nothing Then
                msg = Nothing
                ' A chosen sub-department is added first, and the department or user-list branch
                ' below still runs afterwards, so one click can add from two sources.
                If lGroup > -1 AndAlso Not ExamineeList.addExamineesBySubDepart(getUserId, lGroup, msg) Then
                    Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
                    Exit Sub
                End If
                ' The user list is read only when no department is chosen; with lPart = 5,
                ' department 5 is added and addUsersBox is ignored.
                If lPart > -1 Then
                    If Not ExamineeList.addExamineesByDepart(getUserId, lPart, msg) Then
                        Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
                        Exit Sub
                    End If
                Else
                    If Not strUsers = "" Then
                        ' Ids are added one at a time, and the first failure exits, so users added
                        ' before it stay in the list.
                        Dim arrUsersIDs() As String = strUsers.Split(",")
                        Dim sUserID As String
                        For Each sUserID In arrUsersIDs
                            If Not ExamineeList.addExaminee(getUserId, sUserID, msg) Then
                                Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
                refreshPage()
            End If

        Else
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
            Exit Sub
        End If
    End Sub

    Private Sub BtnadduserFromgroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnadduserFromgroup.Click
        Dim sExamid As String
        Dim sGroupIDs As String
        Dim sMsg As String

        Dim ListExaminee As ExamineeListSystem
        sExamid = Request.QueryString("id")
        sGroupIDs = Request.Form("addusers")


        If sExamid <> "" And sGroupIDs <> "" Then
            sMsg = ""

            ListExaminee = ExamSystem.getExamSystem(sExamid)?.ExamineeList

            If ListExaminee Is Nothing Then
                ' A missing exam is not an error here: its message code goes out through the same
                ' jm redirect as a success.
                sMsg = "keywordnotexexist"
            Else
                If Not ListExaminee.examAddGroup(getUserId, sGroupIDs.Split(","), sMsg) Then
                    Response.Redirect("~/msg.htm?m=" & Server.UrlEncode(sMsg) & "&r=secure/common/mygroup/mygroup.aspx", True)
                    Exit Sub
                End If
            End If
            Response.Redirect("~/msg.htm?jm=" & Server.UrlEncode(sMsg) & "&r=secure/common/mygroup/mygroup.aspx", True)
        Else
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If
    End Sub

    Private Function checkIpRange(ByVal ip1 As String, ByVal ip2 As String) As Boolean
        Dim ip1Sect As String() = ip1.Split(".".ToCharArray)
        Dim ip2Sect As String() = ip2.Split(".".ToCharArray)
        Dim i As Integer
        For i = 0 To ip1Sect.Length - 1
            Dim part1 As Integer = CInt(ip1Sect(i))
            Dim part2 As Integer = CInt(ip2Sect(i))
            If part1 < part2 Then
                Return True
            ElseIf part1 > part2 Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Function checkIpForm(ByVal ipValue As String) As Boolean
        ' The pattern requires four dot-separated groups of one to three digits, so "1.2.3" or
        ' "a.b.c.d" fail at once.
        Dim regex As New  System.Text.RegularExpressions.Regex("^\d{1,3}(\.\d{1,3}){3}$")
        If regex.IsMatch(ipValue) Then
            Dim IPArr As String() = ipValue.Split(".".ToCharArray)
            Dim piece As String
            For Each piece In IPArr
                If CInt(piece) > 255 Then
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function

    '计算机IP
    Private Sub BtnIp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnIp.Click
        Dim ip1 As String = Request.Form("ip1")
        Dim ip2 As String = Request.Form("ip2")
        Dim examId As String = Request.QueryString("id")


        ' Redirect with True ends the response, so each failed check stops the handler and the
        ' checks after it do not run.
        If ip1 Is Nothing Or examId Is Nothing Or ip2 Is Nothing Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If

        If Not checkIpForm(ip1) Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If
        If Not checkIpForm(ip2) Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If


        If (checkIpRange(ip1, ip2) = False) Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If

        Dim range As String
        range = Request.Form("range")

        If range Is Nothing Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If

        Dim userId As String = getUserId

        Dim exam As ExamSystem = ExamSystem.getExamSystem(examId)
        If exam Is Nothing Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        End If

        ' A range of "1" binds the IP range to all examinees through the overload without a user
        ' list; any other value uses only the rows ticked in "select".
        Dim isAll As Boolean = range = "1"
        Dim msg As String = Nothing
        Dim result As Boolean
        If Not isAll Then
            Dim selects As String = Request.Form("select")
            Dim users As String() = Split(selects, ",")
            ' Split never returns an empty array, so the check that does the work is selects =
            ' Nothing, which for a String is also True for "".
            If users.Length = 0 Or selects = Nothing Then
                Response.Redirect("~/msg.htm?jm=datanotvalid", True)
            End If
            result = exam.alignExameeIp(userId, ip1, ip2, users, msg)
        Else
            result = exam.alignExameeIp(userId, ip1, ip2)
        End If
        If Not result Then
            ' Any False result is reported as a missing permission; msg is not shown.
            Response.Redirect("~/msg.htm?jm=nopower", True)
        Else
            refreshPage()
        End If

    End Sub

    Private Sub DataGriduser_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGriduser.ItemCommand
        Select Case e.CommandName
            Case "addscore"

                ' DataKeys gives the key of the clicked row, which is passed as the examinee id.
                Dim sUserID As String = DataGriduser.DataKeys(e.Item.ItemIndex)

                Dim sExamID As String = Request.QueryString("id")
                If Len(sExamID) = 0 Then
                    Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                    Exit Sub
                End If

                Response.Redirect(String.Format("carescore.aspx?examid={0}&userid={1}", sExamID, sUserID), True)
            Case "ChangeMachine"
                Dim examineeId As String = DataGriduser.DataKeys(e.Item.ItemIndex)
                Dim range As Integer = CInt(Request.Form("changeM"))

                Dim examId As String = Request.QueryString("id")
                If Len(examId) = 0 Then
                    Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                    Exit Sub
                End If

                Dim exam As ExamSystem = ExamSystem.getExamSystem(examId)
                If exam Is Nothing Then
                    Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                    Exit Sub
                End If
                Dim ip1, ip2 As String
                ip1 = Nothing
                ip2 = Nothing

                ' 2 takes a start and end address from ip3 and ip4, and 3 takes one address from
                ' ip5 as both ends. Case 1 and any value not listed leave ip1 and ip2 as Nothing.
                Select Case range

                    Case 1
                    Case 2
                        Dim text1, text2 As String
                        text1 = Request.Form("ip3")
                        text2 = Request.Form("ip4")
                        If text1 Is Nothing Or text2 Is Nothing Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                            Exit Sub
                        End If
                        If Not checkIpForm(text1) Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                        End If
                        If Not checkIpForm(text2) Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                        End If
                        If Not checkIpRange(text1, text2) Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                        End If
                        ip1 = text1
                        ip2 = text2
                    Case 3
                        Dim text As String = Request.Form("ip5")
                        If text Is Nothing Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                        End If
                        If Not checkIpForm(text) Then
                            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
                        End If
                        ip1 = text
                        ip2 = text
                End Select

                ' The single examinee goes to the same list overload used for ticked rows in
                ' BtnIp_Click.
                Dim examineeIds As String() = {examineeId}

                Dim userId As String = getUserId
                Dim msg As String
                msg = Nothing
                If (exam.alignExameeIp(userId, ip1, ip2, examineeIds, msg)) Then
                    refreshPage()
                Else
                    Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
                End If
        End Select
    End Sub

    Private Sub BtnIp_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles BtnIp.PreRender
        ' The postback goes ahead only when the client function submitIp returns true.
        BtnIp.Attributes.Add("onclick", "if(!submitIp())return false;")
    End Sub

    Private Sub DataGriduser_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGriduser.ItemCreated
    End Sub

    Protected Sub btndel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btndel.Click
        Dim selects As String = Request.Form("select")
        Dim users As String() = Split(selects, ",")
        ' As in BtnIp_Click, the Nothing comparison also catches an empty selection, and the
        ' handler then does nothing.
        If selects = Nothing Or users.Length = 0 Then
            Exit Sub
        End If

        Dim examId As String = Request.QueryString("id")
        Dim examList As ExamineeListSystem
        examList = ExamSystem.getExamSystem(examId)?.ExamineeList
        If examList Is Nothing Then
            Exit Sub
        End If
        Dim msg As String = Nothing
        ' Deletion works on the ids ticked in the grid's "select" inputs.
        If (examList.deleteExaminee(getUserId, users, msg)) Then
            refreshPage()

            ' The success alert is written as inline script after the grid is rebound, using the
            ' localized "success" resource.
            Response.Write("<script language=javascript>")
            Response.Write("alert('" & GetGlobalResourceObject("globalization", "success") & "')")
            Response.Write("</script>")
        Else
            Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
        End If
    End Sub

    Protected Sub btndel_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles btndel.PreRender
        ' Setting cancelBubble stops the browser click from reaching click handlers on enclosing
        ' elements.
        btndel.Attributes.Add("onclick", "event.cancelBubble = true;")
    End Sub

    Protected Sub btnreexam_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnreexam.Click
        Dim selects As String = Request.Form("select")
        Dim users As String() = Split(selects, ",")
        If selects = Nothing Or users.Length = 0 Then
            Exit Sub
        End If

        Dim examId As String = Request.QueryString("id")
        If examId = "" Then
            Exit Sub
        End If
        Dim exam As ExamSystem = ExamSystem.getExamSystem(examId)
        If exam Is Nothing Then
            Exit Sub
        End If
        Dim msg As String = Nothing
        ' The same "select" ids are passed to reEnterExam on the exam itself rather than on its
        ' ExamineeList.
        If (exam.reEnterExam(getUserId, users, msg)) Then
            refreshPage()
        Else
            Master.displayMsg(msg, WebExam.Web.Page.iconType.IconError)
        End If
    End Sub

    Protected Sub btnreexam_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles btnreexam.PreRender
        btnreexam.Attributes.Add("onclick", "event.cancelBubble = true;")
    End Sub


    Protected Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' Opens the print page for the same exam id as this page.
        Response.Redirect("print.aspx?examid=" + Request.QueryString("id"))
    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        ' Rebinding reads the pager's CurrentPageNumber, so the grid shows the page just chosen.
        refreshPage()
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first load binds here; postbacks rebind from the handlers that change data.
        If Not IsPostBack Then refreshPage()
    End Sub

    Private Sub refreshPage()
        ' The raw id is HTML-encoded before it is shown in the label.
        Lbl_examid.Text = Server.HtmlEncode(Request.QueryString("id"))
        Dim es As ExamSystem = ExamSystem.getExamSystem(Request.QueryString("id"))
        ' If the exam is not found, the label is still set but the grid is left unbound.
        If es IsNot Nothing Then PageNumbersPager1.bind(DataGriduser, es.ExamineeList.examinees().DefaultView, PageNumbersPager1.CurrentPageNumber)
    End Sub
End Class
