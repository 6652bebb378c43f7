Option Strict On
Option Explicit On


Partial Public Class checkpaper

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''UpdateProgress1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''L_examId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_examId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbtotal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lbtotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t2_checked 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t2_checked As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t2_total 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t2_total As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t4_checked 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t4_checked As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t4_total 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t4_total As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t11_checked 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t11_checked As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lb_t11_total 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents lb_t11_total As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DropDownList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''RadioButton1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents RadioButton1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioButton2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents RadioButton2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''TB_test 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_test As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''L_test 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents L_test As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''GridView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''TB_check 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents TB_check As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LB_pre 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents LB_pre As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LB_next 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents LB_next As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpdatePanel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明从设计器移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
End Class
