Option Strict On
Option Explicit On

Partial Public Class paper_lista

    '''<summary>
    '''Head1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''WebMsg1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents WebMsg1 As Global.WebExam.WebControls.WebMsg

    '''<summary>
    '''L_subjectName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_subjectName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''D_keyPoint 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents D_keyPoint As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''D_dgree 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents D_dgree As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Btn_ok 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_ok As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ListView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ListView1 As Global.System.Web.UI.WebControls.ListView

    '''<summary>
    '''PageNumbersPager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents PageNumbersPager1 As Global.WebExam.WebControls.Pagers.PageNumbersPager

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
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''属性 ApplicationInstance 生成之后，将对其进行定义。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
