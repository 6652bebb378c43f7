' Builds the data for the editor page of a question type loaded through MulTestStore from table
' "t1", emitted as client-side JavaScript. The page first binds the subject's key points into a
' list box. When a positive test id is given and the current user resolves to a role object, it
' turns the question row into script globals: up to seven texts, a flag, five scores, four keyword
' strings, the key point ids and a note. These are gathered in _para for the parent frame's client
' code. Without a test id only _para[0] is emitted, and load or session failures go to WebMsg1
' instead.
Imports System.Collections.Generic
Imports System.Text
Imports WebExam.BLL
Imports WebExam.DAQ.TableData
Imports WebExam.UI.Utilities

Partial Public Class secure_editmultest
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting the expiry to yesterday and adding the no-cache headers keeps the browser from
        ' showing a stale copy of the question after it has been edited.
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now)
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        '取出subjectId字符串
        Dim subjectIdStr As String = Me.Request.QueryString("subjectid")
        ' An empty or missing subjectid ends the request with nothing bound and no script, because
        ' the store and the key point list both need it.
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
            Dim dao As New BLL.MulTestStore(subjectId)
            '取出试题信息
            Dim name As String = System.Web.HttpContext.Current.User.Identity.Name
            ' An empty name, an unauthenticated identity or a missing role instance are all
            ' reported as a session timeout before any data is read.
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

            Dim ds As T1Data = Nothing
            Dim kpIds As Dictionary(Of Long, String) = Nothing
            ' On success ds and kpIds are filled through ByRef arguments; on failure errMsg
            ' carries the text shown in the Else branch.
            If dao.getByTestId(usr, subjectTestId, ds, kpIds, errMsg) = True Then
                '获取选择题的信息
                With ds.Tables("t1").Rows

                    ' An empty table after a successful call is treated as a question that does
                    ' not exist.
                    If .Count = 0 Then
                        errMsg = Resources.globalization.testNotExists
                        WebMsg1.displayMsg(errMsg)
                        Return
                    End If

                    ' The shared key "test" ensures only one of the two script blocks is
                    ' registered per request.
                    If ClientScript.IsClientScriptBlockRegistered("test") = False Then
                        Dim sb As New StringBuilder
                        ' Seven text slots are pre-set to "" so the client always sees defined
                        ' entries. Slots 0 to 2 come from columns 5 to 7 unconditionally.
                        sb.Append("var _test=new Array();_test[0]="""";_test[1]="""";_test[2]="""";_test[3]="""";_test[4]="""";_test[5]="""";_test[6]="""";")
                        Dim R As DataRow = .Item(0)
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(5)), 0))
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(6)), 1))
                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(7)), 2))
                        ' Slots 3 to 6 come from columns 8 to 11, each read only while the
                        ' previous one is non-null. If columns 8 and 9 hold text and 10 is null,
                        ' _test[5] and _test[6] stay "" even when column 11 has a value.
                        If R.IsNull(8) = False Then
                            sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(8)), 3))
                            If R.IsNull(9) = False Then
                                sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(9)), 4))
                                If R.IsNull(10) = False Then
                                    sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(10)), 5))
                                    If R.IsNull(11) = False Then
                                        sb.Append(String.Format("_test[{1}]=""{0}"";", ClientAPI.GetSafeJSString(R(11)), 6))
                                    End If
                                End If
                            End If
                        End If
                        '单选与多选
                        If CBool(R(4)) Then
                            ' The flag from column 4 goes into _test[7], after the seven text
                            ' slots, as a JavaScript boolean.
                            sb.Append("_test[7]=true;")
                        Else
                            sb.Append("_test[7]=false;")
                        End If
                        '总分值可变
                        Const fullScore As Decimal = 1
                        ' _fullScore is fixed at 1 here. In the score array that follows,
                        ' _score[0] to _score[3] come from columns 16 to 19 and _score[4] from
                        ' column 20, because the format places R(20) at {0}.
                        sb.Append(String.Format("var _fullScore={0};", fullScore))
                        '不同答案的分值fullScore
                        sb.Append(String.Format("var _score=new Array();_score[0]={1};_score[1]={2};_score[2]={3};_score[3]={4};_score[4]={0};", _
                                                R(20), R(16), R(17), R(18), R(19)))
                        '不同答案的关键词
                        sb.Append(String.Format("var _keyArr=new Array();_keyArr[0]=""{0}"";_keyArr[1]=""{1}"";_keyArr[2]=""{2}"";_keyArr[3]=""{3}"";", _
                                                keyField(R, 12), keyField(R, 13), keyField(R, 14), keyField(R, 15)))

                        '知识点，编码转换
                        Dim kpSb As New StringBuilder
                        ' The key point ids are joined with commas from the dictionary keys, with
                        ' the final comma trimmed, so keys 2 and 9 give "2,9" and no keys give "".
                        For Each para As KeyValuePair(Of Long, String) In kpIds
                            kpSb.Append(para.Key).Append(",")

                        Next
                        Dim kpIdStr As String = ""
                        If kpSb.Length > 0 Then
                            kpIdStr = kpSb.ToString.Substring(0, kpSb.Length - 1)
                        End If

                        '注释
                        Dim tmpNoteStr As String = "''"
                        ' The note from column 23 is single-quoted for the script; when it is null
                        ' the literal '' is used.
                        If R.IsNull(23) = False Then
                            tmpNoteStr = "'" + ClientAPI.GetSafeJSString(R(23)) + "'"
                        End If

                        '添加题型和知识点Id
                        sb.Append(String.Format("var _kpIdStr=""{0}"";", kpIdStr))

                        ' Column 2 is narrowed with CByte, which throws for values outside 0 to
                        ' 255.
                        sb.Append(String.Format("var _degree=""{0}"";", CByte(R(2))))

                        ' Client code reads _para by index, and this layout differs from the
                        ' choice question page: _para[6] carries the keyword array and the note
                        ' moves to _para[7].
                        sb.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=_score;_para[5]=_fullScore;_para[6]=_keyArr;_para[7]=" & tmpNoteStr & ";")

                        '输出到客户端
                        ClientScript.RegisterClientScriptBlock(Me.GetType, "test", sb.ToString, True)
                    End If

                End With
            Else
                '显示错误信息
                WebMsg1.displayMsg(errMsg)
            End If

        Else
            ' A request without a positive test id only passes the frame reference, leaving the
            ' client editor blank.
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
        ' Column 1 of each reader row becomes the item text and the Int64 in column 0 its value.
        Dim r As IDataReader = DAL.TestKeyWordTable.getBySubject(subjectId)
        While r.Read
            Dim item As New ListItem(r.GetString(1), r.GetInt64(0))
            Me.LB_keyPoint.Items.Add(item)
        End While
        If r IsNot Nothing Then
            r.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for a null column and otherwise the escaped text, so each keyword entry from
    ''' columns 12 to 15 can go straight into a double-quoted JavaScript string.
    ''' </summary>
    Private Shared Function keyField(ByVal R As DataRow, ByVal index As Integer) As String
        If R.IsNull(index) Then
            Return ""
        End If
        Return ClientAPI.GetSafeJSString(R(index))
    End Function
End Class
