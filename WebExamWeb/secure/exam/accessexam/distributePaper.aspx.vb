Imports WebExam.DAL
Imports WebExam.bll.Exam
Imports System.Xml


Partial Public Class submit
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Saves (op=sv) or submits (op=sm) an examinee's answer XML posted in the request body; the
    ''' client tells failures apart by the custom status codes 800, 902, 801 and 803, with the
    ''' URL-encoded reason in the status description.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A request whose Content-Type does not contain text/xml gets an empty response with no
        ' error code.
        If Request.ContentType.ToLower().IndexOf("text/xml") = -1 Then Exit Sub


        Dim op As String = Request.QueryString("op")
        Dim eId As String = Trim(Request.QueryString("ei"))
        Dim uId As String = Trim(Request.QueryString("ui"))

        ' The ui parameter must equal the signed-in user's name, so a caller can only save into
        ' their own record; op must be exactly sv or sm.
        If Len(uId) = 0 OrElse Len(eId) = 0 OrElse (op <> "sv" And op <> "sm") OrElse uId <> User.Identity.Name Then
            Response.StatusCode = 800
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If

        ' The buffer is sized from the stream length and filled by a single Read, then decoded as
        ' UTF-8 whatever charset the request declares.
        Dim dataLen As Integer = Request.InputStream.Length
        Dim bytes(dataLen - 1) As Byte
        Request.InputStream.Read(bytes, 0, dataLen)

        Dim xmlDoc As New XmlDocument
        ' With XmlResolver set to Nothing, LoadXml does not fetch external DTDs or entities
        ' referenced by the posted XML.
        xmlDoc.XmlResolver = Nothing
        Dim xmlText = System.Text.Encoding.GetEncoding("utf-8").GetString(bytes, 0, dataLen)
        xmlDoc.LoadXml(xmlText)

        Dim exam As ExamSystem = ExamSystem.getExamSystem(eId)

        If exam Is Nothing Then
            Response.StatusCode = 902
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If

        Dim examinee As ExamineeSystem = exam.ExamineeSystem(uId)


        If examinee Is Nothing Then
            Response.StatusCode = 801
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.examineeNotExsits)
            Response.End()
            Exit Sub
        End If

        Dim IP = Request.ServerVariables("remote_addr")
        Dim desc As String = Nothing
        Dim strScore As String = "0"
        ' The final-submit flag is True only for op sm; strScore starts at "0" and desc at
        ' Nothing, and both are read after the call as the score and failure reason.
        Dim result As Boolean = examinee.submitPaper(IP, (op = "sm"), xmlDoc, strScore, desc)
        Select Case op
            Case "sm"
                If Not result Then
                    Response.StatusCode = 803
                    Response.StatusDescription = Server.UrlEncode(desc)
                    Response.End()
                    Exit Sub
                End If
                '交卷，结束考试记录考试状态
                Dim message As String = Nothing
                ' The score is shown unless displayScore is paperNot; for example, a score of 85
                ' gives the scoreis text, three non-breaking spaces and a bold 85.
                If exam.displayScore <> ExamTable.examData.ScorePublicDegree.paperNot Then
                    message = Resources.globalization.scoreis + "&nbsp;&nbsp;&nbsp;<b>" + strScore + "</b>"
                Else
                    message = Resources.globalization.handPaperOk
                End If


                ' After a successful submit, the examinee is signed out at three levels in turn:
                ' the user table, the ASP.NET session, and the forms-authentication ticket.
                UserTable.userLogout(uId)


                Session.Abandon()


                System.Web.Security.FormsAuthentication.SignOut()


                ' Every request cookie except client:myId is sent back with an expiry 100 years in
                ' the past, so the browser deletes it.
                Dim cookies As System.Web.HttpCookieCollection = System.Web.HttpContext.Current.Request.Cookies
                For i = 0 To cookies.Count - 1
                    Dim cookie As System.Web.HttpCookie = cookies(i)
                    If cookie.Name <> "client:myId" Then
                        cookie.Expires = DateTime.Today.AddYears(-100)
                        System.Web.HttpContext.Current.Response.Cookies.Add(cookie)
                    End If

                Next


                ' The script sends the top frame to msg.htm with the encoded message and the logon
                ' page as the return target; the relative path climbs three folders from this
                ' page.
                Dim jsstr = "<script language='javascript'>top.location.href='../../../msg.htm?m=" + Server.UrlEncode(message) + "&r=secure/logon.aspx'</script>"
                Response.Write(jsstr)
                Response.End()

            Case "sv"

                ' After a successful save, the parsed answer document is echoed back as XML.
                If result Then
                    Response.Charset = "utf-8"
                    Response.ContentType = "text/xml"
                    Response.Write(xmlDoc.OuterXml)
                    Response.End()
                Else
                    Response.StatusCode = 803
                    Response.StatusDescription = Server.UrlEncode(desc)
                    Response.End()
                End If
        End Select
    End Sub

End Class
