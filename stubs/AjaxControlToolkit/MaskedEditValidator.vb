' 代替品：AjaxControlToolkit 的 MaskedEditValidator（原厂组件不可用）。
' 在服务器端检查 ControlToValidate 的值：空值按 IsValidEmpty；
' ControlExtender 指向的 MaskedEditExtender 的 MaskType 为 Date/Number 时，值必须是日期/数。
Imports System.Globalization

Namespace AjaxControlToolkit

    Public Class MaskedEditValidator
        Inherits BaseValidator

        ''' <summary>
        ''' 同一命名容器中 MaskedEditExtender 的 ID。
        ''' </summary>
        Public Property ControlExtender() As String
            Get
                Return CStr(ViewState("ControlExtender"))
            End Get
            Set(ByVal value As String)
                ViewState("ControlExtender") = value
            End Set
        End Property

        ''' <summary>
        ''' 空值是否算有效，默认 True。
        ''' </summary>
        Public Property IsValidEmpty() As Boolean
            Get
                Dim o As Object = ViewState("IsValidEmpty")
                Return o Is Nothing OrElse CBool(o)
            End Get
            Set(ByVal value As Boolean)
                ViewState("IsValidEmpty") = value
            End Set
        End Property

        ''' <summary>
        ''' 只在服务器端检查：不登记为浏览器端的验证器（它没有浏览器端的检查函数），页面上其余的验证器照常在浏览器中检查。
        ''' </summary>
        Protected Overrides Function DetermineRenderUplevel() As Boolean
            Return False
        End Function

        Protected Overrides Function EvaluateIsValid() As Boolean
            Dim text As String = GetControlValidationValue(ControlToValidate)
            If text Is Nothing Then text = ""
            text = text.Trim()
            If text = "" Then Return IsValidEmpty

            Dim ext As MaskedEditExtender = Nothing
            If Not String.IsNullOrEmpty(ControlExtender) Then
                ext = TryCast(NamingContainer.FindControl(ControlExtender), MaskedEditExtender)
            End If
            If ext Is Nothing Then Return True

            ' Only MaskType is checked; the toolkit's validator also applies MinimumValue,
            ' MaximumValue and ValidationExpression, which this class lacks.
            Select Case ext.MaskType
                Case MaskedEditType.Date
                    ' 与页面代码的 CDate 一样按当前区域设置解析
                    Dim d As Date
                    Return Date.TryParse(text, d)
                Case MaskedEditType.Number
                    Dim n As Double
                    Return Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, n)
                Case Else
                    Return True
            End Select
        End Function
    End Class

End Namespace
