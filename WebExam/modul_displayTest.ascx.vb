' Shows the text property as a Label created during PreRender. The plain flag chooses between
' HTML-encoded text and raw markup, and it also chooses the CSS class. The host must set the
' properties before PreRender for them to take effect. Both CSS defaults are "playtest".
Imports System.Web.UI.WebControls


Public Class modul_displayTest
    Inherits System.Web.UI.UserControl

    Private p_plain As Boolean
    Private p_text As String

    ''' <summary>
    ''' 純文字Css名稱
    ''' </summary>
    Private p_plainCss As String = "playtest"

    ''' <summary>
    ''' RichText
    ''' </summary>
    Private p_richCss As String = "playtest"

#Region "Properties"
    Public Property plain() As Boolean
        Get
            Return p_plain
        End Get
        Set(ByVal value As Boolean)
            p_plain = value
        End Set
    End Property

    Public Property text() As String
        Get
            Return p_text
        End Get
        Set(ByVal value As String)
            p_text = value
        End Set
    End Property

    Public Property plainCss() As String
        Get
            Return p_plainCss
        End Get
        Set(ByVal value As String)
            p_plainCss = value
        End Set
    End Property

    Public Property richCss() As String
        Get
            Return p_richCss
        End Get
        Set(ByVal value As String)
            p_richCss = value
        End Set
    End Property
#End Region

#Region "Page Event"
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' A hidden control would not render, so no label is built for it.
        If Not Me.Visible Then
            Exit Sub
        End If

        Dim lbl As Label
        lbl = New Label
        ' Only plain text is encoded. Otherwise any markup in text is emitted as given.
        If plain Then
            '純文字
            lbl.Text = Me.HtmlEntitiesEncode(text)
        Else
            lbl.Text = text
        End If
        ' The same flag decides the class, so plainCss applies only to encoded text.
        lbl.CssClass = If(plain, plainCss, richCss)

        Me.Controls.Add(lbl)
    End Sub
#End Region

#Region "Method"

    ''' <summary>
    ''' 將HtmlEntity encode
    ''' </summary>
    ''' <param name="text">text</param>
    ''' <remarks>一般js會用到</remarks>
    Private Function HtmlEntitiesEncode(ByVal text As String) As String
        Dim sreturn As String = Server.HtmlEncode(text)
        ' Runs after HtmlEncode, so the & in &nbsp; is not encoded again. Runs of spaces survive:
        ' "a  b" shows two spaces.
        sreturn = sreturn.Replace(" ", "&nbsp;")
        ' Only carriage returns are replaced. "a" CR LF "b" becomes "a<br/>" followed by LF and
        ' "b", with the LF left in place.
        sreturn = sreturn.Replace(vbCr, "<br/>")

        Return sreturn
    End Function
#End Region
End Class
