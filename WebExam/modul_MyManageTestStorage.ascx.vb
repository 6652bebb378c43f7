' A user control holding a testManage string. Each time the property is set, it stores the value
' and appends another "ppp" item to DropDownList1.
Partial Class modul_MyManageTestStorage
    Inherits System.Web.UI.UserControl

    Private pTestManage As String

    ''' <summary>
    ''' 目前建置中題庫
    ''' </summary>
    Public Property testManage() As String
        Get
            Return Me.pTestManage
        End Get
        Set(ByVal value As String)
            Me.pTestManage = value
            Me.DropDownList1.Items.Add("ppp")
        End Set
    End Property


End Class
