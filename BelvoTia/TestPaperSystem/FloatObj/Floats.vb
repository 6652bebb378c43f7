' Manages the "floats" container element of a paper. It creates floats of each kind with generated
' ids, lays them out and appends them, finds them by id or group with XPath over direct children,
' copies checkbox and radio groups, and removes groups. Lookups return fresh wrapper objects over
' the stored elements, so the container element is the only state. The element made by the first
' constructor is not attached to any parent here, and outXmlNode exposes it to the caller.
Imports System.Xml
Imports BelvoTia.KeyPaperSystem
Namespace TestPaperSystem.FloatObj
Public Class Floats
    Friend Const NODE_NAME As String = "floats"
    Private p_floatsNode As XmlElement
    Friend Sub New(ByVal xmlDoc As XmlDocument)
        p_floatsNode = xmlDoc.CreateElement(NODE_NAME)
    End Sub
    Friend Sub New(ByVal floatsNode As XmlElement)
        p_floatsNode = floatsNode
    End Sub
    ''' <summary>
    ''' The element is wrapped in the class matching its type letter. An id that is not found, or a
    ''' type letter outside these six, gives Nothing.
    ''' </summary>
    Public Function getFloatById(ByVal id As String) As Float
        Dim floatNode As XmlNode = findFloat(id)
        If floatNode Is Nothing Then Return Nothing

        Dim floatType As String = CType(floatNode, XmlElement).GetAttribute(Float.NODE_ATTR_TYPE)
        If floatType = Float.floatTypeEnum.t.ToString Then
            Return New Textarea(CType(floatNode, XmlElement))
        ElseIf floatType = Float.floatTypeEnum.r.ToString Then
            Return New Radio(CType(floatNode, XmlElement))
        ElseIf floatType = Float.floatTypeEnum.m.ToString Then
            Return New Media(CType(floatNode, XmlElement))
        ElseIf floatType = Float.floatTypeEnum.i.ToString Then
            Return New Input(CType(floatNode, XmlElement))
        ElseIf floatType = Float.floatTypeEnum.d.ToString Then
            Return New Drop(CType(floatNode, XmlElement))
        ElseIf floatType = Float.floatTypeEnum.c.ToString Then
            Return New Check(CType(floatNode, XmlElement))
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 复制组，由名字来决定
    ''' </summary>
    ''' <param name="groupName">组号</param>
    Public Sub copyCheckGroup(ByVal groupName As String)
        Dim FloatNodes As XmlNodeList = findFloatNodesByGroup(groupName)
        If FloatNodes.Count = 0 Then Exit Sub
        Dim groupId As String
        Dim s_float As String = Float.floatTypeEnum.c.ToString
        ' The new group name is "c", then "float", then the result of Text.getNewId over the group
        ' attributes of existing checkbox floats. Every copy is put under this one name.
        groupId = s_float & Float.NODE_NAME & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_GROUP, 1)
        Dim copy As Check
        For Each n_float As XmlNode In FloatNodes
            ' Each source element is cloned, so the original group stays in place. The copy is
            ' shifted 10 right and 30 down; e.g. left 50, top 100 becomes 60, 130.
            copy = New Check(CType(n_float.Clone, XmlElement))
            If Not copy Is Nothing Then
                copy.top += 30
                copy.left += 10
                copy.group = groupId
                ' The id is rebuilt from the new group and the copy's value, keeping the
                ' group_value form used by new checkboxes.
                copy.id = groupId & "_" & copy.value
            End If
            p_floatsNode.AppendChild(copy.outXmlNode)
        Next
    End Sub
    ''' <summary>
    ''' 复制组，由名字来决定
    ''' </summary>
    ''' <param name="groupName">组号</param>
    Public Sub copyRadioGroup(ByVal groupName As String)
        Dim FloatNodes As XmlNodeList = findFloatNodesByGroup(groupName)
        If FloatNodes.Count = 0 Then Exit Sub
        Dim groupId As String
        Dim s_float As String = Float.floatTypeEnum.r.ToString
        ' Same naming as copyCheckGroup, but counted over radio floats, giving the prefix
        ' "rfloat".
        groupId = s_float & Float.NODE_NAME & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_GROUP, 1)
        Dim copy As Radio
        For Each n_float As XmlNode In FloatNodes
            copy = New Radio(CType(n_float.Clone, XmlElement))
            If Not copy Is Nothing Then
                copy.top += 30
                copy.left += 10
                copy.group = groupId
                copy.id = groupId & "_" & copy.value
            End If
            p_floatsNode.AppendChild(copy.outXmlNode)
        Next
    End Sub
    ''' <summary>
    ''' Two XPath steps over direct float children are joined as a union. A float matches on its
    ''' group attribute, or on its id for floats keyed by id; the union yields each node once, in
    ''' document order.
    ''' </summary>
    Private Function findFloatNodesByGroup(ByVal group As String) As XmlNodeList
        Dim xPath As String = String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_GROUP, group)
        xPath &= String.Format("|{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_ID, group)
        Return p_floatsNode.SelectNodes(xPath)
    End Function
    Private Function findFloat(ByVal id As String) As XmlNode
        Dim xPath As String = String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_ID, id)
        Return p_floatsNode.SelectSingleNode(xPath)
    End Function
    Public Function appendCheck(ByVal RLT As radioListType, ByVal left As Integer, ByVal top As Integer, ByVal count As Integer) As Check
        Dim floatId As String
        Dim s_float As String = Float.floatTypeEnum.c.ToString
        ' The group name is "c" plus the result of Text.getNewId over the group attributes of
        ' existing checkbox floats; all count items share it.
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_GROUP, 1)
        Dim ind As Integer = 0
        Dim obj As Check = Nothing
        Dim lft As Integer
        Dim tp As Integer
        Dim newOrdinal() As String
        ' Items fill two columns: odd i at left, even i at left + 200, with row (i - 1) \ 2 and
        ' rows 35 apart. E.g. i = 3 lands at (left, top + 35) and i = 4 at (left + 200, top + 35).
        For i As Integer = 1 To count
            If i Mod 2 = 0 Then
                lft = left + 200
            Else
                lft = left
            End If
            tp = top + ((i - 1) \ 2) * 35
            ' Element 0 of the result becomes the item's value and element 1 its text.
            newOrdinal = Radio.getNewValueForGroup(RLT, ind + i)
            obj = New Check(p_floatsNode.OwnerDocument, floatId, newOrdinal(0), newOrdinal(1), lft, tp)
            p_floatsNode.AppendChild(obj.outXmlNode)
        Next
        ' Only the last item created is returned, or Nothing when count is below 1.
        Return obj
    End Function
    Public Function appenddrop(ByVal RLT As radioListType, ByVal left As Integer, ByVal top As Integer, ByVal count As Integer) As Drop
        Dim floatId As String
        Dim sbValue As New System.Text.StringBuilder
        Dim sbText As New System.Text.StringBuilder
        Dim vt() As String
        ' All options go into one drop element: values and texts are each joined with commas. E.g.
        ' values a, b, c give "a,b,c," and the trailing comma is cut off below.
        For i As Integer = 1 To count
            vt = Radio.getNewValueForGroup(RLT, i)
            sbValue.Append(vt(0)).Append(",")
            sbText.Append(vt(1)).Append(",")
        Next
        Dim s_float As String = Float.floatTypeEnum.d.ToString
        ' Unlike checkbox, radio and input names, the drop id is numbered over the id attribute of
        ' existing drop floats.
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_ID, 1)
        Dim fDrop As Drop = Nothing
        ' Cutting the last comma needs count of at least 1; with 0 the length passed is -1 and
        ' ToString throws.
        fDrop = New Drop(p_floatsNode.OwnerDocument, floatId, sbValue.ToString(0, sbValue.Length - 1), sbText.ToString(0, sbText.Length - 1), left, top)
        p_floatsNode.AppendChild(fDrop.outXmlNode)
        Return fDrop
    End Function
    Public Function appendMedia(ByVal url As String, ByVal left As Integer, ByVal top As Integer) As Media
        Dim floatId As String
        Dim s_float As String = Float.floatTypeEnum.m.ToString
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_ID, 1)
        Dim fMedia As Media = Nothing
        fMedia = New Media(p_floatsNode.OwnerDocument, url, floatId, left, top)
        p_floatsNode.AppendChild(fMedia.outXmlNode)
        Return fMedia
    End Function
    Public Function appendInput(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal count As Integer) As Input
        Dim floatId As String
        Dim s_float As String = Float.floatTypeEnum.i.ToString
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_GROUP, 1)
        Dim obj As Input = Nothing
        Dim lft As Integer
        Dim tp As Integer
        For i As Integer = 1 To count
            If i Mod 2 = 0 Then
                lft = left + 200
            Else
                lft = left
            End If
            ' Same two-column layout as appendCheck, but with rows 25 apart. Each input gets index
            ' i - 1, so indexes start at 0.
            tp = top + ((i - 1) \ 2) * 25
            obj = New Input(p_floatsNode.OwnerDocument, floatId, lft, tp, width, i - 1)
            p_floatsNode.AppendChild(obj.outXmlNode)
        Next
        Return obj
    End Function
    Public Function appendRadio(ByVal RLT As radioListType, ByVal left As Integer, ByVal top As Integer, ByVal count As Integer) As Radio
        Dim floatId As String
        Dim s_float As String = Float.floatTypeEnum.r.ToString
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_GROUP, 1)
        Dim ind As Integer = 0
        Dim obj As Radio = Nothing
        Dim lft As Integer
        Dim tp As Integer
        Dim newOrdinal() As String
        For i As Integer = 1 To count
            If i Mod 2 = 0 Then
                lft = left + 200
            Else
                lft = left
            End If
            ' Rows are 25 apart; e.g. i = 4 sits at (left + 200, top + 25).
            tp = top + ((i - 1) \ 2) * 25
            newOrdinal = Radio.getNewValueForGroup(RLT, ind + i)
            obj = New Radio(p_floatsNode.OwnerDocument, floatId, newOrdinal(0), newOrdinal(1), lft, tp)
            p_floatsNode.AppendChild(obj.outXmlNode)
        Next
        Return obj
    End Function
    Public Function appendTextarea(ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal heigth As Integer) As Textarea
        Dim floatId As String
        Dim s_float As String = Float.floatTypeEnum.t.ToString
        ' Textarea ids are numbered over the id attribute, and width and height pass straight to
        ' the Textarea constructor.
        floatId = s_float & Text.getNewId(p_floatsNode.SelectNodes(String.Format("{0}[@{1}='{2}']", Float.NODE_NAME, Float.NODE_ATTR_TYPE, s_float)), Float.NODE_ATTR_ID, 1)
        Dim fTextarea As Textarea = Nothing
        fTextarea = New Textarea(p_floatsNode.OwnerDocument, floatId, left, top, width, heigth)
        p_floatsNode.AppendChild(fTextarea.outXmlNode)
        Return fTextarea
    End Function
    Public Sub removeFloat(ByVal group As String, ByVal Keys As Keys)
        ' Removes every float whose group or id equals the name, then passes the same name to
        ' Keys.removeChild.
        For Each pNode As XmlNode In findFloatNodesByGroup(group)
            p_floatsNode.RemoveChild(pNode)
        Next
        Keys.removeChild(group)
    End Sub
    Friend ReadOnly Property outXmlNode() As XmlNode
        Get
            Return p_floatsNode
        End Get
    End Property
End Class
End Namespace
