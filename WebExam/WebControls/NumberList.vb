Namespace WebControls
    ''' <summary>下拉列表，项为 0 到 Count-1（时、分的选择），值没有前导零。</summary>
    Public Class NumberList
        Inherits System.Web.UI.WebControls.DropDownList

        Public Property Count As Integer

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            ' The items are added before the base OnInit, from Count as already set on the
            ' control. Count 24 gives items 0 to 23; Count 0 or less gives none.
            For i As Integer = 0 To Count - 1
                Items.Add(i.ToString())
            Next
            MyBase.OnInit(e)
        End Sub
    End Class
End Namespace
