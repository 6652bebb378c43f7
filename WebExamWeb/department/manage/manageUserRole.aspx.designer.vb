Option Strict On
Option Explicit On


'''<summary>
'''manageUserRole 类。
'''</summary>
'''<remarks>
'''自动生成的部分类。
'''</remarks>
Partial Public Class manageUserRole

    '''<summary>
    '''GV_roles 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GV_roles As Global.System.Web.UI.WebControls.GridView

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
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Frame
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Frame)
        End Get
    End Property
End Class
