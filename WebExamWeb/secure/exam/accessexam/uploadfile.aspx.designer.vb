Option Strict On
Option Explicit On


Partial Public Class secure_exam_accessexam_upload

    '''<summary>
    '''Fpath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Fpath As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''Btn_OK 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_OK As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
