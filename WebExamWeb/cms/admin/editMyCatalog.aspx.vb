' Handles add, delete and rename on the signed-in user's catalog. Each click reads the target node
' id "selectedId" and the new name "newName" from the posted form. It applies the change through a
' MyCatalog built for the current user name.
Imports WebExam.BLL
Partial Class cms_admin_editMyCatalog
    Inherits System.Web.UI.Page


    Protected Sub Btn_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_add.Click

        Dim selectedId As String = Request.Form("selectedId")
        Dim name As String = Request.Form("newName")
        ' Only the name is checked here, so an empty selectedId is still passed to addChild.
        If String.IsNullOrEmpty(name) Then
            Exit Sub
        Else
            Dim catalog As MyCatalog = New MyCatalog(User.Identity.Name)
            catalog.addChild(selectedId, name)
        End If
    End Sub

    Protected Sub Btn_delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_delete.Click
        Dim selectedId As String = Request.Form("selectedId")
        ' Delete needs only the target id.
        If String.IsNullOrEmpty(selectedId) Then
            Exit Sub
        Else
            Dim catalog As MyCatalog = New MyCatalog(User.Identity.Name)
            catalog.deleteChild(selectedId)
        End If
    End Sub

    Protected Sub Btn_rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_rename.Click
        Dim selectedId As String = Request.Form("selectedId")
        Dim name As String = Request.Form("newName")
        If String.IsNullOrEmpty(name) Then
            Exit Sub
        Else
            ' Rename needs both a name and a target id. If either is missing the click does
            ' nothing.
            If String.IsNullOrEmpty(selectedId) Then
                Exit Sub
            Else
                Dim catalog As MyCatalog = New MyCatalog(User.Identity.Name)
                catalog.renameChild(selectedId, name)
            End If
        End If

    End Sub

End Class
