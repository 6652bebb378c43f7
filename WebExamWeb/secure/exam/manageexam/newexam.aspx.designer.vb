Option Strict On
Option Explicit On


Partial Public Class ExamSchedulePage

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''Localize3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize3 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''Localize4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize4 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''TextBoxid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents TextBoxid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CustomValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CustomValidator1 As Global.System.Web.UI.WebControls.CustomValidator

    '''<summary>
    '''Localize5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize5 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''TB_start 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents TB_start As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImgBntCalc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents ImgBntCalc As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''MaskedEditExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents MaskedEditExtender1 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''MaskedEditValidator1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents MaskedEditValidator1 As Global.AjaxControlToolkit.MaskedEditValidator

    '''<summary>
    '''CalendarExtender1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''DDL_hour1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents DDL_hour1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_minute1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents DDL_minute1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TB_end 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents TB_end As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImgBntCalc2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents ImgBntCalc2 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''MaskedEditExtender2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents MaskedEditExtender2 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''MaskedEditValidator2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents MaskedEditValidator2 As Global.AjaxControlToolkit.MaskedEditValidator

    '''<summary>
    '''CalendarExtender2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CalendarExtender2 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''DDL_hour2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents DDL_hour2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDL_minute2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents DDL_minute2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TextBoxkssj 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents TextBoxkssj As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Requiredfieldvalidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''Localize7 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize7 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''R_page 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents R_page As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''R_nopage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents R_nopage As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize70 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize70 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''CB_ran2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CB_ran2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''CB_ran1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CB_ran1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''CB_ran0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CB_ran0 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize71 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize71 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''scoreList2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents scoreList2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''scoreList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents scoreList1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''scoreList0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents scoreList0 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Localize8 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize8 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''RB_score 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents RB_score As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RB_level 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents RB_level As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''DDL_el 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents DDL_el As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CB_lockPage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents CB_lockPage As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Localize1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize1 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''Localize2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize2 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''Localize6 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize6 As Global.System.Web.UI.WebControls.Localize

    '''<summary>
    '''Localize77 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''错误更正筑模式下，修改后的窗体重复进行窗体设计器更改可能会使它不可用。
    '''</remarks>
    Protected WithEvents Localize77 As Global.System.Web.UI.WebControls.Localize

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
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Page
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Page)
        End Get
    End Property
End Class
