' Lists the user's ended exams from exam_dal.myEndExamDS in a paged grid and adds an examinee
' filter based on the chosen exam. Button_ok_Click reads the selected radio value, the toexam
' query value, an operator code and a point score, and passes them to addExamee_filter. It then
' turns the result code into either a script that reloads the opener and closes this window, or a
' message.
Imports WebExam.DAL
Partial Class examinee_filter
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' On postbacks the grid keeps its rows from view state; paging rebinds it itself.
        If Not IsPostBack Then
            Dim userId As String = getUserId
            Dim ds As DataSet = exam_dal.myEndExamDS(userId)
            Me.DataGrid1.DataSource = ds
            Me.DataGrid1.DataBind()
        End If

    End Sub

    Private Sub DataGrid1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DataGrid1.PageIndexChanged
        If Me.DataGrid1.CurrentPageIndex >= 0 And Me.DataGrid1.CurrentPageIndex < Me.DataGrid1.PageCount Then
            ' The new index is set before the data is fetched and bound, because a DataGrid pages
            ' over whatever source it receives at bind time.
            Me.DataGrid1.CurrentPageIndex = e.NewPageIndex
            Dim userId As String = getUserId
            Dim ds As DataSet = exam_dal.myEndExamDS(userId)
            Me.DataGrid1.DataSource = ds
            Me.DataGrid1.DataBind()
        End If
    End Sub

    Private Sub Button_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ok.Click
        Dim result As Integer
        Dim RadioName As String = Request.Form("RadioName")
        If Not RadioName Is Nothing Then
            If RadioName <> "" Then
                Dim toexam As String = Me.Request.QueryString("toexam")
                If toexam Is Nothing Then
                    Exit Sub
                End If
                If toexam = "" Then
                    Exit Sub
                End If
                Dim operator_condition As String = Request.Form("operator")
                ' Only operator codes 1 to 4 pass; any other or missing value ends the click with
                ' no output.
                Select Case operator_condition
                    Case "1", "2", "3", "4"
                    Case Else
                        Exit Sub
                End Select

                Dim point As String = Request.Form("point")
                If point Is Nothing Then
                    Exit Sub
                End If
                If point = "" Then
                    Exit Sub
                End If
                ' CSng throws on text that is not a number, so a non-numeric point stops the
                ' handler with an exception.
                Dim ptnum As Single = CSng(point)
                Dim userId As String = getUserId
                result = exam_dal.addExamee_filter(userId, toexam, RadioName, operator_condition, ptnum)
                Select Case result
                    ' Any non-negative result counts as success. -1, -2 and -3 each write a
                    ' message and end the response, and any other negative code falls through with
                    ' no output.
                    Case Is >= 0
                        Dim javascript As String = "<script language='javascript'>window.opener.location=window.opener.location;self.close();</script>"
                        ' Checking the key first keeps the close script from being registered
                        ' twice on one page.
                        If Not ClientScript.IsStartupScriptRegistered("Startup") Then
                            ClientScript.RegisterStartupScript(javascript.GetType(), "Startup", javascript)
                        End If

                    Case -2
                        Response.Write(CStr(GetGlobalResourceObject("globalization", "fail")))
                        Response.End()
                    Case -1
                        Response.Write(CStr(GetGlobalResourceObject("globalization", "objnotexist")))
                        Response.End()
                    Case -3
                        Response.Write(CStr(GetGlobalResourceObject("globalization", "nopower")))
                        Response.End()
                End Select
            End If
        End If
    End Sub

    Private Sub Button_ok_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_ok.PreRender
        ' The browser runs check() first, and a false return from it cancels the postback.
        Button_ok.Attributes.Add("onclick", "javascript:return check();")
    End Sub
End Class
