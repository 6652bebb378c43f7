' 代替品：Telerik.Web.UI 的 RadNumericTextBox（原厂组件不可用）。
' 一个普通的文本输入框，只接受数字；Text/Value 在回发后保留。
Imports System.Collections.Specialized
Imports System.Globalization

Namespace Telerik.Web.UI

    Public Class RadNumericTextBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Input)
        End Sub

        ''' <summary>
        ''' 框中的文字；不是数字的值变成空。
        ''' </summary>
        Public Property Text() As String
            Get
                Dim s As String = CStr(ViewState("Text"))
                Return If(s, "")
            End Get
            Set(ByVal value As String)
                ViewState("Text") = Normalize(value)
            End Set
        End Property

        ''' <summary>
        ''' 框中的数；空框为 Nothing。
        ''' </summary>
        Public Property Value() As Nullable(Of Double)
            Get
                Dim d As Double
                If Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                    Return d
                End If
                Return Nothing
            End Get
            Set(ByVal value As Nullable(Of Double))
                If value.HasValue Then
                    Text = value.Value.ToString(CultureInfo.InvariantCulture)
                Else
                    Text = ""
                End If
            End Set
        End Property

        Private Shared Function Normalize(ByVal s As String) As String
            Dim d As Double
            If s Is Nothing Then Return ""
            s = s.Trim()
            ' Only invariant-culture numbers are kept, so a comma decimal such as 1,5 becomes
            ' empty; Telerik's box parses by its Culture instead.
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                Return s
            End If
            Return ""
        End Function

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = Normalize(postCollection(postDataKey))
            If posted = Text Then Return False
            Text = posted
            Return True
        End Function

        ''' <summary>
        ''' No TextChanged event is raised here, unlike Telerik's box.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class

End Namespace
