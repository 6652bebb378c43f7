' 代替品：Telerik.Web.UI 的 RadTabStrip、RadTab 及 Tabs 的集合（原厂组件不可用）。
' 标签条把每个标签显示为一个链接。标记写法：<Tabs><telerik:RadTab Text="..." NavigateUrl="..." /></Tabs>
Imports System.Collections.ObjectModel

Namespace Telerik.Web.UI

    Public Class RadTabStrip
        Inherits WebControl

        Private ReadOnly pTabs As New RadTabCollection()

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Tabs() As RadTabCollection
            Get
                Return pTabs
            End Get
        End Property

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            ' No tab is marked selected, unlike Telerik's strip, which tracks SelectedIndex and
            ' highlights the selected tab.
            For Each tab As RadTab In pTabs
                If Not String.IsNullOrEmpty(tab.NavigateUrl) Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, ResolveClientUrl(tab.NavigateUrl))
                End If
                If Not String.IsNullOrEmpty(tab.Target) Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Target, tab.Target)
                End If
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                writer.WriteEncodedText(tab.Text)
                writer.RenderEndTag()
                writer.Write(" ")
            Next
        End Sub
    End Class

    ''' <summary>
    ''' 一个标签：显示文字 Text，链到 NavigateUrl（可指定 Target 窗口/框架）。
    ''' </summary>
    Public Class RadTab
        Public Property Text As String = ""
        Public Property NavigateUrl As String
        Public Property Target As String
    End Class

    Public Class RadTabCollection
        Inherits Collection(Of RadTab)
    End Class

End Namespace
