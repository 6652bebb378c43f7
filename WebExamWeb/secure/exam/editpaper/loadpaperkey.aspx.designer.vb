Option Strict On
Option Explicit On

Partial Public Class secure_editpaper_loadpaperkey 

    '''<summary>
    '''属性 Profile 生成之后，将对其进行定义。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''属性 ApplicationInstance 生成之后，将对其进行定义。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将其声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
