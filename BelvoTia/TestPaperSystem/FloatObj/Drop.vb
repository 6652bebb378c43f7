' Drop-down float stored as a single "float" element of type d. Floats.appenddrop passes all
' options to the first constructor as comma-joined value and text lists, and the second
' constructor wraps an element already in the document.
Imports System.Xml
Namespace TestPaperSystem.FloatObj
Public Class Drop
    Inherits Float
    Friend Const NODE_ATTR_VALUE As String = "value"
    Friend Sub New(ByVal xmlDoc As XmlDocument, ByVal id As String, ByVal value As String, ByVal text As String, ByVal left As Int32, ByVal top As Int32)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        Me.id = id
        ' The group equals the id, so findFloatNodesByGroup finds the drop by either attribute.
        Me.group = id
        Me.left = left
        Me.top = top
        Me.text = text
        Me.value = value
        Me.floatType = floatTypeEnum.d
    End Sub
    Friend Sub New(ByVal test_Node As XmlElement)
        MyBase.New(test_Node)
    End Sub
    ''' <summary>
    ''' 节点值
    ''' </summary>
    Public Property value() As String
        Get
            Return pElementNode.GetAttribute(NODE_ATTR_VALUE)
        End Get
        Friend Set(ByVal ordinal As String)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_VALUE, ordinal)
            End If
        End Set
    End Property


End Class
End Namespace
