''' <summary>
''' Sends an exam's grade.xml file as UTF-8 XML, where the exam is chosen by the "id" query string.
''' A missing or empty id ends the method without output. An id holding any invalid file-name
''' character, or made only of dots, is rejected before a path is built, so it cannot name "." or
''' "..". The path is examPath(examid) with "grade.xml" appended, and a missing file gives an empty
''' XML-typed response. Response.End then stops all further page output.
''' </summary>
Public Class gradexml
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

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim examid As String = Request.QueryString("id")
        If examid = "" Or examid Is Nothing Then
            Exit Sub
        End If
        If examid.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 OrElse examid.Trim("."c) = "" Then
            Exit Sub
        End If

        Response.ContentType = "text/xml"
        Response.Charset = "utf-8"
        Dim path As String = Common.Configuration.examPath(examid) + "grade.xml"
        If System.IO.File.Exists(path) Then
            Response.WriteFile(path)
        End If

        Response.End()

    End Sub
End Class
