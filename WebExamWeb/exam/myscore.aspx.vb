' Shows the signed-in user's exams in a grid and turns raw cell values into localized text as each
' row binds. Page_Load binds myExams for the current user id on the first request only.
' RowDataBound then rewrites column 6's boolean as a state label. For finished exams it also turns
' the label in column 8 into a clickable mypaper link, and it replaces column 1's numeric mode
' with its name.
Imports System.Web.UI.WebControls
''' <summary>
''' 我的成绩
''' </summary>
Partial Public Class myscore
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Comparing in lower case matches both "True" and "true".
            Select Case e.Row.Cells(6).Text.ToLower
                Case "false"
                    e.Row.Cells(6).Text = "<font color='red'>" & Resources.globalization.examState0 & "</font>"
                Case "true"
                    e.Row.Cells(6).Text = Resources.globalization.examState1
                    Dim ctl_result As Label = CType(e.Row.Cells(8).Controls(1), Label)
                    ' This runs before column 1 is rewritten below, so mypaper gets the numeric
                    ' mode code and not its localized name.
                    ctl_result.Text = "<span onclick=""mypaper('" & e.Row.Cells(0).Text & "','" & e.Row.Cells(1).Text & "')"" style='cursor: hand'>" & Resources.globalization.mypaper & "</span>"
            End Select
            ' Codes other than 0, 1 and 2 are shown unchanged.
            Select Case e.Row.Cells(1).Text
                Case "0"
                    e.Row.Cells(1).Text = Resources.globalization.paperMode0
                Case "1"
                    e.Row.Cells(1).Text = Resources.globalization.paperMode1
                Case "2"
                    e.Row.Cells(1).Text = Resources.globalization.paperMode2
            End Select
        End If
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            GridView1.DataSource = WebExam.BLL.Exam.ExamineeSystem.myExams(getUserId)
            GridView1.DataBind()
        End If
    End Sub

End Class
