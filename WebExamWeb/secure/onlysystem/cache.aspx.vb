' Lets a signed-in user clear two groups of cache files through the business layer, with one
' button for departments and one for subjects. Each handler passes the current user's name and a
' message string to deleteAllCacheFile and reports the result through the master page. On True it
' shows the localized success text with an info icon; otherwise it shows the message left in s
' with an error icon.
Imports WebExam.BLL
Imports WebExam.BLL.User

Public Class secure_onlysystem_cache
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Btn_delSubject As Global.System.Web.UI.WebControls.Button

    Protected WithEvents Btn_delDepart As Global.System.Web.UI.WebControls.Button

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Master so the handlers can call displayMsg on the typed master; CType
    ''' raises InvalidCastException if the page runs under a master of another type.
    ''' </summary>
    Public Shadows ReadOnly Property Master() As Global.WebExam.Web.Page
        Get
            Return CType(MyBase.Master, Global.WebExam.Web.Page)
        End Get
    End Property

    Protected Sub Btn_delDepart_Click(sender As Object, e As System.EventArgs) Handles Btn_delDepart.Click
        Dim s As String = Nothing
        If DepartmentSystem.deleteAllCacheFile(User.Identity.Name, s) = True Then
            Master.displayMsg(Resources.globalization.success, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        Else
            Master.displayMsg(s, Global.WebExam.Web.Page.iconType.err, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub

    Protected Sub Btn_delSubject_Click(sender As Object, e As System.EventArgs) Handles Btn_delSubject.Click
        Dim s As String = Nothing
        If SubjectSystem.deleteAllCacheFile(User.Identity.Name, s) = True Then
            Master.displayMsg(Resources.globalization.success, Global.WebExam.Web.Page.iconType.info, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        Else
            Master.displayMsg(s, Global.WebExam.Web.Page.iconType.err, Nothing, Global.WebExam.Web.Page.buttonType.ok)
        End If
    End Sub
End Class
