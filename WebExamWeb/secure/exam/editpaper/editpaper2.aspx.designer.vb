Option Strict On
Option Explicit On

Partial Public Class exam_editpaper_editpaper2

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    '''<summary>
    '''newscontent 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents newscontent As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
