Option Strict On
Option Explicit On

Partial Public Class newUser

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''L_fullPartName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_fullPartName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DDL_len 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_len As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_lifeDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_lifeDate As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TB_userId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_userId As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CustomValidatorUserId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CustomValidatorUserId As Global.System.Web.UI.WebControls.CustomValidator

    '''<summary>
    '''UpdatePanel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''TB_password 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TB_password_cf 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_password_cf As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CompareValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''RequiredFieldValidator4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Fpath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Fpath As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''TB_userName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_userName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''gender 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents gender As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''RequiredFieldValidator9 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator9 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TB_birthday 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_birthday As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImgBntCalc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ImgBntCalc As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''MaskedEditExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MaskedEditExtender1 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''MaskedEditValidator5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MaskedEditValidator5 As Global.AjaxControlToolkit.MaskedEditValidator

    '''<summary>
    '''CalendarExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''RequiredFieldValidator8 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator8 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''TB_email 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_email As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''RegularExpressionValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RegularExpressionValidator1 As Global.System.Web.UI.WebControls.RegularExpressionValidator

    '''<summary>
    '''TB_question 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_question As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''TB_answer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_answer As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Btn_save 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_save As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''L_msg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_msg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''为主页类型提供对具有强类型的 Master 属性的访问。
    '''</summary>
    Public Shadows ReadOnly Property Master() As WebExam.Web.Page
        Get
            Return CType(MyBase.Master, WebExam.Web.Page)
        End Get
    End Property
End Class
