Imports System.Xml
Namespace TestPaperSystem

    ''' <summary>
    ''' 选择题列表管理类
    ''' </summary>
    Public Class ChoiceList
        ''' <summary>
        ''' Keys are handed out by position, so a list holds at most 26 choices; a 27th add indexes
        ''' past this array and throws.
        ''' </summary>
        Private p_choiceKeyArry() As String = {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"}
        ''' <summary>
        ''' Choice elements in document order; after each add or remove this is replaced by a fresh
        ''' query of the parent's direct choice children.
        ''' </summary>
        Private p_choiceNodeList As XmlNodeList
        Private p_xmlDoc As XmlDocument
        Private p_ChoiceParent As XmlNode
        Private p_attr_key As String = "key"

        Public Property count() As Integer
            Get
                Return p_choiceNodeList.Count
            End Get
            Set(ByVal value As Integer)
                ' Shrinking stops at two choices, so setting 1 on a four-choice list leaves two;
                ' growing adds empty choices until the count is reached.
                While p_choiceNodeList.Count > 2 AndAlso p_choiceNodeList.Count > value
                    Me.removeChoice()
                End While

                While p_choiceNodeList.Count < value
                    Me.addChoice("")
                End While

            End Set
        End Property

        Public Property choices() As String()
            Get
                Dim strAry(Me.count - 1) As String
                For i As Integer = 0 To Me.count - 1
                    strAry(i) = Me.choiceOf(i)
                Next

                Return strAry
            End Get
            Set(ByVal value As String())
                ' The count cannot fall below two, so a one-item array on a four-choice list keeps
                ' two choices: index 0 gets the item and index 1 is set to empty.
                Me.count = value.Length

                For i As Integer = 0 To Me.count - 1
                    Me.choiceOf(i) = If(i < value.Length, value(i), "")
                Next
            End Set
        End Property

        Default Public Property choiceOf(ByVal index As Integer) As String
            Get
                Dim count As Integer = p_choiceNodeList.Count
                ' An out-of-range index returns Nothing on read and is ignored on write.
                If index >= 0 AndAlso count > index Then
                    Return p_choiceNodeList(index).InnerText
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
                Dim count As Integer = p_choiceNodeList.Count
                If index >= 0 AndAlso count > index Then
                    p_choiceNodeList(index).InnerText = value
                End If

            End Set
        End Property

        Public Function keyOf(ByVal index As Integer) As String
            Dim count As Integer = p_choiceNodeList.Count
            If index >= 0 AndAlso count > index Then
                ' Assumes each listed node is an element; a choice without the key attribute
                ' returns an empty string.
                Return CType(p_choiceNodeList(index), XmlElement).GetAttribute(Me.p_attr_key)
            End If
            Return Nothing
        End Function

        Public Sub removeChoice()
            If p_choiceNodeList.Count > 2 Then
                ' Always removes the last choice, so the keys of the remaining choices stay the
                ' same.
                p_ChoiceParent.RemoveChild(p_choiceNodeList(p_choiceNodeList.Count - 1))
                p_choiceNodeList = Me.p_ChoiceParent.SelectNodes("choice")
            End If
        End Sub

        Private Sub addChoice(ByVal choiceText As String)
            Dim newNode As XmlElement = p_xmlDoc.CreateElement("choice")
            ' The key is picked by the current count, not by the keys already in use: with four
            ' choices the new one gets e.
            Dim key As String = Me.p_choiceKeyArry(p_choiceNodeList.Count)
            newNode.SetAttribute(p_attr_key, key)
            newNode.InnerText = choiceText
            p_ChoiceParent.AppendChild(newNode)
            p_choiceNodeList = Me.p_ChoiceParent.SelectNodes("choice")
        End Sub

        Friend Sub New(ByVal choiceNodeList As XmlNodeList)
            p_choiceNodeList = choiceNodeList
            ' The list must hold at least one node, because the parent and the document are taken
            ' from its first entry; an empty list fails here.
            p_ChoiceParent = p_choiceNodeList(0).ParentNode
            p_xmlDoc = p_ChoiceParent.OwnerDocument
        End Sub
    End Class

End Namespace
