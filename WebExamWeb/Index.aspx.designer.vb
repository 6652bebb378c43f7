Partial Public Class Index

    '''<summary>
    '''Repeater_news control.
    '''</summary>
    Protected WithEvents Repeater_news As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property

    '''<summary>
    '''Master property.
    '''</summary>
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Page
        Get
            Return CType(MyBase.Master,Global.WebExam.Web.Page)
        End Get
    End Property
End Class
