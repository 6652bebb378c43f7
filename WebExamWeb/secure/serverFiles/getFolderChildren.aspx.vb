Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Web.Configuration

Partial Public Class secure_serverFiles_getFolderChildren
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Set on every request to the current user's public root. It is the base that getsubdir
    ''' resolves folder ids against.
    ''' </summary>
    Private pRoot As String
    ''' <summary>
    ''' Returns an XML tree whose root carries the requested id and holds one item per direct
    ''' subfolder. An id of "1" lists the root itself. Unauthenticated requests get an empty tree.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pRoot = WebExam.Common.Configuration.myPublicPath(User.Identity.Name)

        Dim folderId As String
        Dim xdoc As New XmlDocument
        xdoc.LoadXml("<?xml version='1.0' ?><tree id=""0""></tree>")
        Dim RootNode As XmlElement = xdoc.DocumentElement

        folderId = Request.QueryString("id")
        If Not String.IsNullOrEmpty(folderId) Then
            RootNode.SetAttribute("id", folderId)
        End If
        If User.Identity.IsAuthenticated Then
            ' The user's root is created on first use so that the first tree request has a folder
            ' to list.
            If Not System.IO.Directory.Exists(pRoot) Then
                System.IO.Directory.CreateDirectory(pRoot)
            End If
            If folderId = "1" Then folderId = ""
            RootNode.InnerXml = getsubdir(pRoot, Server.UrlDecode(folderId))
        End If

        Response.Write(xdoc.OuterXml)

    End Sub
    ''' <summary>
    ''' The folder path is root plus xdPath1 by plain concatenation, so xdPath1 needs a leading
    ''' separator, e.g. "\docs". Folders that do not exist or resolve outside root yield an empty
    ''' string. Each child id is '%5c' followed by its URL-encoded path relative to root.
    ''' </summary>
    Private Function getsubdir(root As String, xdPath1 As String) As String
        Dim dir As New DirectoryInfo(root + xdPath1)
        If dir.Exists AndAlso isUnder(root, dir.FullName) Then
            Dim sb As New StringBuilder
            Dim hasChild As String
            For Each info As DirectoryInfo In dir.GetDirectories
                Dim pa As String = Server.UrlEncode(info.FullName.Substring(root.Length))
                hasChild = "0"
                ' Checking one level down lets the tree mark a node as expandable without loading
                ' its children now.
                If info.GetDirectories.Length > 0 Then
                    hasChild = "1"
                End If
                sb.Append(String.Format("<item id='%5c{0}' text='{1}' child='{2}' im0='folderClosed.gif' im1='folderOpen.gif' im2='folderClosed.gif'>", pa, Server.HtmlEncode(info.Name), hasChild))
                sb.Append("</item>")
            Next
            Return sb.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' This is the same containment check as in getFiles. Normalised paths are compared
    ''' case-insensitively, and an exception yields False.
    ''' </summary>
    Private Function isUnder(baseDir As String, target As String) As Boolean
        Try
            Dim fullBase As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Dim fullTarget As String = Path.GetFullPath(target).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            If String.Equals(fullTarget, fullBase, StringComparison.OrdinalIgnoreCase) Then Return True
            Return fullTarget.StartsWith(fullBase & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
