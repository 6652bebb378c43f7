Option Strict On
Option Explicit On

Partial Public Class cms_admin_editMyCatalog

    '''<summary>
    '''Btn_delete 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_delete As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btn_add 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_add As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Btn_rename 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_rename As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Profile 属性。
    '''</summary>
    '''<remarks>
    '''自动生成的属性。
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
    '''自动生成的属性。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property
End Class
