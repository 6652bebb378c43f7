' 代替品：Telerik.Web.UI 的 RadSplitter、RadPane、RadSplitBar（原厂组件不可用）。
' 只做页面用到的：分隔器把窗格并排显示，窗格显示其 ContentUrl 的 iframe（无 ContentUrl 时显示子控件），
' Collapsed 的窗格先隐藏，点分隔条可显示/隐藏它前面的窗格。
Namespace Telerik.Web.UI

    ''' <summary>
    ''' 并排显示其中的 RadPane 与 RadSplitBar（flex 横排）；高度、宽度取自 Height、Width。
    ''' </summary>
    <ParseChildren(False), PersistChildren(True)>
    Public Class RadSplitter
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            ' Panes are always laid side by side; Telerik's Orientation setting for stacking them
            ' is absent.
            writer.AddStyleAttribute("display", "flex")
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            ' 只输出窗格与分隔条，标记中的空白等其他内容不输出
            For Each c As Control In Controls
                If TypeOf c Is RadPane OrElse TypeOf c Is RadSplitBar Then
                    c.RenderControl(writer)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' 一个窗格：有 ContentUrl 时是该地址的 iframe（name 为窗格的 ID），否则显示子控件。
    ''' </summary>
    <ParseChildren(False), PersistChildren(True)>
    Public Class RadPane
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Public Property ContentUrl() As String
            Get
                Return CStr(ViewState("ContentUrl"))
            End Get
            Set(ByVal value As String)
                ViewState("ContentUrl") = value
            End Set
        End Property

        ''' <summary>
        ''' 收起的窗格先不显示。
        ''' </summary>
        Public Property Collapsed() As Boolean
            Get
                Return ViewState("Collapsed") IsNot Nothing AndAlso CBool(ViewState("Collapsed"))
            End Get
            Set(ByVal value As Boolean)
                ViewState("Collapsed") = value
            End Set
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            ' 没有宽度的窗格分掉剩下的宽度
            writer.AddStyleAttribute("flex", If(Width.IsEmpty, "1 1 0", "none"))
            writer.AddStyleAttribute(HtmlTextWriterStyle.Overflow, "auto")
            If Collapsed Then
                writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
            End If
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            If String.IsNullOrEmpty(ContentUrl) Then
                MyBase.RenderContents(writer)
                Return
            End If
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ResolveClientUrl(ContentUrl))
            writer.AddAttribute(HtmlTextWriterAttribute.Name, ID)
            writer.AddAttribute("frameborder", "0")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Height, "100%")
            writer.AddStyleAttribute("border", "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Iframe)
            writer.RenderEndTag()
        End Sub
    End Class

    ''' <summary>
    ''' 窗格之间的竖条；点击显示/隐藏它前面的窗格。
    ''' </summary>
    Public Class RadSplitBar
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddStyleAttribute("flex", "none")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "6px")
            writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "#ccc")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Cursor, "pointer")
            ' Dragging to resize panes, as Telerik's splitter allows, is not possible; a click
            ' only toggles the previous pane.
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, _
                "var p=this.previousElementSibling;if(p){p.style.display=(p.style.display=='none')?'':'none';}")
        End Sub
    End Class

End Namespace
