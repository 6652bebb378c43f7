' Prepares the editing page for one test item whose row carries up to seven text fields and six
' scores. Page_Load disables caching and fills LB_keyPoint through bound. When testid is positive
' and the user maps to a role object, it registers a script block named "test". That block defines
' _para with the parent frame, the degree, the knowledge point ids, the _test texts (flag at index
' 7), the _score array, a fixed full score and an explanation literal. Without a positive testid
' only the frame reference is emitted, and every failure path shows a WebMsg1 message instead of
' the script.
Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports WebExam.BLL
Imports WebExam.UI.Utilities

Partial Class secure_editpaper_edittest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'IE7中在编辑填空时只有第一空可以输入内容，再编辑后面的内容时IE7不提供光标且不能输入数据（且必须刷新当前页面后第一空又可以正常编辑，如此反复），
        '将其改为没有IE那样的现象，需要清空缓存即可解决（并非是Response.Clear()函数）。
        Response.Buffer = True
        ' Backdating the absolute expiry and sending the no-cache headers makes the browser reload
        ' the page on every request rather than reuse a cached copy.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        '试题所属知识点及所在科目
        Dim subjectId As String = Request.QueryString("subjectid")
        ' An empty or missing subjectid ends the load with nothing bound and no script registered.
        If Len(subjectId) = 0 Then
            Return
        Else
            ' A non-numeric subjectid makes CType throw rather than return.
            Dim subject_Id As Int64 = CType(subjectId, Int64)
            bound(subject_Id)
            '若有试题待编辑则参数化页面中的脚本
            Dim testId As Int64 = CType(Request.QueryString("testid"), Int64)
            ' Zero or a negative testid is treated as adding a new item.
            If testId > 0 Then '编辑待修改的试题
                Dim errMsg As String = Nothing
                Dim testStore As New BLL.SingleTestStore(subject_Id)
                Dim uid As String = HttpContext.Current.User.Identity.Name '当前用户，这里一定是合法用户（由前一个页面的访问过程保证）
                ' Both an empty name and an unauthenticated identity show the timeout message and
                ' stop.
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
                    Dim t As DAQ.TableData.T0Data = Nothing
                    Dim kpDic As Dictionary(Of Int64, String) = Nothing
                    ' The row, the knowledge point dictionary and any error text come back through
                    ' the arguments; errMsg is displayed when the call returns False.
                    If testStore.getByTestId(roleUser, testId, t, kpDic, errMsg) Then
                        Dim tRows As DataRowCollection = t.Tables("t0").Rows
                        If tRows.Count = 0 Then
                            errMsg = Resources.globalization.testNotExists
                            WebMsg1.displayMsg(errMsg)
                            Return
                        ElseIf ClientScript.IsClientScriptBlockRegistered("test") Then
                            Return
                        End If
                        Dim trow As DataRow = tRows(0)
                        Dim sb As New StringBuilder
                        ' All seven slots start as empty strings, so any option that is not filled
                        ' below still holds a defined value.
                        sb.Append("var _test=new Array();_test[0]="""";_test[1]="""";_test[2]="""";_test[3]="""";_test[4]="""";_test[5]="""";_test[6]="""";")
                        ' Columns 5 to 7 always fill _test[0] to _test[2].
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(5), String)), 0))
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(6), String)), 1))
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(7), String)), 2))
                        ' Columns 8 to 11 fill _test[3] to _test[6] as a chain, and the first null
                        ' stops all later ones. For example, with 8 and 9 set and 10 null,
                        ' _test[5] and _test[6] stay "" even if column 11 holds text.
                        If trow.IsNull(8) = False Then
                            sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(8), String)), 3))
                            If trow.IsNull(9) = False Then
                                sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(9), String)), 4))
                                If trow.IsNull(10) = False Then
                                    sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(10), String)), 5))
                                    If trow.IsNull(11) = False Then
                                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(CType(trow(11), String)), 6))
                                    End If
                                End If
                            End If
                        End If
                        ' The flag sits at index 7, after the seven text slots.
                        If CType(trow(4), Boolean) Then
                            sb.Append("_test[7]=true;")
                        Else
                            sb.Append("_test[7]=false;")
                        End If
                        ' The full score is fixed at 1.0 here and is not read from the row.
                        Dim fullScore As Decimal = 1.0
                        sb.Append(String.Format("var _fullScore={0};", fullScore))
                        ' Columns 12 to 17 are written unquoted as _score[0] to _score[5]; columns
                        ' 18 and 19 are not read.
                        sb.Append(String.Format("var _score=new Array();_score[0]={0};_score[1]={1};_score[2]={2};_score[3]={3};_score[4]={4};_score[5]={5};",
                                                trow(12), trow(13), trow(14), trow(15), trow(16), trow(17)))
                        Dim kpIds As New System.Text.StringBuilder
                        For Each key As KeyValuePair(Of Int64, String) In kpDic
                            kpIds.Append(key.Key).Append(",")
                        Next
                        Dim kpId As String = ""
                        ' The trailing comma is trimmed, so "5,9," becomes "5,9"; no knowledge
                        ' points leaves "".
                        If kpIds.Length > 0 Then kpId = kpIds.ToString.Substring(0, kpIds.Length - 1)
                        Dim explain As String = "''"
                        ' The explanation comes from column 20 as a ready single-quoted literal,
                        ' and is '' when that column is null.
                        If trow.IsNull(20) = False Then explain = "'" + ClientAPI.GetSafeJSString(CType(trow(20), String)) + "'"
                        sb.Append(String.Format("var _kpIdStr=""{0}"";", kpId))
                        sb.Append(String.Format("var _degree=""{0}"";", CType(trow(2), Byte)))
                        ' Global _para: slot 3 holds the texts, slot 4 the scores, slot 5 the full
                        ' score and slot 6 the explanation.
                        sb.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=_score;_para[5]=_fullScore;_para[6]=" + explain + ";")
                        ClientScript.RegisterClientScriptBlock(Me.GetType(), "test", sb.ToString, True)
                    Else
                        WebMsg1.displayMsg(errMsg)
                    End If
                End If
            ElseIf Me.ClientScript.IsClientScriptBlockRegistered("test") = False Then '新添加试题
                Dim sb As New StringBuilder
                ' A new item gets only the frame reference in _para[0].
                sb.Append("_para=new Array();_para[0]=parent.window.frames[1];")
                ClientScript.RegisterClientScriptBlock(Me.GetType, "test", sb.ToString, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills LB_keyPoint from the subject's rows, with column 1 as the text and the Int64 in column
    ''' 0 as the value.
    ''' </summary>
    Private Sub bound(ByVal subjectId As Int64)
        Dim reader As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectId)
        While reader.Read
            Dim lItem As New ListItem(reader.GetString(1), reader.GetInt64(0))
            LB_keyPoint.Items.Add(lItem)
        End While
        ' The reader is closed once every row has been read.
        If reader IsNot Nothing Then reader.Close()
    End Sub
End Class
