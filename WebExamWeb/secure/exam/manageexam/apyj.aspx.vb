' When the exam's administrator confirms, the posted form is turned into two sets of data for the
' exam named by the query-string id. Fields named keyid_ become CheckPaperClass entries queued
' with their group number, and fields named ul_ become checker-to-group rows. If no keyid_ field
' was posted, the user is sent to a message page. Otherwise the exam's checker groups are rebuilt
' from the ul_ rows and the queue is handed to assignCheckGroup.
Imports System.Collections.Generic
Imports WebExam.BLL.Exam
Imports WebExam.DAQ

Partial Class apyj
    Inherits PageBase

    Protected Sub btnconfirm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnconfirm.Click
        '取得总的行数
        Dim keyCount As Int16 = Request.Form.Count - 1
        Dim examId As String = Request.QueryString("id")
        If examId Is Nothing Then Return
        Dim userId As String = getUserId
        Dim es As ExamSystem = ExamSystem.getExamSystem(examId)
        If es Is Nothing Then Return
        Dim random As Boolean = es.random
        Dim administrator As String = es.administrator
        ' Any user other than the exam's administrator gets an empty response, and nothing is
        ' changed.
        If userId <> administrator Then Return
        '记录选择后的数据以备回滚
        Dim keyList As Queue = New Queue()
        Dim managerDataList As List(Of CheckerGroupTable.CheckerGroupData) = New List(Of CheckerGroupTable.CheckerGroupData)
        Dim groupFlag As Boolean = False
        For i As Int16 = 0 To keyCount
            Dim key As String = Request.Form.GetKey(i)
            '组id是从前台提交过来的，无需再次回滚
            If Mid(key, 1, 6) = "keyid_" Then
                ' The posted value is converted to Int16; a group of 0 equals Nothing and ends the
                ' handler with nothing saved.
                Dim _groupId As Int16 = Request.Form(key)
                If _groupId = Nothing Then Return
                Dim pack As ExamSystem.CheckPaperClass
                pack.GroupNo = _groupId
                'IndexOf 的索引位置是从0开始的
                Dim j As Int32 = key.IndexOf("_", 1)
                ' Example: "keyid_A12_3" becomes "A12_3", then is cut at the "_" at index 3 to
                ' "A12", giving testClass "A" and KeyId "12".
                key = key.Substring(6)
                j = key.IndexOf("_", 1)
                If j <> -1 Then
                    key = key.Substring(0, j)
                End If
                pack.testClass = key.Chars(0)
                'IndexOf 和 Substring 都是从0开始的
                pack.KeyId = key.Substring(1)
                keyList.Enqueue(pack)
                groupFlag = True
            End If
            '管理员分配组，需要回滚
            If Mid(key, 1, 3) = "ul_" Then
                Dim checkers As String = Request.Form(key).ToString
                ' Empty entries, such as the one a trailing comma in "u1,u2," leaves, are skipped.
                Dim pArray As String() = Split(checkers, ",")
                For j As Int32 = 0 To pArray.Length - 1
                    If pArray(j) <> "" Then
                        Dim manageData As CheckerGroupTable.CheckerGroupData = New CheckerGroupTable.CheckerGroupData()
                        manageData.examId = examId
                        manageData.checker = pArray(j)
                        ' For example, "ul_4" gives group 4.
                        Dim groupNo As Int32 = key.Substring(3)
                        If groupNo = Nothing Then Return
                        manageData.groupNo = groupNo
                        managerDataList.Add(manageData)
                    End If
                Next

            End If
        Next
        If Not groupFlag Then
            Response.Redirect("~/msg.htm?jm=nocheckedtest", True)
        Else
            Dim errorInfo As String = Nothing
            ' Because the groups are deleted first, the posted ul_ lists replace the stored groups
            ' instead of adding to them.
            CheckerGroupTable.deleteGroup(examId, errorInfo)
            For Each manageData As CheckerGroupTable.CheckerGroupData In managerDataList
                CheckerGroupTable.addCheckerGroup(manageData.examId, manageData.checker, manageData.groupNo, errorInfo)
            Next
            If Not es.assignCheckGroup(userId, keyList, errorInfo) Then
                ' If errorInfo comes back empty after a failure, the localized failure text is
                ' shown.
                If String.IsNullOrEmpty(errorInfo) Then errorInfo = Resources.globalization.fail
                Response.Write("<script language='javascript'>alert('" + errorInfo + "')</script>")
                Return
            Else
                ' The return path is encoded once as the id value and again as the message page's
                ' r parameter.
                Dim returnUrl As String = "secure/exam/manageexam/checkplan.aspx?id=" + Server.UrlEncode(examId)
                Response.Redirect("~/msg.htm?jm=checkassignsucsess&r=" + Server.UrlEncode(returnUrl), True)
            End If
        End If
    End Sub

    Protected Sub btnconfirm_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles btnconfirm.PreRender
        ' If the client function returns false, the postback is cancelled.
        btnconfirm.Attributes.Add("onclick", "return btnconfirm_onclick();")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'http://support.microsoft.com/kb/812935
        Response.Buffer = True
        ' A past expiry date and zero minutes make the browser fetch the page anew each time.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.Expires = 0
        'For IE
        Response.CacheControl = "no-cache"
        'For Netscape
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
End Class
