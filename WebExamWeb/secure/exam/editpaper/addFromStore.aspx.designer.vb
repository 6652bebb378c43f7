Option Strict On
Option Explicit On

Partial Public Class exam_editpaper_addFromStore

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''LeftPane 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LeftPane As Global.Telerik.Web.UI.RadPane

    '''<summary>
    '''Radsplitbar2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Radsplitbar2 As Global.Telerik.Web.UI.RadSplitBar

    '''<summary>
    '''testsPane 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents testsPane As Global.Telerik.Web.UI.RadPane

    '''<summary>
    '''RadSplitter1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RadSplitter1 As Global.Telerik.Web.UI.RadSplitter

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''属性 Profile 生成之后，将对其进行定义。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(MyBase.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''属性 ApplicationInstance 生成之后，将对其进行定义。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(MyBase.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
