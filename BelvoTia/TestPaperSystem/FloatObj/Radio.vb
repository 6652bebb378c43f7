Namespace TestPaperSystem.FloatObj
Public Class Radio
    Inherits Float
    Friend Const NODE_ATTR_VALUE As String = "value"

    ''' <summary>
    ''' Builds a float element of type r whose id joins the group name and value with an underscore.
    ''' For example, group "q1" and value "b" give id "q1_b", so ids within a group differ only when
    ''' the values differ.
    ''' </summary>
    Friend Sub New(ByVal xmlDoc As System.Xml.XmlDocument, ByVal groupName As String, ByVal value As String, ByVal text As String, ByVal left As Integer, ByVal top As Integer)
        MyBase.New(xmlDoc.CreateElement(Float.NODE_NAME))
        MyBase.group = groupName

        MyBase.left = left
        MyBase.top = top

        Me.value = value
        MyBase.text = text

        Me.id = MyBase.group + "_" + value

        Me.floatType = Float.floatTypeEnum.r
    End Sub

    Friend Sub New(ByVal test_Node As System.Xml.XmlElement)
        MyBase.New(test_Node)
    End Sub


    ''' <summary>
    ''' Reads and writes the "value" attribute of the float element directly, with no cached copy.
    ''' The setter does nothing when there is no element.
    ''' </summary>
    Public Property value() As String
        Get
            Return Me.pElementNode.GetAttribute(NODE_ATTR_VALUE)
        End Get
        Friend Set(ByVal value As String)
            If Me.pElementNode IsNot Nothing Then
                Me.pElementNode.SetAttribute(NODE_ATTR_VALUE, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a two-item array for the number-th option of a style. Item 0 is a short code and
    ''' item 1 is a label of the kind getRLTForGroup recognises. Letters count from 1, so number 3
    ''' gives {"c","c"} for lower_alpha, {"C","C"} for upper_alpha and {"3","(3)"} for
    ''' bracket_number.
    ''' </summary>
    Public Shared Function getNewValueForGroup(ByVal RLT As radioListType, ByVal number As Integer) As String()
        Select Case RLT
            Case radioListType.bracket_lower_alpha
                Return New String() {Chr(96 + number), "(" & Chr(96 + number) & ")"}
            Case radioListType.bracket_number
                Return New String() {number, "(" & number & ")"}
            Case radioListType.bracket_upper_alpha
                Return New String() {Chr(96 + number), "(" & Chr(64 + number) & ")"}
            Case radioListType.lower_alpha
                Return New String() {Chr(96 + number), Chr(96 + number)}
            Case radioListType.number
                Return New String() {number, number}
            Case radioListType.upper_alpha
                Return New String() {Chr(64 + number), Chr(64 + number)}
            ' Two-choice styles treat number 1 as the first option and any other number, including
            ' 0 or 5, as the second.
            Case radioListType.china_tf
                If number = 1 Then
                    Return New String() {"z", "正确"}
                Else
                    Return New String() {"c", "错误"}
                End If
            Case radioListType.china_yn
                If number = 1 Then
                    Return New String() {"s", "是"}
                Else
                    Return New String() {"f", "否"}
                End If
            Case radioListType.english_tf
                If number = 1 Then
                    Return New String() {"t", "T"}
                Else
                    Return New String() {"f", "F"}
                End If
            Case radioListType.english_TrueFalse
                If number = 1 Then
                    Return New String() {"t", "True"}
                Else
                    Return New String() {"f", "False"}
                End If
            Case radioListType.english_YesNo
                If number = 1 Then
                    Return New String() {"y", "Yes"}
                Else
                    Return New String() {"n", "No"}
                End If
            Case radioListType.english_YN
                If number = 1 Then
                    Return New String() {"y", "Y"}
                Else
                    Return New String() {"n", "N"}
                End If
        End Select

    End Function

    ''' <summary>
    ''' Guesses a group's numbering style from one option label. The checks run in order and the
    ''' first hit wins, so the word labels are tried before the letter and digit patterns.
    ''' </summary>
    Friend Shared Function getRLTForGroup(ByVal text As String, ByVal nodes As System.Xml.XmlNodeList) As radioListType
        If text = "是" Then Return radioListType.china_yn
        If text = "否" Then Return radioListType.china_yn
        If text = "正确" Then Return radioListType.china_tf
        If text = "错误" Then Return radioListType.china_tf
        If text = "Y" Then Return radioListType.english_YN
        If text = "N" Then Return radioListType.english_YN
        If text = "Yes" Then Return radioListType.english_YesNo
        If text = "No" Then Return radioListType.english_YesNo
        If text = "T" Then Return radioListType.english_tf
        ' A lone "F" counts as english_tf only when the node list holds exactly two entries. With
        ' more options it falls through to the A-F pattern and yields upper_alpha, as for the
        ' sixth of six lettered choices.
        If text = "F" AndAlso nodes.Count = 2 Then Return radioListType.english_tf
        If text = "True" Then Return radioListType.english_TrueFalse
        If text = "False" Then Return radioListType.english_TrueFalse
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^[A-F]$") Then Return radioListType.upper_alpha
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^[a-f]$") Then Return radioListType.lower_alpha
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^\d+$") Then Return radioListType.number
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^\([A-F]\)$") Then Return radioListType.bracket_upper_alpha
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^\([a-f]\)$") Then Return radioListType.bracket_lower_alpha
        If System.Text.RegularExpressions.Regex.IsMatch(text, "^\(\d+\)$") Then Return radioListType.bracket_number
        ' Labels matching none of the patterns, such as "G" or "(x)", default to number.
        Return radioListType.number
    End Function

End Class
End Namespace
