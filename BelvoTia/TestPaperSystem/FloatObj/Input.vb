' Text-input float stored as a "float" element of type i. Its index attribute records its 0-based
' position within its group. Floats.appendInput builds new ones, and getFloatById wraps stored
' elements with the second constructor.
Imports System.Xml
Namespace TestPaperSystem.FloatObj
Public Class Input
    Inherits Float
    Friend Const NODE_ATTR_INDEX As String = "index"
    Friend Sub New(ByVal xmlDoc As XmlDocument, ByVal groupName As String, ByVal left As Int32, ByVal top As Int32, ByVal width As Int32, ByVal index As Int32)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        Me.left = left
        Me.top = top
        Me.group = groupName
        ' The id uses the stored group; e.g. group g and index 2 give "g_2".
        Me.id = group & "_" & index
        Me.index = index
        Me.floatType = floatTypeEnum.i
    End Sub
    Friend Sub New(ByVal test_Node As XmlElement)
        MyBase.New(test_Node)
    End Sub
    ''' <summary>
    ''' 节点值
    ''' </summary>
    Public Property index() As String
        Get
            Return pElementNode.GetAttribute(NODE_ATTR_INDEX)
        End Get
        Friend Set(ByVal value As String)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_INDEX, value)
            End If
        End Set
    End Property


End Class
End Namespace
