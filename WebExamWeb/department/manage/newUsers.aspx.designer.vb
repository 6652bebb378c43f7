Option Strict On
Option Explicit On


Partial Public Class newUsers

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''WebMsg1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents WebMsg1 As Global.WebExam.WebControls.WebMsg

    '''<summary>
    '''L_fullPartName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_fullPartName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DDL_len 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_len As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_lifeDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_lifeDate As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TB_userId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_userId As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CustomValidatorUserId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CustomValidatorUserId As Global.System.Web.UI.WebControls.CustomValidator

    '''<summary>
    '''TB_start 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_start As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TB_end 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_end As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''RequiredFieldValidator4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CompareValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''TB_password 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''gender 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents gender As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''RequiredFieldValidator9 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator9 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TextBox1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Btn_save 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_save As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpdatePanel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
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
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property
End Class
