Partial Public Class secure_exam_examInfo

    '''<summary>
    '''Head1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''Localize4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize4 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''Localize5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize5 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''TB_start 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_start As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DDL_hour1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_hour1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_minute1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_minute1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TB_end 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_end As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DDL_hour2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_hour2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_minute2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_minute2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TextBoxkssj 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TextBoxkssj As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Localize7 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize7 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''R_page 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents R_page As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''R_nopage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents R_nopage As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize70 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize70 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''CB_ran2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CB_ran2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''CB_ran1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CB_ran1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''CB_ran0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CB_ran0 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize71 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize71 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''scoreList2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents scoreList2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''scoreList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents scoreList1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''scoreList0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents scoreList0 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize8 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Localize8 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''RB_score 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RB_score As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RB_level 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents RB_level As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''DDL_el 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DDL_el As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CB_lockPage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CB_lockPage As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''webEnter 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents webEnter As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
