Imports System.Xml

Namespace TestPaperSystem.FloatObj

    Public Class FullScoreNode

        Private pElementNode As XmlNode

        ''' <summary>
        ''' Score kept as the element's raw text and never parsed; only code in this assembly may
        ''' change it.
        ''' </summary>
        Public Property fullScore() As String
            Get
                Return pElementNode.InnerText
            End Get
            Friend Set(ByVal value As String)
                pElementNode.InnerText = value
            End Set
        End Property


        ''' <summary>
        ''' 总分节点
        ''' </summary>
        Public Sub New(ByVal scoreNode As XmlElement)
            ' Holds the given element itself, so reads and writes act on the live document.
            pElementNode = scoreNode
        End Sub

    End Class

End Namespace
