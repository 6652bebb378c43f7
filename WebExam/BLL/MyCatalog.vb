Imports System.Xml

Namespace BLL
    ''' <summary>
    ''' 用户自己的栏目树：用户文件夹 data/users/用户/ 中的 catalog.xml，dhtmlxTree 的 XML 格式
    ''' （tree id="0"，栏目是层层嵌套的 item，text 为名称）。每个栏目是一个科目，id 为其科目编号（写文章页的 catalogId）：
    ''' 顶层栏目在第一个顶层科目之下，下级栏目在上级栏目的科目之下。
    ''' </summary>
    Public Class MyCatalog
        ''' <summary>
        ''' Path of the catalog file, created empty before loading when missing.
        ''' </summary>
        Private ReadOnly file As String
        ''' <summary>
        ''' In-memory tree; each change method saves it back to the file at once.
        ''' </summary>
        Private ReadOnly doc As New XmlDocument

        Public Sub New(ByVal userId As String)
            file = getCatalogFile(userId)
            doc.Load(file)
        End Sub

        ''' <summary>用户的栏目树文件，没有时建立一个空的。</summary>
        Public Shared Function getCatalogFile(ByVal userId As String) As String
            Dim f As String = Common.Configuration.folder("users", userId) & "catalog.xml"
            If Not IO.File.Exists(f) Then IO.File.WriteAllText(f, "<?xml version=""1.0"" encoding=""utf-8""?><tree id=""0""></tree>")
            Return f
        End Function

        Private Function items() As IEnumerable(Of XmlElement)
            ' GetElementsByTagName searches all depths, so catalogs at any nesting level are
            ' found.
            Return doc.GetElementsByTagName("item").Cast(Of XmlElement)()
        End Function

        Private Function item(ByVal id As String) As XmlElement
            ' The first item with a matching id wins; no match yields Nothing.
            Return items().FirstOrDefault(Function(e) e.GetAttribute("id") = id)
        End Function

        ''' <summary>在栏目 parentId 下加栏目 name（parentId 为空或没有该栏目时加在顶层），并为它加一个科目。</summary>
        Public Sub addChild(ByVal parentId As String, ByVal name As String)
            Dim parent As XmlElement = item(parentId)
            Dim e As XmlElement = doc.CreateElement("item")
            ' The new subject goes under the parent catalog's subject, or under 0 at top level.
            ' Its returned id becomes the item id.
            e.SetAttribute("id", SubjectSystem.addCatalog(If(parent Is Nothing, 0, CLng(parentId)), name))
            e.SetAttribute("text", name)
            ' If picks the root tree element when the parent was not found.
            CType(If(parent, doc.DocumentElement), XmlElement).AppendChild(e)
            doc.Save(file)
        End Sub

        ''' <summary>删除栏目 id 及其下级栏目，连同它们的科目。</summary>
        Public Sub deleteChild(ByVal id As String)
            Dim e As XmlElement = item(id)
            If e IsNot Nothing Then
                ' The element itself and every nested item are passed to changeCatalog with
                ' Nothing before the element leaves the tree.
                For Each i As XmlElement In {e}.Concat(e.GetElementsByTagName("item").Cast(Of XmlElement)())
                    SubjectSystem.changeCatalog(i.GetAttribute("id"), Nothing)
                Next
                e.ParentNode.RemoveChild(e)
            End If
            ' The file is saved even when the id was not found.
            doc.Save(file)
        End Sub

        Public Sub renameChild(ByVal id As String, ByVal name As String)
            Dim e As XmlElement = item(id)
            If e IsNot Nothing Then
                e.SetAttribute("text", name)
                ' The subject's name is changed together with the item text.
                SubjectSystem.changeCatalog(id, name)
            End If
            doc.Save(file)
        End Sub
    End Class
End Namespace
