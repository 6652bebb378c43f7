' 代替品：AjaxControlToolkit 的扩展控件 CalendarExtender、MaskedEditExtender、ValidatorCalloutExtender、
' AnimationExtender、NumericUpDownExtender（原厂组件不可用）。
' 扩展控件只记住页面与代码设置的属性，不输出任何内容；目标控件照常工作（不弹日历、不加掩码、无动画）。
Namespace AjaxControlToolkit

    ''' <summary>
    ''' 各扩展控件的共同基类：TargetControlID 是被扩展控件的 ID。
    ''' </summary>
    Public MustInherit Class ExtenderControlBase
        Inherits Control

        Public Property TargetControlID() As String
            Get
                ' Unlike the toolkit, which throws for an empty or unknown TargetControlID,
                ' nothing here checks the target.
                Return CStr(ViewState("TargetControlID"))
            End Get
            Set(ByVal value As String)
                ViewState("TargetControlID") = value
            End Set
        End Property

        ' 标记中写在扩展控件里的内容（如 <Animations>）也不输出
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class CalendarExtender
        Inherits ExtenderControlBase
    End Class

    Public Class ValidatorCalloutExtender
        Inherits ExtenderControlBase
    End Class

    Public Class AnimationExtender
        Inherits ExtenderControlBase
    End Class

    ''' <summary>
    ''' 掩码的种类；MaskedEditValidator 按它检查目标框里的值。
    ''' </summary>
    Public Enum MaskedEditType
        ''' <summary>
        ''' The toolkit's enum also has Time and DateTime.
        ''' </summary>
        None
        [Date]
        Number
    End Enum

    Public Class MaskedEditExtender
        Inherits ExtenderControlBase

        Public Property MaskType() As MaskedEditType
            Get
                Dim o As Object = ViewState("MaskType")
                Return If(o Is Nothing, MaskedEditType.None, CType(o, MaskedEditType))
            End Get
            Set(ByVal value As MaskedEditType)
                ViewState("MaskType") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Add_GridViewTemplate 在代码中创建：目标文本框的宽度与允许的最大、最小值（检查由页面的 RangeValidator 做）。
    ''' </summary>
    Public Class NumericUpDownExtender
        Inherits ExtenderControlBase

        Public Property Width As Integer
        Public Property Maximum As Double
        Public Property Minimum As Double
    End Class

End Namespace
