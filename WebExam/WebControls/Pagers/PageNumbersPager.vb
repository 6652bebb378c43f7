Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WebControls.Pagers
    ''' <summary>翻页事件的参数（新页码见 CurrentPageNumber）。</summary>
    Public Class PageNumberChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' 页码翻页控件：显示各页的链接，点击时设置 CurrentPageNumber 并引发 PageNumberChanged。
    ''' 页面绑定数据后用 PageCount 告诉它共有几页。
    ''' </summary>
    Public Class PageNumbersPager
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event PageNumberChanged(ByVal sender As Object, ByVal e As PageNumberChangedEventArgs)

        Public Property CurrentPageNumber As Integer
            Get
                ' ViewState stores a boxed Integer. If returns 1 when nothing is stored yet, so a
                ' new pager reports page 1.
                Return If(ViewState("p"), 1)
            End Get
            Set(ByVal value As Integer)
                ViewState("p") = value
            End Set
        End Property

        Public Property PageCount As Integer
            Get
                ' The default of one page means RenderContents writes nothing until bind stores
                ' the real count.
                Return If(ViewState("n"), 1)
            End Get
            Set(ByVal value As Integer)
                ViewState("n") = value
            End Set
        End Property

        ''' <summary>把 data 的第 pageNumber 页（每页 pageSize 项；超出时为最后一页）绑定到数据控件 target（GridView、Repeater…），并记下页数与当前页。</summary>
        Public Sub bind(ByVal target As Object, ByVal data As IEnumerable, ByVal pageNumber As Integer, Optional ByVal pageSize As Integer = 15)
            Dim pds As New PagedDataSource With {.DataSource = data, .AllowPaging = True, .PageSize = pageSize}
            PageCount = pds.PageCount
            ' The requested number is clamped to 1..PageCount, then made zero-based for
            ' PagedDataSource. For example, 40 items at size 15 give 3 pages: page 5 becomes 3
            ' (index 2), and page 0 becomes 1 (index 0).
            CurrentPageNumber = Math.Max(1, Math.Min(pageNumber, PageCount))
            pds.CurrentPageIndex = CurrentPageNumber - 1
            ' target is declared As Object, so DataSource and DataBind are resolved at run time.
            ' Any object passed must have both members.
            target.DataSource = pds
            target.DataBind()
        End Sub

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            ' The argument is the page number written into the link by RenderContents, and CInt
            ' throws on non-numeric text. The number is stored before the event is raised, so
            ' handlers read the new page.
            CurrentPageNumber = CInt(eventArgument)
            RaiseEvent PageNumberChanged(Me, New PageNumberChangedEventArgs())
        End Sub

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            ' With a single page no numbers are written.
            If PageCount <= 1 Then Return
            For i As Integer = 1 To PageCount
                If i = CurrentPageNumber Then
                    writer.Write("<b>" & i & "</b> ")
                Else
                    ' Each link posts back to this control with its page number as the event
                    ' argument, which arrives in RaisePostBackEvent.
                    writer.Write("<a href=""" & Page.ClientScript.GetPostBackClientHyperlink(Me, i.ToString()) & """>" & i & "</a> ")
                End If
            Next
        End Sub
    End Class
End Namespace
