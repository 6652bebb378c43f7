Imports WebExam.Common
Imports System.Xml

Partial Public Class secure_editpaper_loadpaper
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sends the paper folder's testpaper.xml as UTF-8 XML; with edit=1 it first changes the
    ''' stylesheet path and adds the paper's subject id.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim paperid As String = Request.QueryString("paperid")

        Dim paperRoot As String = Configuration.myPaperScriptPath(User.Identity.Name)
        Dim path As String = System.IO.Path.Combine(System.IO.Path.Combine(paperRoot, paperid), "testpaper.xml")
        ' GetFullPath resolves any .. in paperid, so only files under the user's paper root are
        ' served.
        If isInsideFolder(paperRoot, path) AndAlso System.IO.File.Exists(path) Then

            Response.ContentType = "text/xml"
            Response.Charset = "utf-8"
            If Request.QueryString("edit") = "1" Then
                Dim doc As New XmlDocument
                ' With no resolver, Load does not fetch external DTDs or entities that the file
                ' refers to.
                doc.XmlResolver = Nothing
                doc.Load(path)
                Dim styleNode As XmlNode

                ' Index 1 assumes the XML declaration comes first, then the stylesheet
                ' instruction.
                styleNode = doc.ChildNodes(1)

                ' Every /test/ in the instruction text becomes /edit/, so a reference ending
                ' /test/paper.xsl would end /edit/paper.xsl.
                styleNode.Value = styleNode.Value.Replace("/test/", "/edit/")
                ' 编辑页从题库添加试题、随机抽题时用试卷的科目
                doc.DocumentElement.SetAttribute("subjectId", WebExam.BLL.PaperSystem.getInstance(CLng(paperid)).subjectId)

                Response.Write(doc.OuterXml)
            Else
                ' Without edit=1 the file is sent byte for byte, with no parsing.
                Response.WriteFile(path)
            End If

        Else
            Response.Write(Resources.globalization.fileNotExists)

        End If
        ' Ends the response so no page markup follows the output.
        Response.End()


    End Sub

    ''' <summary>
    ''' True only when target's full path starts with baseFolder's full path plus a separator; an
    ''' empty or null baseFolder stands for the current directory.
    ''' </summary>
    Private Shared Function isInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
        ' The trailing separator keeps a sibling such as C:\papers2 from matching the root
        ' C:\papers.
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            root &= System.IO.Path.DirectorySeparatorChar
        End If
        Return System.IO.Path.GetFullPath(target).StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
