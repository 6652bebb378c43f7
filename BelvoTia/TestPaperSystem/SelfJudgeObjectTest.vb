Imports System.Xml

Namespace TestPaperSystem

    Public MustInherit Class SelfJudgeObjectTest
        Inherits Test

        ''' <summary>
        ''' Direct object child found at construction; it is Nothing if the node has none, and
        ''' objectFile then throws.
        ''' </summary>
        Protected pObjectNode As XmlNode
        Friend Const pNodeName_Object As String = "object"
        Friend Const pNodeArr_Object_Uri As String = "src"

        Public ReadOnly Property textNode() As Text
            Get
                ' Same text lookup as the other test types, but this class's creatNewNode adds no
                ' text element, so a node built only by it returns Nothing.
                Dim node As XmlNode = Me.p_testNode.SelectSingleNode("text")
                If node Is Nothing Then
                    Return Nothing
                Else
                    Return Text.loadFromNode(node)
                End If
            End Get
        End Property

        Public Property objectFile() As String
            Get
                ' The object's file is kept in its src attribute; an absent attribute reads as an
                ' empty string.
                Return CType(Me.pObjectNode, XmlElement).GetAttribute(pNodeArr_Object_Uri)
            End Get
            Set(ByVal value As String)
                CType(Me.pObjectNode, XmlElement).SetAttribute(pNodeArr_Object_Uri, value)
            End Set
        End Property

        Protected Shared Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
            Dim testNode As XmlNode = Test.creatTest(theme, score)
            Dim paperDoc As XmlDocument = testNode.OwnerDocument
            Dim textObject As XmlElement
            ' Adds an empty object element, which the constructor then picks up as pObjectNode.
            textObject = paperDoc.CreateElement(pNodeName_Object)
            testNode.AppendChild(textObject)

            Return testNode
        End Function


        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
            pObjectNode = testNode.SelectSingleNode(Me.pNodeName_Object)
        End Sub

    End Class

End Namespace
