Partial Public Class quickpaperselect

    '''<summary>
    '''TR_mode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TR_mode As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''TR_tree 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TR_tree As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''radioSingle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents radioSingle As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''radioMultiple 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents radioMultiple As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''radioResource 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents radioResource As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''select_range 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents select_range As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''select_ddl 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents select_ddl As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''cmdAdd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cmdAdd As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''cmdOk 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cmdOk As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
