Imports BelvoTia.TestPaperSystem.FloatObj

Namespace TestPaperSystem
Public Class Text

#Region "常数"
    Friend Const p_name_text As String = "text"
    Friend Const p_attr_id As String = "id"
#End Region

    Private Const p_attr_plain As String = "plain"
    ''' <summary>
    ''' Cached copy of the element's inner text, kept in step by the text setter.
    ''' </summary>
    Private pTextValue As String
    Private pTextNode As System.Xml.XmlElement
    ''' <summary>
    ''' pId and pPlain stay without a value when the element lacks the matching attribute.
    ''' </summary>
    Private pId As System.Nullable(Of Long)
    Private pPlain As System.Nullable(Of Boolean)
    Private Sub New(ByVal textNode As System.Xml.XmlElement)
        init(textNode)
    End Sub

    ''' <summary>
    ''' Shared by both constructors. An id attribute that is not a whole number makes CLng throw,
    ''' and a plain attribute counts as true only when it is exactly "1".
    ''' </summary>
    Private Sub init(ByVal textNode As System.Xml.XmlElement)
        pTextNode = textNode
        pTextValue = pTextNode.InnerText

        If pTextNode.HasAttribute(p_attr_id) Then
            pId = CLng(pTextNode.GetAttribute(p_attr_id))
        End If
        If pTextNode.HasAttribute(p_attr_plain) Then
            pPlain = (pTextNode.GetAttribute(p_attr_plain) = "1")
        End If
    End Sub


    Public Property id() As System.Nullable(Of Long)
        Get
            Return pId
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            ' Assigning an empty Nullable clears the field but leaves any existing attribute on
            ' the element, so a later load reads the old value back.
            pId = value
            If pTextNode IsNot Nothing Then
                If value.HasValue Then
                    pTextNode.SetAttribute(p_attr_id, value.Value)
                End If
            End If
        End Set
    End Property
    Public Property isPlainText() As System.Nullable(Of Boolean)
        Get
            Return pPlain
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            pPlain = value
            If pTextNode IsNot Nothing Then
                If value.HasValue Then
                    If value.Value Then
                        pTextNode.SetAttribute(p_attr_plain, "1")
                    Else
                        pTextNode.SetAttribute(p_attr_plain, "0")
                    End If
                End If
            End If
        End Set
    End Property
    Public Property text() As String
        Get
            Return pTextValue
        End Get
        Set(ByVal value As String)
            pTextValue = value
            If pTextNode IsNot Nothing Then
                pTextNode.InnerText = value
            End If
        End Set
    End Property

    Friend ReadOnly Property outXmlNode() As System.Xml.XmlNode
        Get
            Return pTextNode
        End Get
    End Property

    Public Shared Function loadFromNode(ByVal textNode As System.Xml.XmlElement) As Text
        If textNode.Name = p_name_text Then
            Return New Text(textNode)
        Else
            Throw New ApplicationException("Exception Occured")
        End If
    End Function

    ''' <summary>
    ''' Finds the largest number among the siblings' idName attributes, after skipping startIndex
    ''' characters, and returns one more as a string. For example, "3" and "7" give "8"; "q3" and
    ''' "q7" with startIndex 1 give "8"; and no ids give "1". A non-numeric remainder makes CInt
    ''' throw.
    ''' </summary>
    Friend Shared Function getNewId(ByVal brotherNodes As System.Xml.XmlNodeList, ByVal idName As String, Optional ByVal startIndex As Integer = 0) As String
        Dim nextI As Integer = 0
        For Each node As System.Xml.XmlElement In brotherNodes
            If node.HasAttribute(idName) Then
                Dim existsId As Integer = CInt(node.GetAttribute(idName).Substring(startIndex))
                If existsId > nextI Then nextI = existsId
            End If
        Next
        Return (nextI + 1)
    End Function

    Friend Sub New(ByVal xmlDoc As System.Xml.XmlDocument, Optional ByVal text As String = Nothing, Optional ByVal withId As Boolean = False)
        Dim textNode As System.Xml.XmlElement = xmlDoc.CreateElement(p_name_text)
        ' An empty or missing text is replaced with the insertText resource string.
        If String.IsNullOrEmpty(text) Then
            text = My.Resources.insertText
        End If
        textNode.InnerText = text
        If withId Then
            ' Collects every text element already in the document. The new element is not attached
            ' yet, so it is not among them.
            Dim brotherNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes(String.Format("//{0}", p_name_text))

            textNode.SetAttribute(p_attr_id, getNewId(brotherNodes, p_attr_id))
        End If

        init(textNode)
    End Sub
End Class
End Namespace
