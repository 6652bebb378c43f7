' Prepares the edit screen for an answer test within a subject. It fills a key-point list box from
' the subject's keywords, then, when a test id is given, loads that test for the signed-in user's
' role object. It passes the test's fields to the browser as a client script block that also
' points at the parent window's second frame. Without a test id it registers only that frame
' reference.
Imports WebExam.BLL.User.UserRoleSystem
Imports System.Text

Partial Class secure_editAnswertest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Marks the response as already expired and uncacheable, so the browser fetches fresh test
        ' data on every visit.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddDays(-1)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")
        Dim st As String = Request.QueryString("subjectid")
        ' A missing or empty subjectid ends the load with nothing bound and no script registered.
        If Len(st) = 0 Then Exit Sub
        Dim subjectid As Long = CLng(st)
        '绑定所有关键点
        bound(subjectid)

        st = Request.QueryString("testid")
        ' A missing testid converts to 0 and takes the Else branch; a non-numeric value throws.
        Dim testid As Long = CLng(st)
        If testid > 0 Then
            Dim errMsg As String = Nothing
            Dim ts As New BLL.AnswerTestStore(subjectid)
            Dim userAccount As String = User.Identity.Name
            If Len(userAccount) = 0 Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Exit Sub
            End If
            Dim roleUser As BLL.User.UserRoleSystem
            If Not User.Identity.IsAuthenticated Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Exit Sub
            End If
            roleUser = getInstance(userAccount)
            If roleUser Is Nothing Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Exit Sub
            End If
            Dim ds As DAQ.TableData.T4Data = Nothing
            Dim kp As Dictionary(Of Long, String) = Nothing
            ' On failure getByTestId leaves its message in errMsg, which is shown as is.
            If ts.getByTestId(roleUser, testid, ds, kp, errMsg) Then
                Dim rows As DataRowCollection = ds.Tables("t4").Rows
                If rows.Count = 0 Then
                    errMsg = Resources.globalization.testNotExists
                    WebMsg1.displayMsg(errMsg)
                ElseIf Not ClientScript.IsClientScriptBlockRegistered("test") Then
                    Dim js As New StringBuilder '--绑定数据
                    js.Append("var _test=new Array();")
                    Dim row As DataRow = rows(0)
                    ' Column 0 and column 2 are escaped for a double-quoted JavaScript string;
                    ' column 6 becomes a literal true or false.
                    js.Append(String.Format("_test[0]=""{0}"";_test[1]=""{1}"";", UI.Utilities.ClientAPI.GetSafeJSString(CStr(row(0))), UI.Utilities.ClientAPI.GetSafeJSString(CStr(row(2)))))
                    If CBool(row(6)) Then
                        js.Append("_test[2]=true;")
                    Else
                        js.Append("_test[2]=false;")
                    End If
                    Dim kpIdsStr As New StringBuilder
                    For Each kpEntity As KeyValuePair(Of Long, String) In kp
                        kpIdsStr.Append(kpEntity.Key).Append(",")
                    Next
                    Dim kpIds As String = ""
                    If kpIdsStr.Length > 0 Then
                        ' Drops the trailing comma, so keys 3 and 7 give "3,7"; an empty
                        ' dictionary leaves "".
                        kpIds = kpIdsStr.ToString.Substring(0, kpIdsStr.Length - 1)
                    End If
                    js.Append(String.Format("var _kpIdStr=""{0}"";", kpIds))
                    ' CByte throws on a value above 255.
                    js.Append(String.Format("var _degree=""{0}"";", CByte(row(4))))
                    ' Defaults to an empty single-quoted JavaScript string when column 8 is null.
                    Dim jsf As String = "''"
                    If Not row.IsNull(8) Then jsf = "'" & UI.Utilities.ClientAPI.GetSafeJSString(CStr(row(8))) & "'" '自动组卷难度系数
                    '-----------注册客户端参数
                    js.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=null;_para[5]=1;_para[6]=" & jsf & ";")
                    ClientScript.RegisterClientScriptBlock(Me.GetType, "test", js.ToString, True)
                End If
            Else
                WebMsg1.displayMsg(errMsg)
            End If
        Else
            If Not ClientScript.IsClientScriptBlockRegistered("test") Then
                Dim js As New StringBuilder '--绑定数据
                ' A new test gets only the frame reference, with no test values or key points.
                js.Append("_para=new Array();_para[0]=parent.window.frames[1];")
                ClientScript.RegisterClientScriptBlock(Me.GetType, "test", js.ToString, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one item per keyword row, with column 1 as the text and the Int64 column 0 as the
    ''' value.
    ''' </summary>
    Private Sub bound(ByVal subjectId As Long)
        Dim rd As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectId)
        While rd.Read
            Dim li As New System.Web.UI.WebControls.ListItem(rd.GetString(1), CStr(rd.GetInt64(0)))
            LB_keyPoint.Items.Add(li)
        End While
        If rd IsNot Nothing Then rd.Close()
    End Sub

End Class
