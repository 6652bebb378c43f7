Imports Microsoft.VisualBasic
Imports System.Security.Principal
Imports WebExam.BLL
Imports WebExam.BLL.Exam

Partial Class webenterlist
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DataGrid1.ItemCommand

        ' An empty user id means nobody is logged on, so the user is sent to the logon page before
        ' any registration is tried.
        Dim userName As String = getUserId()
        If Len(userName) = 0 Then
            Response.Redirect("~/secure/logon.aspx")
            Exit Sub
        End If
        Dim message As String = Nothing
        Select Case e.CommandName
            Case "Select"
            Dim index As Integer = e.Item.ItemIndex
            ' The exam id is read from the Label that is the second control of cell 0 in the
            ' clicked row.
            Dim examIdLabel As Label = CType(DataGrid1.Items(index).Cells(0).Controls(1), Label)
            Dim examId As String = examIdLabel.Text

            Dim ei As ExamSystem = ExamSystem.getExamSystem(examId)
            ' A missing exam or examinee list sets objnotexist. Exit Select then skips
            ' registration, and the message is still shown.
            If ei Is Nothing Then
                message = Resources.globalization.objnotexist
                Exit Select
            End If
            Dim examineeList As ExamineeListSystem = ei.ExamineeList
            If examineeList Is Nothing Then
                message = Resources.globalization.objnotexist
                Exit Select
            End If

            Dim sysUser As WebExam.BLL.User.UserSystem = WebExam.BLL.User.UserSystem.getInstance(userName)
            ' A missing user or department leaves the handler without showing any message.
            If sysUser Is Nothing Then
                Exit Sub
            End If
            Dim departmentid As Long = sysUser.userDepartmentId
            Dim department As DepartmentSystem = DepartmentSystem.getInstance(departmentid)
            If department Is Nothing Then
                Exit Sub
            Else
                Dim level As String = department.level
                ' The department's level loses its last comma-separated segment: "1,5,12" becomes
                ' "1,5", and a level with no comma becomes an empty string.
                Dim i As Integer = level.LastIndexOf(",")
                If i = -1 Then
                    level = ""
                Else
                    level = level.Substring(0, i)
                End If

                ' A message that registerExaminee leaves non-empty is kept. Otherwise, results 0
                ' (newly registered) and 1 (already registered) both show success, and -1 shows
                ' nopower. Any other result leaves message as it was.
                Select Case WebExam.DAQ.ExamForDepartTable.registerExaminee(examId, userName, departmentid, level, message)
                    Case 0 '注册入库
                        If String.IsNullOrEmpty(message) Then
                            message = Resources.globalization.success
                        End If
                        Exit Select
                    Case 1 '已经注册过
                        If String.IsNullOrEmpty(message) Then
                            message = Resources.globalization.success
                        End If
                        Exit Select
                    Case -1 '不能注册
                        If String.IsNullOrEmpty(message) Then
                            message = Resources.globalization.nopower
                        End If
                        Exit Select
                End Select

            End If
        End Select
        ' The label is shown even when message is Nothing, for example after a command other than
        ' Select.
        msg.Visible = True
        msg.Text = message

    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The list of freely enterable exams is bound only on first load, so postbacks use the
            ' rows restored from view state.
            DataGrid1.DataSource = WebExam.DAQ.ExamForDepartTable.freeEnterExams()
            DataGrid1.DataBind()
        End If
    End Sub

End Class
