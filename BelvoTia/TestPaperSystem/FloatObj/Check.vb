Imports System.Xml
Namespace TestPaperSystem.FloatObj
Public Class Check
    Inherits Float
    Friend Const NODE_ATTR_VALUE As String = "value"
    Friend Sub New(ByVal xmlDoc As XmlDocument, ByVal groupName As String, ByVal value As String, ByVal text As String, ByVal left As Int32, ByVal top As Int32)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        Me.left = left
        Me.top = top
        Me.text = text
        Me.group = groupName
        Me.value = value
        ' The id reuses the group as stored, so a group name holding an underscore appears as "1"
        ' here; e.g. group g and value A give "g_A".
        Me.id = group & "_" & value
        Me.floatType = floatTypeEnum.c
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
