Namespace TestPaperSystem.FloatObj
Public Class Textarea
    Inherits Float

    ''' <summary>
    ''' Creates a float element of type t whose id also serves as its group name, so each text area
    ''' forms a group of its own, sized by width and height.
    ''' </summary>
    Friend Sub New(ByVal xmlDoc As System.Xml.XmlDocument, ByVal id As String, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        Me.id = id
        MyBase.group = id
        Me.left = left
        MyBase.top = top
        MyBase.width = width
        MyBase.height = height

        Me.floatType = Float.floatTypeEnum.t
    End Sub
    Friend Sub New(ByVal test_Node As System.Xml.XmlElement)
        MyBase.New(test_Node)
    End Sub

End Class
End Namespace
