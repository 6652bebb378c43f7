Option Strict On
Option Explicit On

Partial Public Class secure_editselfinfo

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''L_userId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_userId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Fpath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Fpath As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''TB_userName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_userName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator20 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator20 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''gender 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents gender As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''RequiredFieldValidator9 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator9 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TB_birthday 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_birthday As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImgBntCalc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ImgBntCalc As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''MaskedEditExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MaskedEditExtender1 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''MaskedEditValidator5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MaskedEditValidator5 As Global.AjaxControlToolkit.MaskedEditValidator

    '''<summary>
    '''CalendarExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''RequiredFieldValidator8 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator8 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TB_email 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_email As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''RegularExpressionValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RegularExpressionValidator1 As Global.System.Web.UI.WebControls.RegularExpressionValidator

    '''<summary>
    '''Btn_save 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_save As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''L_msg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将 Web 窗体声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_msg As Global.System.Web.UI.WebControls.Label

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
    '''Master 属性。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Page
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Page)
        End Get
    End Property
End Class
