Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls.HtmlControl
Imports WebExam.DAQ.TableData
''' <summary>
''' Returns the checker groups of one exam, chosen by the "id" query string, as a UTF-8 XML
''' document.
''' </summary>
Public Class groupmem
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sExamid As String = Request.QueryString("id")
        ' In VB, comparing Nothing to "" gives True, so the first test already catches a missing
        ' id, and the method exits before any lookup.
        If sExamid = "" Or sExamid Is Nothing Then
            Exit Sub
        End If
        Dim CheckerGroup As CheckGroupData
        Dim groupsXml As String
        Dim sMsg As String = ""
        ' sMsg receives the lookup's message text.
        CheckerGroup = DAQ.CheckerGroupTable.getGroupsByExamId(sExamid, sMsg)
        groupsXml = ""
        ' When the lookup gives Nothing, groupsXml stays empty and the response is only the XML
        ' declaration.
        If Not CheckerGroup Is Nothing Then
            groupsXml = CheckerGroup.GetXml
        End If

        Response.ContentType = "text/xml"
        Response.Charset = "utf-8"
        Response.ContentEncoding = System.Text.Encoding.GetEncoding("utf-8")
        ' The declaration is written by hand before GetXml's output, and it names the same utf-8
        ' encoding that ContentEncoding sets above.
        Response.Write("<?xml version=""1.0"" encoding=""utf-8""?>" & groupsXml)
        ' Ends the response so that no page markup follows the XML.
        Response.End()
    End Sub
End Class
