' Builds the data for the editor page of a choice question as client-side JavaScript. The page
' first fills the key point list box for the subject in the query string. When a positive test id
' is given and the current user resolves to a role object, it loads that question row through
' ChoiceTestStore and writes its fields as script globals. The script ends by filling the _para
' array, whose first slot is the parent window's second frame. Without a test id only that first
' slot is set, so the client form starts empty, and load or session errors go to WebMsg1 instead
' of any script.
Imports System.Collections.Generic
Imports System.Text
Imports WebExam.BLL
Imports WebExam.DAQ.TableData
Imports WebExam.UI.Utilities

Partial Public Class editchoicetest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True
        ' An absolute expiry one day in the past, a zero Expires and both no-cache headers keep
        ' browsers and proxies from reusing an old copy, so reopening the editor shows the
        ' question as it is currently stored.
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        '取出subjectId字符串
        Dim subjectIdStr As String = Me.Request.QueryString("subjectid")
        ' Without a subject id nothing is bound or emitted; the page renders with an empty key
        ' point list and no _para script.
        If Len(subjectIdStr) = 0 Then
            Return
        End If
        '类型转换
        Dim subjectId As Long = subjectIdStr
        '绑定知识点选择控件
        bound(subjectId)

        '取出欲编辑的试题ID
        Dim subjectTestId As Long = Me.Request.QueryString("testid")
        '验证
        If subjectTestId > 0 Then
            '从数据库取出信息，把信息分解后传给客户端JS
            Dim errMsg As String = Nothing
            Dim dao As New BLL.ChoiceTestStore(subjectId)
            '取出试题信息
            Dim name As String = System.Web.HttpContext.Current.User.Identity.Name
            ' An empty user name, an unauthenticated identity or a name with no role instance all
            ' show the same timeout message and stop before any data is loaded.
            If Len(name) = 0 Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Return
            End If

            If Not System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Return
            End If

            Dim usr As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(name)
            If usr Is Nothing Then
                WebMsg1.displayMsg(Resources.globalization.timeOut)
                Return
            End If

            Dim ds As T5Data = Nothing
            Dim kpIds As Dictionary(Of Long, String) = Nothing
            ' getByTestId fills ds and kpIds through its ByRef arguments and, on a False result,
            ' leaves the reason in errMsg for the Else branch to display.
            If dao.getByTestId(usr, subjectTestId, ds, kpIds, errMsg) = True Then
                '获取选择题的信息
                With ds.Tables("t5").Rows

                    ' A successful call can still return no rows, which is reported as a question
                    ' that does not exist.
                    If .Count = 0 Then
                        errMsg = Resources.globalization.testNotExists
                        WebMsg1.displayMsg(errMsg)
                        Return
                    End If

                    ' Both branches register under the key "test", so the block is written at most
                    ' once per request.
                    If ClientScript.IsClientScriptBlockRegistered("test") = False Then
                        Dim sb As New StringBuilder
                        ' Every slot starts as an empty string, so the client always sees five
                        ' defined entries. Slots 0 to 3 take option texts from columns 5 to 8;
                        ' column 8 is read only when column 7 is non-null, so a two-option
                        ' question leaves _test[2] and _test[3] as "".
                        sb.Append("var _test=new Array();_test[0]="""";_test[1]="""";_test[2]="""";_test[3]="""";_test[4]="""";")
                        Dim R As DataRow = .Item(0)
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(5)), 0))
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(6)), 1))
                        If R.IsNull(7) = False Then
                            sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(7)), 2))
                            If R.IsNull(8) = False Then
                                sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(8)), 3))
                            End If
                        End If
                        '单选与多选
                        If CBool(R(4)) Then
                            ' Column 4 replaces the placeholder in _test[4] with a JavaScript
                            ' boolean telling single choice from multiple choice.
                            sb.Append("_test[4]=true;")
                        Else
                            sb.Append("_test[4]=false;")
                        End If
                        '总分值可变
                        Const fullScore As Decimal = 1
                        ' The full score is a constant 1 on this page. The per-answer scores from
                        ' columns 9 to 12 that follow are written unquoted, as numeric literals.
                        sb.Append(String.Format("var _fullScore={0};", fullScore))
                        '不同答案的分值
                        sb.Append(String.Format("var _score=new Array();_score[0]={0};_score[1]={1};_score[2]={2};_score[3]={3};", _
                                                R(9), R(10), R(11), R(12)))

                        '知识点，编码转换
                        Dim kpSb As New StringBuilder
                        ' Only the dictionary keys are used; keys 3 and 7 give "3,7," and the
                        ' trailing comma is cut to "3,7", while an empty dictionary leaves "".
                        For Each para As KeyValuePair(Of Long, String) In kpIds
                            kpSb.Append(para.Key).Append(",")

                        Next
                        Dim kpIdStr As String = ""
                        If kpSb.Length > 0 Then
                            kpIdStr = kpSb.ToString.Substring(0, kpSb.Length - 1)
                        End If

                        '注释
                        Dim tmpNoteStr As String = "''"
                        ' The note is wrapped in single quotes, so a null column yields the
                        ' literal '' rather than a missing value.
                        If R.IsNull(13) = False Then
                            tmpNoteStr = "'" + ClientAPI.GetSafeJSString(R(13)) + "'"
                        End If

                        '添加题型和知识点Id
                        sb.Append(String.Format("var _kpIdStr=""{0}"";", kpIdStr))

                        ' Column 2 goes through CByte before output, so a value outside 0 to 255
                        ' raises an exception here.
                        sb.Append(String.Format("var _degree=""{0}"";", CByte(R(2))))

                        ' Client code reads _para by position: frame, degree, key point ids,
                        ' option texts, scores, full score, note; this order must match the client
                        ' script.
                        sb.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=_score;_para[5]=_fullScore;_para[6]=" & tmpNoteStr & ";")

                        '输出到客户端
                        ClientScript.RegisterClientScriptBlock(Me.GetType, "test", sb.ToString, True)
                    End If

                End With
            Else
                '显示错误信息
                WebMsg1.displayMsg(errMsg)
            End If

        Else
            ' For a new question only _para[0] is provided, and the client fills the rest itself.
            If ClientScript.IsClientScriptBlockRegistered("test") = False Then
                Dim sb As New StringBuilder
                sb.Append("_para=new Array();_para[0]=parent.window.frames[1];")
                ClientScript.RegisterClientScriptBlock(Me.GetType, "test", sb.ToString, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' 绑定知识点选择控件
    ''' </summary>
    ''' <param name="subjectId"></param>
    ''' <remarks></remarks>
    Private Sub bound(ByVal subjectId As Long)
        ' Each reader row becomes a list item with column 1 as its text and the 64-bit id in
        ' column 0 as its value.
        Dim r As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectId)
        While r.Read
            Dim item As New ListItem(r.GetString(1), r.GetInt64(0))
            Me.LB_keyPoint.Items.Add(item)
        End While
        If r IsNot Nothing Then
            r.Close()
        End If
    End Sub

End Class
