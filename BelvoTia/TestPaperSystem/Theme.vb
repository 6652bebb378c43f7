' Wraps one "theme" element of a test paper and reads its class, id, explanation and position from
' that element alone. Child lists are built fresh on each call: tests and ranTests wrap the same
' node, themes lists nested theme children, and getText returns the leading text child, creating
' it if absent. Changing the class wipes all children, so content has to be added after the class
' is set, as ThemeList.appendTheme does.
Imports System.Xml
Namespace TestPaperSystem
''' <summary>
''' 主观题类型
''' </summary>
Public Class Theme
    '节点
    Friend Const p_name_theme As String = "theme"
    Private Const p_attr_class As String = "class"
    Private Const p_attr_explication As String = "explication"
    Friend Const p_attr_id As String = "id"
    Private p_themeNode As XmlNode

    Public Function ranTests() As RanTestList
        Return New RanTestList(p_themeNode, False)
    End Function
    Public Function tests() As TestList
        Return New TestList(p_themeNode, False)
    End Function
    '总分，只计算子题分数
    Public Function totalScoreForChild() As Decimal
        Dim totalScore As Decimal = 0
        Dim tests As TestList = Me.tests()
        ' Sums the score of each test that TestList finds under this theme; with no tests the
        ' total is 0.
        For i As Integer = 0 To tests.count - 1
            Dim score As Decimal = tests.itemOf(i).score
            totalScore += score
        Next
        Return totalScore
    End Function
    Friend Sub New(ByVal theme_Node As XmlNode)
        p_themeNode = theme_Node
    End Sub
    ''' <value>测试类型</value>
    ''' <returns>测试类型</returns>
    Public Property testClass() As TestClassEnum
        Get
            Return CType(CType(p_themeNode, XmlElement).GetAttribute(p_attr_class), TestClassEnum)
        End Get
        Set(ByVal value As TestClassEnum)
            ' Enum values are written as their numbers through CStr and implicit conversion, so
            ' this comparison and the getter's CType both work on the same numeric text.
            If CType(p_themeNode, XmlElement).GetAttribute(p_attr_class) <> CStr(value) Then
                CType(p_themeNode, XmlElement).SetAttribute(p_attr_class, value)
                '如果类型不同，清空已有子节点
                For i As Integer = p_themeNode.ChildNodes.Count - 1 To 0 Step -1
                    p_themeNode.RemoveChild(p_themeNode.ChildNodes(i))
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property themeId() As Int32
        Get
            Return CType(p_themeNode, XmlElement).GetAttribute(p_attr_id)
        End Get
    End Property
    ''' <summary>
    ''' theme在同一个主观题类型中的顺序
    ''' </summary>
    Public ReadOnly Property serialNumber() As Integer
        Get
            ' Position counts every child of the parent, text and tests included, and starts at 1.
            ' A node not found among them gives 0.
            Dim parentNode As XmlNode = p_themeNode.ParentNode
            Dim i As Integer
            For i = 0 To parentNode.ChildNodes.Count - 1
                If parentNode.ChildNodes(i).Equals(p_themeNode) Then
                    Return i + 1
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Function themes() As ThemeList
        Return New ThemeList(p_themeNode)
    End Function
    ''' <summary>
    ''' 获取主观题描述
    ''' </summary>
    Public Function getText() As Text
        Dim pNode As XmlNode
        pNode = p_themeNode.SelectSingleNode("text")
        If pNode Is Nothing Then
            Dim newText As New Text(p_themeNode.OwnerDocument, Nothing, True)
            ' A missing text child is created and put first, so reading the text can change the
            ' document.
            p_themeNode.PrependChild(newText.outXmlNode)
            Return newText
        Else
            Return Text.loadFromNode(pNode)
        End If
    End Function
    Public Function getNextTheme() As Theme
        ' The next sibling is wrapped whatever its element name.
        Dim pNode As XmlNode = p_themeNode.NextSibling
        If pNode Is Nothing Then Return Nothing
        Return New Theme(pNode)
    End Function
    Friend ReadOnly Property themeNode() As XmlNode
        Get
            Return p_themeNode
        End Get
    End Property
    ''' <summary>
    '''取得该主观题类型的解释
    ''' </summary>
    Public Property themeExplication() As String
        Get
            Return CType(p_themeNode, XmlElement).GetAttribute(p_attr_explication)
        End Get
        Set(ByVal value As String)
            CType(p_themeNode, XmlElement).SetAttribute(p_attr_explication, value)
        End Set
    End Property
End Class
End Namespace
