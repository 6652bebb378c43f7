' 代替品：Telerik.Web.UI 的 RadWindowManager、RadWindow 及 Windows 的集合（原厂组件不可用）。
' 窗口管理器只输出一段脚本，定义 radopen(url, name)：用 window.open 打开一个浏览器窗口并返回它；
' name 是 <Windows> 中某个 RadWindow 的 ID 时，取它的 NavigateUrl（url 为空时）与 Width、Height。
Imports System.Collections.ObjectModel
Imports System.Text

Namespace Telerik.Web.UI

    Public Class RadWindowManager
        Inherits WebControl

        Private ReadOnly pWindows As New RadWindowCollection()

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Windows() As RadWindowCollection
            Get
                Return pWindows
            End Get
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim js As New StringBuilder()
            js.Append("function radopen(url,name){var w={")
            Dim first As Boolean = True
            For Each win As RadWindow In pWindows
                If String.IsNullOrEmpty(win.ID) Then Continue For
                If Not first Then js.Append(",")
                first = False
                Dim features As String = "resizable=yes,scrollbars=yes"
                If Not win.Width.IsEmpty Then features &= ",width=" & CInt(win.Width.Value)
                If Not win.Height.IsEmpty Then features &= ",height=" & CInt(win.Height.Value)
                js.AppendFormat("{0}:{{url:{1},features:{2}}}", _
                    HttpUtility.JavaScriptStringEncode(win.ID, True), _
                    HttpUtility.JavaScriptStringEncode(If(win.NavigateUrl Is Nothing, "", ResolveClientUrl(win.NavigateUrl)), True), _
                    HttpUtility.JavaScriptStringEncode(features, True))
            Next
            ' radopen here returns a browser window, not Telerik's client RadWindow object, so its
            ' methods such as setSize or center are unavailable.
            js.Append("}[name]||{};return window.open(url||w.url||'about:blank',name||'_blank',w.features||'');}")
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text/javascript")
            writer.RenderBeginTag(HtmlTextWriterTag.Script)
            writer.Write(js.ToString())
            writer.RenderEndTag()
        End Sub
    End Class

    ''' <summary>
    ''' 一个可由 radopen 打开的窗口：ID 即窗口名；自己不输出任何内容。
    ''' </summary>
    Public Class RadWindow
        Inherits WebControl

        Public Property NavigateUrl() As String
            Get
                Return CStr(ViewState("NavigateUrl"))
            End Get
            Set(ByVal value As String)
                ViewState("NavigateUrl") = value
            End Set
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadWindowCollection
        Inherits Collection(Of RadWindow)
    End Class

End Namespace
