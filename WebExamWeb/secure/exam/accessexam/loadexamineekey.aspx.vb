Imports WebExam.DAL
Imports WebExam.bll.Exam
Imports System.Xml

Partial Public Class loadexamineekey
    Inherits WebExam.Web.PageBase
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Returns the signed-in examinee's saved answers for exam ei as XML, loaded through
    ''' ExamineeKeyXML.loadMyKeyFromDB.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' An expiry in the past, plus no-cache headers, makes the browser fetch the answers from
        ' the server on every request.
        Response.Buffer = True
        Response.ExpiresAbsolute = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, Now())
        Response.Expires = 0
        Response.CacheControl = "no-cache"
        Response.AddHeader("Pragma", "No-Cache")


        Dim eId As String = Request.QueryString("ei")
        Dim testUId As String = Request.QueryString("ui")
        Dim uId As String = getUserId
        ' Because ui must equal the id from getUserId, the key loaded is always that of the
        ' current user; otherwise the request ends with status 700.
        If testUId <> uId Then
            Response.StatusCode = 700
            Response.StatusDescription = Server.UrlEncode(Resources.globalization.dataerror)
            Response.End()
            Exit Sub
        End If
        Dim keyxml As New ExamineeKeyXML(eId, uId)
        Response.Charset = "utf-8"
        Response.ContentType = "text/xml"
        Response.Write(keyxml.loadMyKeyFromDB.OuterXml)
        Response.End()


    End Sub

End Class
