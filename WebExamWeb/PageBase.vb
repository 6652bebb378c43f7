' Abstract page base that gives pages the same cached identity-name lookup as the user control
' base.
Imports System.Web.UI

''' <summary>
''' 定义页面基类
''' </summary>
Public MustInherit Class PageBase
    Inherits System.Web.UI.Page

    Private userId As String = ""

    ''' <summary>
    ''' 获取当前登陆用户的ID
    ''' </summary>
    Public ReadOnly Property getUserId() As String
        Get
            ' The cache lives in this page instance, so each request reads the identity once
            ' unless the name is empty.
            If userId = "" Then
                userId = Context.User.Identity.Name
            End If

            Return userId
        End Get
    End Property
End Class
