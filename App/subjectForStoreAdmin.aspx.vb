' Lists, as XML, the top subjects within the signed-in user's store admin range, each as an item
' carrying id, name and the count of its direct children. An unauthenticated request yields just
' the empty tree element, while a user whose role system cannot be found gets no response body.
Imports System.Xml

Imports WebExam

Public Class secure_subjectTree_subjectForStoreAdmin
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim xmlDoc As XmlDocument = New XmlDocument()
        xmlDoc.LoadXml("<?xml version='1.0' ?><tree id=""0""></tree>")

        If User.Identity.IsAuthenticated Then
            Dim root As XmlElement = xmlDoc.DocumentElement
            Dim userName As String = User.Identity.Name

            ' Leaving here bypasses the Response.Write below, so the response stays empty.
            Dim userRoleSystem As BLL.User.UserRoleSystem = BLL.User.UserRoleSystem.getInstance(userName)
            If userRoleSystem Is Nothing Then
                Exit Sub
            End If
            ' Root subject ids granted by the StoreAdmin role.
            Dim rootSubjectIDs As List(Of Long) = userRoleSystem.getRoleRange(WebExam.DAL.UserRolesTable.RoleEnumData.StoreAdmin)
            Dim topSubjects As New List(Of DAL.SubjectTable.SubjectData)
            For Each s In rootSubjectIDs
                ' Id 0 means every subject: the top level becomes its children, discarding any
                ' subjects added before, and the loop stops. With ids {3, 0}, only the children of
                ' 0 are listed.
                If s = 0 Then
                    topSubjects = DAL.SubjectTable.getChildrenSubject(s)
                    Exit For
                End If
                Dim subject As DAL.SubjectTable.SubjectData = DAL.SubjectTable.getSubject(s)
                ' Unknown ids add nothing.
                If Not subject Is Nothing Then
                    topSubjects.Add(subject)
                End If
            Next
            For Each subject In topSubjects
                Dim subChildren As List(Of DAL.SubjectTable.SubjectData) = DAL.SubjectTable.getChildrenSubject(subject.id)
                ' When getChildrenSubject returns Nothing, the child count is left at 0.
                Dim subChildrenCount As Integer = 0
                If subChildren IsNot Nothing Then
                    subChildrenCount = subChildren.Count
                End If
                Dim newItem As XmlElement = xmlDoc.CreateElement("item")
                newItem.SetAttribute("id", CStr(subject.id))
                newItem.SetAttribute("text", subject.subjectName)
                newItem.SetAttribute("child", CStr(subChildrenCount))
                root.AppendChild(newItem)
            Next
        End If
        ' Reached for anonymous users too, who get the empty tree.
        Response.Write(xmlDoc.OuterXml)
    End Sub
End Class
