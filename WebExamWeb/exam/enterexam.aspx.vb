Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Security.Principal
Imports System.Web.Security
Imports WebExam.BLL.Exam
Imports WebExam.DAQ
Partial Class enterExam
    Inherits WebExam.Web.PageBase

    ''' <summary>
    ''' DataGrid的Selected的Command，用于参加考试时，所调用的代码
    ''' </summary>
    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.ItemCommand
        ' Only the Select command enters an exam. The row's exam id comes from DataGrid1.DataKeys,
        ' indexed by the clicked row's position.
        If e.CommandName = "Select" Then
            Dim examId As String = DataGrid1.DataKeys(e.Item.ItemIndex).ToString
            Dim ei As ExamSystem = ExamSystem.getExamSystem(examId)
            If ei IsNot Nothing Then
                ' The start time is checked against the server clock. An exam that has not started
                ' yet redirects with the notstartexam code, before any cookie is issued.
                If ei.startTime > Now Then
                    Response.Redirect("~/msg.htm?jm=notstartexam")
                Else
                    Dim username As String = getUserId
                    ' A new non-persistent forms ticket carries the "examinee" role data and
                    ' outlives the exam by 10 minutes. For example, a timeLen of 60 gives a
                    ' lifetime of 70 minutes.
                    Dim authTicket As New FormsAuthenticationTicket(1, username, DateTime.Now, DateTime.Now.AddMinutes(ei.timeLen + 10), False, "examinee")
                    Dim encTicket As String = FormsAuthentication.Encrypt(authTicket)
                    Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, encTicket))
                    Dim userRolesCookie As New HttpCookie("user:roles")
                    userRolesCookie.Value = "examinee"
                    Response.Cookies.Add(userRolesCookie)

                    ' This cookie expires two minutes after the ticket (timeLen + 12). For a
                    ' 60-minute exam, that is 72 minutes.
                    Dim vrCookie As New HttpCookie("WebExam")
                    vrCookie.Value = "Alex Morgan"
                    vrCookie.Expires = Now.AddMinutes(ei.timeLen + 12)
                    Response.Cookies.Add(vrCookie)

                    ' These cookies pass the exam's display settings to the client: the question
                    ' order, whether leaving the page is blocked, and whether all tests show on
                    ' one page. The two flags are sent as "1" or "0".
                    Response.Cookies("paper_testOrder").Value = ei.testRandOrder
                    If ei.lockedPaper Then
                        Response.Cookies("notLeavePage").Value = "1"
                    Else
                        Response.Cookies("notLeavePage").Value = "0"
                    End If
                    If (ei.testsInOnePage) Then
                        Response.Cookies("allTestsDisplay").Value = "1"
                    Else
                        Response.Cookies("allTestsDisplay").Value = "0"
                    End If
                    ' Both ids are URL-encoded so that special characters survive in the rules
                    ' page's query string.
                    Dim redirectUrl As String = "rule.htm?ei=" & Server.UrlEncode(examId) & "&ui=" & Server.UrlEncode(username)
                    Response.Redirect(redirectUrl)
                End If
            Else
                ' The grid offered an exam id that getExamSystem no longer resolves.
                Response.Redirect("~/msg.htm?jm=notexistexam")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each data row's button in cell 0 gets a client-side click script. The code assumes the
    ''' cell's first control is a Button, otherwise the cast fails.
    ''' </summary>
    Private Sub DataGrid1_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemCreated
        Select Case e.Item.ItemType
            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                Dim hcell As TableCell = e.Item.Cells(0)
                Dim button As Button = CType(hcell.Controls(0), Button)

                Dim clicktext As String = "return enterExam(this);"
                Dim str_script As New System.Text.StringBuilder
                With str_script
                    .Append("javascript:")
                    .Append("if(")
                    ' The server's date at render time is written into the script and compared
                    ' with the browser's date. Month uses Now.Month - 1 because JavaScript's
                    ' getMonth is zero-based: March is 3 on the server and 2 in the browser.
                    .Append("(").Append(Now.Year).Append("-new Date().getFullYear()!=0)||")
                    .Append("(").Append(Now.Month - 1).Append("-new Date().getMonth()!=0)||")
                    .Append("(").Append(Now.Day).Append("-new Date().getDate()!=0)")
                    .Append(") {")
                    ' Any date mismatch shows clientTimeError and cancels the click. Only a
                    ' matching date reaches enterExam(this).
                    .Append("alert('").Append(Resources.globalization.clientTimeError).Append("');return false;")
                    .Append("}else {return enterExam(this);}")
                End With
                clicktext = str_script.ToString
                button.Attributes.Add("onclick", clicktext)

        End Select
    End Sub

    Protected Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem
                ' Cells are read by fixed position: 11 holds the use-level flag, 1 the exam id and
                ' 8 the score. These indexes must match the grid's column layout.
                Dim useLevelCell As TableCell = e.Item.Cells(11)
                Dim useLevel As String = useLevelCell.Text

                If (Not String.IsNullOrEmpty(useLevel)) AndAlso useLevel.ToLower() = "true" Then
                    Dim examId As String = e.Item.Cells(1).Text
                    Dim score As String = e.Item.Cells(8).Text
                    ' When the flag is "true" in any letter case, the raw score text is replaced
                    ' by the level text that Grade.getLevel derives from the exam id and score.
                    e.Item.Cells(8).Text = BLL.Exam.Grade.getLevel(examId, score)
                End If

        End Select

    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The grid is bound only on first load. On postbacks, ItemCommand relies on the rows and
        ' DataKeys restored from view state.
        If Not IsPostBack Then
            DataGrid1.DataSource = ExamineeSystem.myExams(getUserId)
            DataGrid1.DataBind()
        End If
    End Sub

End Class
