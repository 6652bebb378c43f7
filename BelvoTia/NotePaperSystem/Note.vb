' Note wraps one note XML element, reading and writing its id attribute and its text directly on
' that element. The XmlDocument constructors create it detached, and the caller must append
' outXmlNode to place it in a document.
Imports System.Xml
Namespace NotePaperSystem
    Public Class Note
        Friend Const p_node_name = "note"
        Friend Const p_node_attr_id = "id"
        Private p_XmlNode As XmlNode
        Public Property id() As String
            Get
                Dim element As XmlElement = p_XmlNode
                ' Unlike Key.id there is no fallback to an enclosing element; an absent attribute
                ' yields GetAttribute's empty result.
                Return element.GetAttribute(p_node_attr_id)
            End Get
            Set(ByVal value As String)
                CType(p_XmlNode, XmlElement).SetAttribute(p_node_attr_id, value)
            End Set
        End Property
        Public Property noteValue() As String
            Get
                Return p_XmlNode.InnerText
            End Get
            Set(ByVal value As String)
                ' Setting InnerText replaces any child elements with a single text node.
                p_XmlNode.InnerText = value
            End Set
        End Property
        Public ReadOnly Property outXmlNode() As XmlNode
            Get
                Return p_XmlNode
            End Get
        End Property
        Public Sub New(ByVal xmlDoc As XmlDocument, ByVal text As String)
            Dim xn As XmlNode = xmlDoc.CreateElement(p_node_name)
            xn.InnerText = text
            p_XmlNode = xn
        End Sub
        Friend Sub New(ByVal xmlDoc As XmlDocument)
            Dim xn As XmlNode = xmlDoc.CreateElement(p_node_name)
            p_XmlNode = xn
        End Sub
        Friend Sub New(ByVal noteNode As XmlNode)
            p_XmlNode = noteNode
        End Sub
    End Class
End Namespace
