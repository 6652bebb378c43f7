' Lets a user write a new news item or edit an existing one. On the first request, getText fills
' the title and content boxes from the news item whose id is in the query string. On submit,
' Btnadd_Click updates that item when the query string has edit=1, or adds a new item otherwise.
' It then redirects to mynews.aspx on success or shows the business layer's message.
Imports WebExam.BLL
Imports WebExam.UI
Imports System.Web.UI

Partial Class addnews
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Filling the boxes only on the first request stops postbacks from overwriting the user's
        ' edits with the stored text.
        If Not Page.IsPostBack Then
            Me.getText()
        End If
    End Sub

    Public Function getText() As String
        Dim strId As String = Request.QueryString("id")
        ' -1 marks a missing id: a missing or non-numeric value makes CLng throw, the exception is
        ' swallowed and -1 stays, so a literal id of -1 is treated the same way.
        Dim id As Long = -1
        Try
            id = CLng(strId)
        Catch ex As Exception
        End Try
        If id = -1 Then
            Return Nothing
        End If
        Dim _news As News = News.getInstance(id)
        If _news Is Nothing Then
            Return Nothing
        End If

        Me.newstitle.Text = _news.subject

        Dim content As String = _news.content
        newscontent.Text = content
        ' The return value escapes the content for use inside a JavaScript string; Page_Load
        ' discards it.
        Return Utilities.ClientAPI.GetSafeJSString(content)
    End Function

    Private Sub Btnadd_Click(sender As Object, e As System.EventArgs) Handles Btnadd.Click
        If Not Page.IsValid Then Return
        Dim _subject As String = newstitle.Text
        Dim _content As String = newscontent.Text

        If _subject = "" Or _content = "" Then
            Response.Redirect("~/msg.htm?jm=datanotvalid", True)
        Else

            Dim _msg As String = Nothing
            Dim _htmlname As String = Nothing
            Dim _userid As String = Me.getUserId

            Dim _isAdded As Boolean

            ' An item is updated only when edit=1; without it a new item is added even if an id is
            ' present.
            If Request.QueryString("edit") = "1" Then '更新消息
                Dim id As String = Request.QueryString("id")
                Dim _id2 As Long = -1
                Try
                    _id2 = CLng(id)
                Catch ex As Exception
                End Try

                ' An unparseable id or an unknown news item ends the handler with no redirect and
                ' no message.
                If _id2 = -1 Then Return '出错
                Dim _message As News = News.getInstance(_id2)  '获得该实例
                If _message Is Nothing Then Return
                _isAdded = _message.update(_userid, _subject, _content, _htmlname, _msg)
            Else '增加文章
                _isAdded = News.add(_userid, _subject, -1, _content, _htmlname, _msg)
            End If
            If _isAdded = True Then '增加成功
                Response.Redirect("mynews.aspx", True)
            Else
                '添加失败
                Master.displayMsg(_msg, Global.WebExam.Web.Page.iconType.alert, Nothing, Global.WebExam.Web.Page.buttonType.none)
            End If
        End If
    End Sub
End Class
