' Writes out the tree-menu file that BLL.SubjectSystem.xmlForTreeMenuCache gives for the subject
' id in the query string; a missing or empty id writes nothing.
Imports System.Web
Imports System

Imports WebExam

''' <summary>
''' getSubjectChildren 的摘要説明
''' </summary>
Public Class department_manage_getSubjectChildren
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim subjectID = Request.QueryString.Item("id")

        If Not String.IsNullOrEmpty(subjectID) Then
            ' CLng throws on an id that is not numeric.
            Response.WriteFile(BLL.SubjectSystem.xmlForTreeMenuCache(CLng(subjectID)))
        End If
    End Sub

End Class
