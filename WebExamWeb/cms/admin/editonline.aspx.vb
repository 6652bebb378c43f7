' Lets a user create or edit an article through a title-and-body form. On first load, Page_Load
' calls getText to fill the form from the item named by the "id" query value, then shows the full
' name of the subject named by "catalogId". On submit, Btnadd_Click updates the article when "id"
' is present and otherwise adds a new one under "catalogId". It then reports the outcome through
' the master page's message dialog.
Imports WebExam.BLL
Imports System.IO
Imports WebExam.UI.Utilities
Imports Resources

Public Class cms_sdmin_editonline
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Re-exposes the master page as WebExam.Web.Page so the handlers can call its displayMsg
    ''' dialog; the cast throws if the page runs under a master of another type.
    ''' </summary>
    Public Shadows ReadOnly Property Master() As WebExam.Web.Page
        Get
            Return CType(MyBase.Master, WebExam.Web.Page)
        End Get
    End Property

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents DialogWindow As Global.Telerik.Web.UI.RadWindow
    Protected WithEvents RadWindowManager1 As Global.Telerik.Web.UI.RadWindowManager
    Protected WithEvents newstitle As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents L_subject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents newscontent As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Btnadd As Global.System.Web.UI.WebControls.Button

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            getText()

            Dim catalogId As String = Request.QueryString("catalogId")

            Dim myCatalogId As Long = -1

            Try
                ' Implicit string-to-Long conversion: a value that cannot be converted throws, the
                ' exception is swallowed and myCatalogId stays -1, so the subject label is left
                ' unset.
                myCatalogId = catalogId
            Catch ex As Exception

            End Try

            If myCatalogId = -1 Then
                Return
            End If

            Dim subject As BLL.SubjectSystem = BLL.SubjectSystem.getInstance(myCatalogId)

            ' The subject label is set only when getInstance returns an object for the numeric id.
            If subject Is Nothing Then
                Return
            End If

            L_subject.Text = subject.fullName


        End If

    End Sub
    ''' <summary>
    ''' 获得某篇新闻，文章
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getText() As String

        Dim objId As String = Request.QueryString("id")
        Dim id As Long = -1
        Try
            ' Same pattern as catalogId: an unconvertible id leaves -1, the form stays empty and
            ' Nothing is returned.
            id = objId
        Catch ex As Exception

        End Try
        If id = -1 Then Return Nothing

        Dim myNews As News = News.getInstance(id)
        If myNews Is Nothing Then Return Nothing

        ' The fields are filled only if the item's backing file exists; otherwise the form stays
        ' blank and an empty string is returned, which differs from the Nothing returned for a bad
        ' id or a missing item.
        If IO.File.Exists(myNews.fullFile) Then
            newstitle.Text = myNews.subject
            Dim myContent As String = myNews.content()
            newscontent.Text = myContent
            ' The body is also returned escaped by ClientAPI.GetSafeJSString so it can sit inside
            ' a script string.
            Return ClientAPI.GetSafeJSString(myContent)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' 添加或者修改
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btnadd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btnadd.Click
        ' Stops when any validator on the page failed, such as the two required-field validators.
        If Me.Page.IsValid = False Then Return

        Dim mysubject As String = newstitle.Text
        Dim contentObj As String = newscontent.Text

        ' Server-side guard: an empty title or body redirects to the message page with the
        ' datanotvalid code and ends the response.
        If mysubject = "" Or contentObj = "" Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
            Return
        End If
        Dim id As String
        Dim myId As Long
        Dim outId As String = Nothing
        Dim msg As String = Nothing
        Dim result As Boolean
        Dim userId As String = getUserId()
        result = False
        id = Request.QueryString("id")
        ' In VB a missing query value compares equal to "", so no id means add mode.
        If id <> "" Then
            myId = -1
            Try
                myId = CType(id, Long)
            Catch ex As Exception
            End Try
            ' A non-numeric id leaves -1 and the click ends silently, with no message.
            If myId = -1 Then Return

            Dim myArticle As Article = Article.getInstance(myId)
            If myArticle Is Nothing Then Return

            ' The update runs only when the article's backing file is on disk; otherwise result
            ' stays False and the localized file-not-exists text becomes the message.
            If System.IO.File.Exists(myArticle.fullFile) Then
                result = myArticle.update(userId, mysubject, contentObj, outId, msg)
            Else
                result = False
                msg = Resources.globalization.fileNotExists
            End If
        Else
            Dim subjectSystemId As String = Request.QueryString("catalogId")
            ' Add mode needs a numeric catalogId; a missing or unconvertible value ends the click
            ' without a message.
            If String.IsNullOrEmpty(subjectSystemId) Then Return
            Dim subjectId As Long = -1
            Try
                subjectId = CType(subjectSystemId, Long)
            Catch ex As Exception
                Return
            End Try
            ' The msg variable passed to add and update is what the failure branch below shows.
            result = Article.add(userId, mysubject, subjectId, contentObj, outId, msg)
        End If
        If result Then
            Master.displayMsg(Resources.globalization.success, WebExam.Web.Page.iconType.inofrmation, Nothing, WebExam.Web.Page.buttonType.ok)
        Else
            Master.displayMsg(msg, WebExam.Web.Page.iconType.inofrmation, Nothing, WebExam.Web.Page.buttonType.ok)
        End If

    End Sub


End Class
