' Lists the "theme" children of one parent element and adds new themes to it. The child list is
' taken once in the constructor, while appendTheme works on the parent directly. It creates a
' numbered theme element, sets its class and explanation and, for read tests, adds a leading text
' child.
Imports System.Xml
Namespace TestPaperSystem
''' <summary>
''' 主观题描述所属的子节点列表
''' </summary>
Public Class ThemeList
    Private pParentNode As XmlNode
    Private pThemeNodeList As XmlNodeList
    Public Function count() As Int32
        Return pThemeNodeList.Count
    End Function

    Public Function itemOf(ByVal index As Int32) As Theme
        Dim node As XmlNode = pThemeNodeList(index)
        If Not node Is Nothing Then
            Return New Theme(node)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 添加主观题
    ''' </summary>
    ''' <param name="themeClass">主观题类型</param>
    ''' <param name="themeDescription">主观题描述</param>
    ''' <remarks>只有主观题可以有子主观题，读题只能有一个，不可有子节点</remarks>
    Public Function appendTheme(ByVal themeClass As TestClassEnum, ByVal themeDescription As String) As Theme
        ' A read test may not sit under a theme that is itself a read test; that case returns
        ' Nothing and adds nothing.
        If themeClass = TestClassEnum.readTest Then
            Select Case pParentNode.Name
                Case "theme"
                    '比较是否已经有readTest的子主观题
                    Dim theme1 As New Theme(pParentNode)
                    If theme1.testClass = TestClassEnum.readTest Then
                        Return Nothing
                    End If
            End Select
        End If
        Dim newThemeNode As XmlNode = creatNewTheme()
        If Not newThemeNode Is Nothing Then
            pParentNode.AppendChild(newThemeNode)
            Dim newTheme As New Theme(newThemeNode)
            ' The class is set before any text is prepended, since setting the class clears all
            ' children.
            newTheme.testClass = themeClass
            newTheme.themeExplication = themeDescription
            If themeClass = TestClassEnum.readTest Then
                '读题，加上文本
                Dim newText As New Text(newThemeNode.OwnerDocument, Nothing, True)
                newThemeNode.PrependChild(newText.outXmlNode)
            End If
            Return newTheme
        Else
            Return Nothing
        End If
    End Function
    Private Function creatNewTheme() As XmlNode
        ' Only "theme" and "main" parents get a new element; any other parent makes appendTheme
        ' return Nothing.
        If pParentNode.Name = "theme" OrElse pParentNode.Name = "main" Then
            Dim xmlDoc As XmlDocument = pParentNode.OwnerDocument
            Dim newTheme As XmlNode = xmlDoc.CreateElement("theme")
            Dim max As Integer = 0
            ' The new id exceeds every theme id in the whole document: it is the largest plus 1.
            ' E.g. ids 1, 2, 5 give 6, and no themes give 1; every existing id must parse as an
            ' integer.
            Dim nodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(String.Format("//{0}", "theme"))
            For Each theme As XmlElement In nodeList
                Dim id As Integer = CType(theme.GetAttribute("id"), Integer)
                If id > max Then
                    max = id
                End If
            Next
            CType(newTheme, XmlElement).SetAttribute("id", max + 1)
            Return newTheme
        Else
            Return Nothing
        End If
    End Function
    Friend Sub New(ByVal parentNode As XmlNode)
        pParentNode = parentNode
        pThemeNodeList = pParentNode.SelectNodes("theme")
    End Sub
End Class
End Namespace
