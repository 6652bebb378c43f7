Imports System.Xml

Namespace TestPaperSystem

    Public Class JudgeTest
        Inherits Test

        ''' <summary>
        ''' Wraps an existing node as a judge test without checking its children.
        ''' </summary>
        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
        End Sub


        Public Function textNode() As Text

            ' Reads only a direct text child and returns Nothing when there is none.
            Dim node As XmlNode = MyBase.testNode.SelectSingleNode("text")
            If node Is Nothing Then
                Return Nothing
            Else
                Return Text.loadFromNode(node)
            End If
        End Function


        Public Shared Function creatNew(ByVal theme As Theme, ByVal score As Single) As JudgeTest
            Return New JudgeTest(creatNewNode(theme, score))
        End Function

        Friend Shared Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
            ' Builds the common test node through Test.creatTest and appends an empty Text element
            ' from the same document, which textNode later finds.
            Dim testNode As XmlNode = Test.creatTest(theme, score)
            Dim paperDoc As XmlDocument = testNode.OwnerDocument
            Dim newText As New Text(paperDoc, Nothing, False)
            testNode.AppendChild(newText.outXmlNode)
            Return testNode
        End Function


    End Class

End Namespace
