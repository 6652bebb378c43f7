' Lists the current user's ended exams in GridView1 and rebinds it from myTimeEndExamDS after
' paging, after each row command and after each delete, because the grid is bound by hand.
' RowDataBound rewrites each data row by fixed column position. It replaces the mode code with
' localized text, points the links at client functions carrying the row's exam id, and keeps the
' static-conversion button only where the random box is checked. Errors from that conversion are
' shown through Master.displayMsg.
Imports WebExam.BLL.Exam
Partial Class jsks
    Inherits PageBase

    ''' <summary>
    ''' Returns the base Master retyped as Page, so handlers here can call its displayMsg.
    ''' </summary>
    Public Shadows ReadOnly Property Master() As Page
        Get
            Return MyBase.Master
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The grid is bound only on first load; postbacks are left to the handlers below, which
        ' rebind it themselves.
        If Not IsPostBack Then
            Dim userId As String = getUserId
            Dim GridViewSource As DataSet = DAL.exam_dal.myTimeEndExamDS(userId)
            GridView1.DataSource = GridViewSource
            GridView1.DataBind()
        End If
    End Sub

    Protected Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        Dim userId As String = getUserId
        Dim GridViewSource As DataSet = DAL.exam_dal.myTimeEndExamDS(userId)
        ' PageIndex is set before DataBind so that the rows of the new page are the ones built.
        GridView1.PageIndex = e.NewPageIndex
        GridView1.DataSource = GridViewSource
        GridView1.DataBind()
    End Sub

    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles GridView1.RowCommand
        Dim userId As String = getUserId
        Select Case e.CommandName
            Case "staticExam"
                ' CommandArgument holds the row's index within the page shown, and column 0 holds
                ' the exam id.
                Dim examId As String = GridView1.Rows(CInt(e.CommandArgument)).Cells(0).Text
                Dim es As ExamSystem = ExamSystem.getExamSystem(examId)
                If es Is Nothing Then Return
                Dim errorInfo As String = Nothing
                If Not es.changeToStaticExam(userId, errorInfo) Then
                    Master.displayMsg(errorInfo, Global.WebExam.Web.Page.iconType.Error, Nothing, Global.WebExam.Web.Page.buttonType.OK)
                Else
                    ' Redirecting with True ends the response, so the rebind below runs only after
                    ' a failure or after any other command.
                    Response.Redirect("endexam.aspx", True)
                End If
        End Select
        Dim GridViewSource As DataSet = DAL.exam_dal.myTimeEndExamDS(userId)
        GridView1.DataSource = GridViewSource
        GridView1.DataBind()
    End Sub

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim id As String = e.Row.Cells(0).Text
            Dim st As String = e.Row.Cells(1).Text
            ' Codes other than 0, 1 and 2 are left as they are.
            If st = "0" Then
                e.Row.Cells(1).Text = Resources.globalization.paperMode0
            ElseIf st = "1" Then
                e.Row.Cells(1).Text = Resources.globalization.paperMode1
            ElseIf st = "2" Then
                e.Row.Cells(1).Text = Resources.globalization.paperMode2
            End If

            Dim ViewHyp As HyperLink = CType(e.Row.Cells(4).Controls(0), HyperLink)
            ViewHyp.NavigateUrl = String.Format("javascript:examInfo('{0}')", id)

            Dim ExportHyp As HyperLink = CType(e.Row.Cells(5).Controls(0), HyperLink)
            ExportHyp.NavigateUrl = String.Format("javascript:examInfo_onclick('{0}')", id)

            Dim LinBut_del As LinkButton = CType(e.Row.Cells(6).Controls(0), LinkButton)
            LinBut_del.Attributes.Add("onclick", "return confirmdel();")

            Dim delButCell As TableCell = e.Row.Cells(7)
            ' Column 7 holds the static-conversion button, column 9 the checkplan link and column
            ' 11 the random flag; any change to the grid's columns must keep these positions.
            Dim LinBut_delobjFORstatic As LinkButton = CType(e.Row.Cells(7).Controls(0), LinkButton)
            Dim staticHyp As HyperLink = CType(e.Row.Cells(9).Controls(0), HyperLink)
            Dim random As CheckBox = CType(e.Row.Cells(11).Controls(0), CheckBox)

            If random.Checked Then
                LinBut_delobjFORstatic.Attributes.Add("onclick", "return confirmStatic();")
            Else
                ' For exams that are not random, the button is removed and its cell is left empty.
                delButCell.Controls.Remove(LinBut_delobjFORstatic)
            End If

            staticHyp.NavigateUrl = String.Format("javascript:checkplan('{0}')", id)

            Dim ApyjHyp As HyperLink = CType(e.Row.Cells(8).Controls(0), HyperLink)
            ApyjHyp.NavigateUrl = String.Format("javascript:apyj('{0}')", id)

            Dim JsksHyp As HyperLink = CType(e.Row.Cells(10).Controls(0), HyperLink)
            JsksHyp.NavigateUrl = String.Format("javascript:grade('{0}')", id)
        End If
    End Sub

    Protected Sub GridView1_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles GridView1.RowDeleting
        If GridView1.Rows.Count >= 1 Then
            ' e.RowIndex counts rows within the page shown, and column 0 holds the exam id.
            Dim id As String = GridView1.Rows(e.RowIndex).Cells(0).Text
            Dim userId As String = getUserId
            ExamSystem.delExam(id, userId, "")
            Dim GridViewSource As DataSet = DAL.exam_dal.myTimeEndExamDS(userId)
            GridView1.DataSource = GridViewSource
            ' Going back to page 0 keeps the page index from pointing past the end once the list
            ' has shrunk.
            GridView1.PageIndex = 0
            GridView1.DataBind()
        End If
        ' Cancelling stops the grid's own delete step, since the exam has already been deleted
        ' through ExamSystem and the grid has no data source control.
        e.Cancel() = True
    End Sub

End Class
