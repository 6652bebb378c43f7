' Media float stored as a "float" element of type m that carries a url attribute.
' Floats.appendMedia creates it, and getFloatById wraps stored ones.
Imports System.Xml
Namespace TestPaperSystem.FloatObj
Public Class Media
    Inherits Float
    Friend Const NODE_ATTR_URL As String = "url"
    Friend Sub New(ByVal xmlDoc As XmlDocument, ByVal url As String, ByVal id As String, ByVal left As Int32, ByVal top As Int32)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        ' No group is written, so the group property falls back to this id and
        ' findFloatNodesByGroup finds the float by id.
        Me.id = id
        Me.url = url
        Me.left = left
        Me.top = top
        Me.floatType = floatTypeEnum.m
    End Sub
    Friend Sub New(ByVal test_Node As XmlElement)
        MyBase.New(test_Node)
    End Sub
    ''' <summary>
    ''' url
    ''' </summary>
    Public Property url() As String
        Get
            Return pElementNode.GetAttribute(NODE_ATTR_URL)
        End Get
        Set(ByVal value As String)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_URL, value)
            End If
        End Set
    End Property
End Class
End Namespace
