' Base wrapper for one positioned object on a test paper, stored as a "float" XML element. Every
' property reads or writes that element's attributes or inner text directly, so the element is the
' only state and changes appear in the owning document at once. Subclasses write the type
' attribute from floatTypeEnum, and Floats.getFloatById reads it back to choose which subclass
' wraps a found element. Setters do nothing when no element is held, while getters assume one.
Imports System.Xml
Namespace TestPaperSystem.FloatObj
Public Class Float
    Protected Friend Const NODE_NAME As String = "float"
    Protected Friend Const NODE_ATTR_ID As String = "id"
    Friend Const NODE_ATTR_GROUP As String = "group"
    Protected Const NODE_ATTR_LEFT As String = "left"
    Protected Const NODE_ATTR_TOP As String = "top"
    Protected Friend Const NODE_ATTR_TYPE As String = "type"
    Private Const NODE_ATTR_WIDTH As String = "width"
    Private Const NODE_ATTR_HEIGHT As String = "height"
    Protected pElementNode As XmlElement
    ''' <summary>
    ''' Member names, not numbers, are written to the type attribute and compared by getFloatById,
    ''' so renaming a member stops stored elements from being recognised.
    ''' </summary>
    Public Enum floatTypeEnum
        i = 0
        r = 1
        t = 2
        c = 3
        d = 4
        m = 5
    End Enum
    Protected Friend Sub New(ByVal elementNode As XmlElement)
        pElementNode = elementNode
    End Sub
    ''' <summary>
    ''' object id
    ''' </summary>
    Public Property id() As String
        Get
            Return pElementNode.GetAttribute(NODE_ATTR_ID)
        End Get
        Protected Friend Set(ByVal value As String)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_ID, value)
            End If
        End Set
    End Property
    Public Property group() As String
        Get
            Dim str As String
            ' Falls back to the id when there is no group attribute; e.g. a media float, created
            ' without a group, reports its id as its group.
            If pElementNode.HasAttribute(NODE_ATTR_GROUP) Then
                str = pElementNode.GetAttribute(NODE_ATTR_GROUP)
            Else
                str = pElementNode.GetAttribute(NODE_ATTR_ID)
            End If
            Return str
        End Get
        Friend Set(ByVal value As String)
            If Not pElementNode Is Nothing Then
                ' Any value containing an underscore is stored as "1", so a name in the
                ' group_value form of ids is never kept as a group.
                If value.IndexOf("_") <> -1 Then value = "1"
                pElementNode.SetAttribute(NODE_ATTR_GROUP, value)
            End If
        End Set
    End Property

    Public Property text() As String
        Get
            Return pElementNode.InnerText
        End Get
        Protected Friend Set(ByVal value As String)
            If Not pElementNode Is Nothing Then
                pElementNode.InnerText = value
            End If
        End Set
    End Property
    Public Property floatType() As Float.floatTypeEnum
        Get
            ' Parsing ignores case and throws when the type attribute is missing or is not a
            ' member name.
            Return [Enum].Parse(GetType(Float.floatTypeEnum), pElementNode.GetAttribute(NODE_ATTR_TYPE), True)
        End Get
        Protected Set(ByVal ft As Float.floatTypeEnum)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_TYPE, [Enum].GetName(GetType(floatTypeEnum), ft))
            End If
        End Set
    End Property
    Public Property left() As Integer
        Get
            ' The attribute must be present and numeric; CInt of the empty string that
            ' GetAttribute returns for a missing attribute throws.
            Return CInt(pElementNode.GetAttribute(NODE_ATTR_LEFT))
        End Get
        Set(ByVal ordinal As Integer)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_LEFT, ordinal)
            End If
        End Set
    End Property
    Public Property top() As Integer
        Get
            Return CInt(pElementNode.GetAttribute(NODE_ATTR_TOP))
        End Get
        Set(ByVal ordinal As Integer)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_TOP, ordinal)
            End If
        End Set
    End Property
    Public Property width() As Integer
        Get
            Return CType(pElementNode.GetAttribute(NODE_ATTR_WIDTH), Integer)
        End Get
        Set(ByVal value As Integer)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_WIDTH, value)
            End If
        End Set
    End Property
    Public Property height() As Integer
        Get
            Return CType(pElementNode.GetAttribute(NODE_ATTR_HEIGHT), Integer)
        End Get
        Set(ByVal value As Integer)
            If Not pElementNode Is Nothing Then
                pElementNode.SetAttribute(NODE_ATTR_HEIGHT, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the wrapped element so Floats can append it to its container.
    ''' </summary>
    Friend ReadOnly Property outXmlNode() As XmlNode
        Get
            Return pElementNode
        End Get
    End Property
End Class
End Namespace
