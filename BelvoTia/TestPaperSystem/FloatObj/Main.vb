Imports BelvoTia.TestPaperSystem

Namespace TestPaperSystem.FloatObj
Public Class Main

    Friend Const NODE_NAME As String = "main"
    Private p_mainNode As System.Xml.XmlElement

    ''' <summary>
    ''' Creates a detached "main" element. The caller must insert outXmlNode into the document
    ''' itself.
    ''' </summary>
    Friend Sub New(ByVal xmlDoc As System.Xml.XmlDocument)
        p_mainNode = xmlDoc.CreateElement(NODE_NAME)
    End Sub

    Private Sub New(ByVal mainNode As System.Xml.XmlElement)
        Me.p_mainNode = mainNode
    End Sub


    ''' <summary>
    ''' Wraps the existing element without copying it, so edits made through the wrapper change the
    ''' document. Any element not named "main" raises ApplicationException.
    ''' </summary>
    Shared Function loadFromNode(ByVal mainNode As System.Xml.XmlElement) As Main
        If mainNode.Name = NODE_NAME Then
            Return New Main(mainNode)
        Else
            Throw New ApplicationException("Exception Occured")
        End If
    End Function


    Public Function getText() As BelvoTia.TestPaperSystem.Text
        Dim textNode As System.Xml.XmlNode = Me.p_mainNode.SelectSingleNode(BelvoTia.TestPaperSystem.Text.p_name_text)
        If textNode Is Nothing Then
            Dim newText As BelvoTia.TestPaperSystem.Text = New BelvoTia.TestPaperSystem.Text(Me.p_mainNode.OwnerDocument)
            ' The new text element goes before a child named "main". When there is no such child,
            ' InsertBefore receives Nothing and appends the element as the last child.
            Me.p_mainNode.InsertBefore(newText.outXmlNode, Me.p_mainNode.SelectSingleNode(NODE_NAME))
            Return newText
        End If
        Return BelvoTia.TestPaperSystem.Text.loadFromNode(textNode)
    End Function


    Friend ReadOnly Property outXmlNode() As System.Xml.XmlNode
        Get
            Return p_mainNode
        End Get
    End Property

End Class
End Namespace
