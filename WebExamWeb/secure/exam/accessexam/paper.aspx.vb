Imports WebExam.DAL
Imports WebExam.bll.Exam



Partial Public Class loadexampaper
    Inherits WebExam.Web.PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Sends the examinee the exam paper file: distributePaper chooses the file or refuses it, and
    ''' the status codes 900 to 904 tell the client which step failed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' An expiry in the past, plus no-cache headers, stops browsers and proxies from serving a
        ' stale paper.
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, Now())
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")

        Response.ContentType = "text/xml"
        Response.Charset = "utf-8"

        Dim eId As String = Request.QueryString("ei")
        ' In VB, eId = "" is also True when ei is absent, so that case ends with an empty response
        ' before the 900 check.
        If eId = "" Then
            Exit Sub
        End If

        Dim uId As String = Me.getUserId
        ' Len returns 0 for Nothing, so a missing user id also leads to status 900.
        If Len(uId) = 0 OrElse Len(eId) = 0 Then
            Response.StatusCode = 900
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If

        Dim IP = Request.ServerVariables("remote_addr")

        Dim exam As ExamSystem = ExamSystem.getExamSystem(eId)


        If exam Is Nothing Then
            Response.StatusCode = 902
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If

        Dim examinee As ExamineeSystem = exam.ExamineeSystem(uId)


        If examinee Is Nothing Then
            Response.StatusCode = 901
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If

        Dim errormsg As String = Nothing
        Dim paperPath As String = Nothing
        ' On failure, distributePaper returns False and fills errormsg; on success it fills
        ' paperPath.
        If Not examinee.distributePaper(IP, paperPath, errormsg) Then

            Response.StatusCode = 903
            Response.StatusDescription = Server.UrlEncode(errormsg)
            Response.End()
            Exit Sub
        End If

        ' A success that returns an empty path falls through to status 904, whose description uses
        ' errormsg.
        If Len(paperPath) > 0 Then


            ' WriteFile sends the file's bytes unchanged under the text/xml and no-cache headers
            ' set above.
            Response.WriteFile(paperPath)
            Response.End()
            Exit Sub
        End If

        Response.StatusCode = 904
        Response.StatusDescription = Server.UrlEncode(errormsg)
        Response.End()


    End Sub

End Class
