' Shows and saves the cmsSecure flag of the subject whose id comes in the "id" query value. On
' first load the two radio buttons mirror that flag. On OK, the checkup button's state is written
' back through setCMSSecure, with the current user as the actor. A missing or non-numeric id, or a
' subject that cannot be loaded, makes either handler return without a message.
Imports System
Imports WebExam.BLL.User

Partial Class cms_admin_cmsSecure
    Inherits System.Web.UI.Page
#Region "Btn_ok_Click"
    ''' <summary>
    ''' The id is re-read from the query string on every click rather than kept on the page, so the
    ''' URL must still carry it.
    ''' </summary>
    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        Dim idstr As String = Request.QueryString("id")

        If String.IsNullOrEmpty(idstr) Then
            Exit Sub
        Else
            Dim subid As Long = -1
            Try
                subid = CType(idstr, Long)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim sub1 As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(subid)
            If Not sub1 Is Nothing Then
                Dim errMsg As String
                Dim usrRoleSys As UserRoleSystem = UserRoleSystem.getInstance(User.Identity.Name)
                errMsg = Nothing
                If Not usrRoleSys Is Nothing Then
                    ' True means checkup was chosen and False means direct. On failure the
                    ' business layer's errMsg is shown.
                    If Not sub1.setCMSSecure(usrRoleSys, RB_checkup.Checked, errMsg) Then
                        Master.displayMsg(errMsg, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                    End If
                Else
                    Master.displayMsg(Resources.globalization.userIsNotExsits, Frame.iconType.error, Nothing, Frame.buttonType.ok)
                End If
            End If
        End If
    End Sub
#End Region
#Region "Page_Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Dim idstr As String = Request.QueryString("id")
            If String.IsNullOrEmpty(idstr) Then
                Exit Sub
            End If
            Dim subid As Long = -1
            Try
                subid = CType(idstr, Long)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim sub1 As WebExam.BLL.SubjectSystem = WebExam.BLL.SubjectSystem.getInstance(subid)

            If Not sub1 Is Nothing Then
                ' Both buttons are set explicitly, so exactly one is checked regardless of the
                ' markup's defaults.
                If sub1.cmsSecure Then
                    RB_direct.Checked = False
                    RB_checkup.Checked = True
                Else
                    RB_direct.Checked = True
                    RB_checkup.Checked = False
                End If

            End If

        End If
    End Sub
#End Region
End Class
