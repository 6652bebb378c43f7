Option Strict On
Option Explicit On


Partial Public Class department_manage_userLIst

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''RadWindowManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents RadWindowManager1 As Global.Telerik.Web.UI.RadWindowManager

    '''<summary>
    '''GV_userlist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents GV_userlist As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''PageNumbersPager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents PageNumbersPager1 As Global.WebExam.WebControls.Pagers.PageNumbersPager

    '''<summary>
    '''TB_importUser 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents TB_importUser As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''ValidatorCalloutExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents ValidatorCalloutExtender1 As Global.AjaxControlToolkit.ValidatorCalloutExtender

    '''<summary>
    '''Btn_importUser 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Btn_importUser As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btn_del 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Btn_del As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btn_resetPwd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Btn_resetPwd As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btn_UnlockUser 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Btn_UnlockUser As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnInfo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents btnInfo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''R_add 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents R_add As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''R_long 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents R_long As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''TB_exp 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents TB_exp As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MaskedEditExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents MaskedEditExtender1 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''Btn_changeExp 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Btn_changeExp As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''OpenAnimation 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents OpenAnimation As Global.AjaxControlToolkit.AnimationExtender

    '''<summary>
    '''CloseAnimation 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents CloseAnimation As Global.AjaxControlToolkit.AnimationExtender

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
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
    '''自动生成的属性。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    '''<summary>
    '''Master 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
    '''</remarks>
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Frame
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Frame)
        End Get
    End Property
End Class
