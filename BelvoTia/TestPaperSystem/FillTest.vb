Imports System.Xml

Namespace TestPaperSystem

    Public Class FillTest
        Inherits Test

        Private Const p_name_keyCount As String = "keyCount"
        ''' <summary>
        ''' 获取或设置关键字数量
        ''' </summary>
        Public Property keyCount() As Integer
            Get
                ' Parses the keyCount child's text; a node without that child, or with non-numeric
                ' text, throws.
                Return CType(MyBase.testNode.SelectSingleNode(p_name_keyCount).InnerText, Integer)
            End Get
            Set(ByVal value As Integer)
                ' The integer is stored as text and is not checked against the number of autoFill
                ' elements.
                MyBase.testNode.SelectSingleNode(p_name_keyCount).InnerText = value
            End Set
        End Property

        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
        End Sub

        Public Function textNode() As Text

            Dim node As XmlNode = MyBase.testNode.SelectSingleNode("text")
            If node Is Nothing Then
                Return Nothing
            Else
                Return Text.loadFromNode(node)
            End If
        End Function

        ''' <summary>
        ''' Each call appends one more autoFill element after the existing children; duplicates are
        ''' kept and keyCount is left unchanged.
        ''' </summary>
        Public Sub addAuoFill(ByVal keyFill As String)
            Dim autoFillNode As XmlElement

            autoFillNode = MyBase.testNode.OwnerDocument.CreateElement("autoFill")
            autoFillNode.InnerText = keyFill

            MyBase.testNode.AppendChild(autoFillNode)
        End Sub

        Public Shared Function creatNew(ByVal theme As Theme, ByVal score As Single) As FillTest
            Return New FillTest(creatNewNode(theme, score))
        End Function

        Friend Shared Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
            ' Same base as the other test types, plus a keyCount element starting at 0 after the
            ' empty text element, so keyCount reads work on new nodes.
            Dim testNode As XmlNode = Test.creatTest(theme, score)
            Dim paperDoc As XmlDocument = testNode.OwnerDocument
            Dim newText As New Text(paperDoc, Nothing, False)
            testNode.AppendChild(newText.outXmlNode)

            Dim keyCount As XmlElement
            keyCount = paperDoc.CreateElement(p_name_keyCount)
            keyCount.InnerText = "0"
            testNode.AppendChild(keyCount)

            Return testNode
        End Function

    End Class

End Namespace
