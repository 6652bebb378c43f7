Imports System.Collections.Generic
Imports System.Xml
Imports WebExam.DAL.DepartTable
Imports WebExam.DAL.UserRolesTable
Imports WebExam.BLL.User

Partial Public Class secure_departTree_partForExaminer
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a one-level XML tree of the departments the signed-in user holds the examiner role
    ''' for and writes it as the response body, so an unauthenticated request gets only the bare
    ''' tree root with id 0.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '作成结果字符串
        Dim xml As String

        '作成一个xml
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.LoadXml("<?xml version='1.0' ?>" & _
                       "<tree id=""0""></tree>")

        If (User.Identity.IsAuthenticated) Then
            Dim xmlRoot As Xml.XmlElement = xmlDoc.DocumentElement

            '获取所有可辅助的院系
            Dim roleSystem As UserRoleSystem = UserRoleSystem.getInstance(Me.User.Identity.Name)
            ' With no role system for the user, Exit Sub returns before Response.Write, so the
            ' response is empty rather than an empty tree.
            If roleSystem Is Nothing Then
                Exit Sub
            End If

            Dim departRange As List(Of Long) = roleSystem.getRoleRange(RoleEnumData.examiner)

            '通过departRange中的所有的院系的上级院系，得到需要获取子节点的院系
            Dim departList As New List(Of DepartData)
            For Each departId As Long In departRange
                ' A range entry of 0 replaces the list with the children of department 0 and ends
                ' the loop, discarding departments already added from earlier entries.
                If departId = 0 Then
                    departList = getChildrenDepart(departId, Nothing)
                    Exit For
                End If
                ' Ids that getDepart cannot resolve are skipped rather than emitted.
                Dim depart As DepartData = getDepart(departId)
                If depart IsNot Nothing Then
                    departList.Add(depart)
                End If
            Next

            '将这些院系，作为可部分管理的院系
            '这些院系的子院系中，只获取有权限管理的部分
            For Each depart As DepartData In departList
                Dim childCount As Integer
                ' Children are fetched only to be counted; Nothing counts as zero, and the count
                ' is stored in the child attribute of each item.
                Dim children As List(Of DepartData) = getChildrenDepart(depart.id, "")
                childCount = 0
                If children IsNot Nothing Then
                    childCount = children.Count
                End If
                Dim xmlChild As Xml.XmlElement = xmlDoc.CreateElement("item")
                xmlChild.SetAttribute("id", depart.id)
                xmlChild.SetAttribute("text", depart.departName)
                xmlChild.SetAttribute("child", childCount)

                xmlRoot.AppendChild(xmlChild)
            Next


        End If
        xml = xmlDoc.OuterXml
        Response.Write(xml)
    End Sub
End Class
