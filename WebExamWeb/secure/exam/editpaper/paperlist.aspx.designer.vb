Option Strict On
Option Explicit On

Partial Public Class secure_editpaper_paperlist

    '''<summary>
    '''GridView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Btn_toEx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn_toEx As Global.System.Web.UI.WebControls.Button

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
    Public Shadows ReadOnly Property Master() As WebExam.Web.Frame
        Get
            Return CType(MyBase.Master, WebExam.Web.Frame)
        End Get
    End Property
End Class
