' Prepares the editing page for one test item of a subject. Page_Load first turns off caching and
' fills LB_keyPoint through bound. When testid is positive and the signed-in user maps to a role
' object, it loads the item's row and registers one script block named "test". That block defines
' _para with the parent window's second frame, the degree, comma-joined knowledge point ids, the
' text and flag array, two key values and an explanation. Without a positive testid only the frame
' reference is emitted, for adding a new item.
Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Imports WebExam.UI.Utilities

Partial Class secure_editJudgetest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'IE7中在编辑填空时只有第一空可以输入内容，再编辑后面的内容时IE7不提供光标且不能输入数据（且必须刷新当前页面后第一空又可以正常编辑，如此反复），
        '将其改为没有IE那样的现象，需要清空缓存即可解决（并非是Response.Clear()函数）。
        Response.Buffer = True
        ' An absolute expiry one day in the past, Expires = 0 and the two no-cache headers make
        ' the browser fetch the page again on each visit, which the existing comment ties to the
        ' input-cursor problem.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        '试题所属知识点及所在科目
        Dim subjectId As String = Request.QueryString("subjectid")
        ' With no subjectid in the query string the page renders neither list items nor a script
        ' block.
        If Len(subjectId) = 0 Then
            Return
        Else
            ' CType throws on a non-numeric subjectid, so a malformed query fails the request
            ' instead of returning quietly.
            Dim subject_Id As Int64 = CType(subjectId, Int64)
            bound(subject_Id)
            '若有试题待编辑则参数化页面中的脚本
            Dim testId As Int64 = CType(Request.QueryString("testid"), Int64)
            If testId > 0 Then '编辑待修改的试题
                Dim errMsg As String = Nothing
                Dim testStore As New BLL.JudgeTestStore(subject_Id)
                Dim uid As String = HttpContext.Current.User.Identity.Name '当前用户，这里一定是合法用户（由前一个页面的访问过程保证）
                ' An empty user name and an unauthenticated identity are both reported as a
                ' session timeout.
                If Len(uid) = 0 Then
                    WebMsg1.displayMsg(Resources.globalization.timeOut)
                    Return
                ElseIf HttpContext.Current.User.Identity.IsAuthenticated = False Then
                    WebMsg1.displayMsg(Resources.globalization.timeOut)
                    Return
                End If
                Dim roleUser As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(uid)
                If roleUser Is Nothing Then
                    WebMsg1.displayMsg(Resources.globalization.timeOut)
                Else
                    Dim t As DAQ.TableData.T3Data = Nothing
                    Dim kpDic As Dictionary(Of Int64, String) = Nothing
                    ' getByTestId returns its results through t, kpDic and errMsg; errMsg is what
                    ' gets shown when it returns False.
                    If testStore.getByTestId(roleUser, testId, t, kpDic, errMsg) Then
                        Dim tRows As DataRowCollection = t.Tables("t3").Rows
                        If tRows.Count = 0 Then
                            errMsg = Resources.globalization.testNotExists
                            WebMsg1.displayMsg(errMsg)
                            Return
                        ElseIf ClientScript.IsClientScriptBlockRegistered("test") Then
                            Return
                        End If
                        Dim trow As DataRow = tRows(0)
                        Dim sb As New StringBuilder
                        sb.Append("var _test=new Array();")
                        sb.Append(String.Format("_test[0]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(5), String))))
                        If CType(trow(4), Boolean) Then
                            sb.Append("_test[1]=true;")
                        Else
                            sb.Append("_test[1]=false;")
                        End If
                        sb.Append("var _keyArr=new Array();")
                        ' Column 8 goes to _keyArr[0] and column 7 to _keyArr[1]. Both decimals
                        ' are written inside single quotes, so the script receives them as
                        ' strings.
                        sb.Append(String.Format("_keyArr[0]='{0}';_keyArr[1]='{1}';", CType(trow(8), Decimal), CType(trow(7), Decimal)))
                        Dim kpIds As New System.Text.StringBuilder
                        For Each key As KeyValuePair(Of Int64, String) In kpDic
                            kpIds.Append(key.Key).Append(",")
                        Next
                        Dim kpId As String = ""
                        ' The trailing comma is removed, so ids 3 and 7 give "3,7," which becomes
                        ' "3,7". An empty dictionary leaves kpId as "".
                        If kpIds.Length > 0 Then kpId = kpIds.ToString.Substring(0, kpIds.Length - 1)
                        Dim explain As String = "''"
                        ' explain is already a complete single-quoted literal ('' when column 9 is
                        ' null), so it is concatenated directly into _para[6].
                        If trow.IsNull(9) = False Then explain = "'" + ClientAPI.GetSafeJSString(CType(trow(9), String)) + "'"
                        sb.Append(String.Format("var _kpIdStr=""{0}"";", kpId))
                        sb.Append(String.Format("var _degree=""{0}"";", CType(trow(2), Byte)))
                        ' _para is assigned without var, so it is a global that the page's script
                        ' reads; slot 5 is always the constant 1.
                        sb.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=_keyArr;_para[5]=1;_para[6]=" + explain + ";")
                        ClientScript.RegisterClientScriptBlock(Me.GetType(), "test", sb.ToString, True)
                    Else
                        WebMsg1.displayMsg(errMsg)
                    End If
                End If
            ElseIf Me.ClientScript.IsClientScriptBlockRegistered("test") = False Then '新添加试题
                Dim sb As New StringBuilder
                ' For a new item only the frame reference is supplied, and the other _para slots
                ' stay undefined.
                sb.Append("_para=new Array();_para[0]=parent.window.frames[1];")
                ClientScript.RegisterClientScriptBlock(Me.GetType, "test", sb.ToString, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one list item per reader row, with the text from column 1 and the value from the Int64
    ''' in column 0.
    ''' </summary>
    Private Sub bound(ByVal subjectId As Int64)
        Dim reader As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectId)
        While reader.Read
            Dim lItem As New ListItem(reader.GetString(1), reader.GetInt64(0))
            LB_keyPoint.Items.Add(lItem)
        End While
        If reader IsNot Nothing Then reader.Close()
    End Sub

End Class
