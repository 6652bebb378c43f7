Option Strict On
Option Explicit On

Partial Public Class exam_editpaper_creatPaper

    '''<summary>
    '''sjbt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents sjbt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CustomValidatorTitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CustomValidatorTitle As Global.System.Web.UI.WebControls.CustomValidator

    '''<summary>
    '''R_d 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents R_d As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''R_z 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents R_z As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''tj 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents tj As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''L_exmsg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_exmsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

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
End Class
