Imports System.Xml
Namespace TestPaperSystem
''' <summary> 
''' 上交试题类型 
''' </summary> 
Public Class UploadTest
    Inherits Test
    Friend Sub New(ByVal testNode As XmlNode)
        MyBase.New(testNode)
    End Sub

    ''' <summary>
    ''' 文本节点
    ''' </summary>
    ''' <value>Function</value>
    ''' <returns>Text</returns>
    Public Function textNode() As Text
        Dim pNode As XmlNode = testNode.SelectSingleNode("text")
        ' A node without a text child gives Nothing rather than creating one, unlike
        ' Theme.getText.
        If pNode Is Nothing Then
            Return Nothing
        Else
            Return Text.loadFromNode(pNode)
        End If
    End Function
    Public Shared Function creatNew(ByVal theme As Theme, ByVal score As Single) As UploadTest
        Return New UploadTest(creatNewNode(theme, score))
    End Function
    Friend Shared Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
        Dim testNode As XmlNode = Test.creatTest(theme, score)
        Dim mainTest As New Text(testNode.OwnerDocument, Nothing, False)
        testNode.AppendChild(mainTest.outXmlNode)
        Return testNode
    End Function
End Class
End Namespace
