' Prepares the edit page for a fill-in test by sending no-cache headers, filling the key-point
' list for the subject in the query string, and, for a positive testid, loading that test and
' writing its fields into JavaScript globals through a registered client script block. Without a
' positive testid, only `_para[0]` is set, pointing at the parent window's second frame. Failures
' in the user, role or test lookup end the load after showing a message in WebMsg1.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.SessionState
Imports System.Text
Imports Microsoft.VisualBasic
Imports WebExam.BLL.User
Imports WebExam.WebControls
Imports WebExam.DAQ.TableData
Imports WebExam.BLL
Imports WebExam.DAL
Imports WebExam.UI.Utilities
Imports System.Collections.Generic

Partial Class secure_editfilltest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(DateInterval.Day, -1, Now())
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        Dim subject As String = Request.QueryString("subjectid")
        ' Without a subjectid the page is rendered with no key points and no script.
        If Len(subject) = 0 Then
            Exit Sub
        End If

        Dim subjectId As Int64 = subject
        ' The key-point list is filled before the testid check, so new and existing tests both get
        ' it.
        Call bound(subjectId)

        Dim testId As Int64 = Request.QueryString("testid")
        ' A testid of zero or less means there is no stored test to load, so only the frame
        ' reference is written.
        If testId <= 0 Then
            If Not ClientScript.IsClientScriptBlockRegistered("test") Then
                Dim strScript As New StringBuilder
                strScript.Append("_para=new Array();_para[0]=parent.window.frames[1];")

                ClientScript.RegisterClientScriptBlock(Page.GetType(), "test", strScript.ToString(), True)
            End If
            Exit Sub
        End If

        Dim errTestMsg As String = Nothing
        Dim testStore As New FillTestStore(subjectId)

        Dim username As String = Me.User.Identity.Name
        ' An empty name, an unauthenticated identity and a missing role instance all show the same
        ' time-out message.
        If Len(username) = 0 Then
            WebMsg1.displayMsg(Resources.globalization.timeOut)
            Exit Sub
        End If

        If Not Me.User.Identity.IsAuthenticated Then
            WebMsg1.displayMsg(Resources.globalization.timeOut)
            Exit Sub
        End If

        Dim roleUser As UserRoleSystem
        roleUser = UserRoleSystem.getInstance(username)
        If roleUser Is Nothing Then
            WebMsg1.displayMsg(Resources.globalization.timeOut)
            Exit Sub
        End If

        Dim testData As T2Data = Nothing
        Dim testKey As Dictionary(Of Long, String) = Nothing
        ' `getByTestId` fills testData and testKey through its ByRef arguments and returns False
        ' with errTestMsg set when it fails.
        If Not testStore.getByTestId(roleUser, testId, testData, testKey, errTestMsg) Then
            WebMsg1.displayMsg(errTestMsg)
            Exit Sub
        End If

        Dim rows As DataRowCollection = testData.Tables("t2").Rows
        If rows.Count = 0 Then
            errTestMsg = Resources.globalization.testNotExists
            WebMsg1.displayMsg(errTestMsg)
            Exit Sub
        End If

        If Not ClientScript.IsClientScriptBlockRegistered("test") Then
            Dim strScript As New StringBuilder
            strScript.Append("var _test=new Array();")
            Dim row As DataRow = rows(0)
            strScript.Append(String.Format("_test[0]=""{0}"";", ClientAPI.GetSafeJSString(CStr(row.Item(0)))))
            ' Column 0 goes into `_test[0]` as an escaped string, and column 6, read as a Boolean,
            ' goes into `_test[1]` as a JavaScript literal.
            If CBool(row.Item(6)) Then
                strScript.Append("_test[1]=true;")
            Else
                strScript.Append("_test[1]=false;")
            End If
            strScript.Append("var _keyArr=""" + ClientAPI.GetSafeJSString(CStr(row.Item("testKey"))) + """;")

            Dim sbKey As New StringBuilder()
            ' The dictionary keys are joined with commas and the trailing comma is trimmed, so
            ' keys 3 and 7 give "3,7" and an empty dictionary gives "".
            For Each keypair As KeyValuePair(Of Long, String) In testKey
                sbKey.Append(keypair.Key).Append(",")
            Next
            Dim strKey As String = ""
            If sbKey.Length > 0 Then
                strKey = sbKey.ToString().Substring(0, sbKey.Length - 1)
            End If
            ' A database null in column 8 becomes the empty JavaScript literal ''. Otherwise the
            ' value is escaped and single-quoted.
            Dim explain As String = "''"
            If Not row.IsNull(8) Then explain = "'" + ClientAPI.GetSafeJSString(CStr(row.Item(8))) + "'"
            strScript.Append(String.Format("var _kpIdStr=""{0}"";", strKey))
            strScript.Append(String.Format("var _degree=""{0}"";", CByte(row.Item(4))))
            ' Client slots: 0 is the frame, 1 is the degree from column 4, 2 is the key-point ids,
            ' 3 is `_test`, 4 is the key, 5 is the constant 1, and 6 is the explanation.
            strScript.Append("_para=new Array();_para[0]=parent.window.frames[1];_para[1]=_degree;_para[2]=_kpIdStr;_para[3]=_test;_para[4]=_keyArr;_para[5]=1;_para[6]=" + explain + ";")

            ClientScript.RegisterClientScriptBlock(Page.GetType(), "test", strScript.ToString(), True)
        End If
    End Sub

    Private Sub bound(ByVal subjectId As Long)
        ' Each row gives the id in column 0 as the item value and the name in column 1 as the item
        ' text.
        Dim reader As System.Data.IDataReader = TestKeyWordTable.getBySubject(subjectId)
        While reader.Read
            Dim li As New ListItem(reader.GetString(1), reader.GetInt64(0))
            LB_keyPoint.Items.Add(li)
        End While
        If Not reader Is Nothing Then reader.Close()
    End Sub
End Class
