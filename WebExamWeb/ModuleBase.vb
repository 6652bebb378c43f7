' Base user control that caches the current request user's identity name the first time it is
' read.
Imports System.Web.UI

''' <summary>
''' 定义用户控件基类
''' </summary>
Public Class ModuleBase
    Inherits System.Web.UI.UserControl

    Private userId As String = ""

    ''' <summary>
    ''' 获取当前登陆用户的ID
    ''' </summary>
    Public ReadOnly Property getUserId() As String
        Get
            ' Empty string means not yet read, so an empty identity name is looked up again on
            ' each access.
            If userId = "" Then
                userId = Me.Context.User.Identity.Name
            End If

            Return userId
        End Get
    End Property
End Class
