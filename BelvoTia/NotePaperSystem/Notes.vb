Imports System.Xml
Imports System.Xml.Xsl

Namespace NotePaperSystem

    ''' <summary>
    ''' 便签列表对象
    ''' </summary>
    Public Class Notes
        Friend Const p_name_notes As String = "notes"

        Friend Const NOTES_VER As String = "1.0"
        Friend Const p_name_ver As String = "ver"


        ''' <summary>
        ''' Parent element whose direct children are the notes and the ver element; every search
        ''' below is relative to it, so only direct children match.
        ''' </summary>
        Private p_notesNode As XmlNode


        ''' <summary>
        ''' 返回批注总数
        ''' </summary>
        Public Function count() As Integer
            ' Relative path holding just the note element name, so notes nested deeper in the tree
            ' are not counted.
            Dim nodePath As String = String.Format("{0}", Note.p_node_name)
            Return p_notesNode.SelectNodes(nodePath).Count
        End Function

        ''' <summary>
        ''' 批注XML规范的版本号
        ''' </summary>
        Public ReadOnly Property ver() As String
            Get
                Dim vernode As XmlNode = p_notesNode.SelectSingleNode(p_name_ver)
                If Not vernode Is Nothing Then
                    Return vernode.InnerText
                End If
                ' A missing ver child gives Nothing, not an empty string.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' 根据ID返回批注
        ''' </summary>
        Public Function getNoteById(ByVal noteId As String) As Note
            ' Produces an XPath of the form name[@idAttr='value'], comparing the id as a string;
            ' if ids repeat, the first matching child in document order wins.
            Dim nodePath As String = String.Format("{2}[@{0}='{1}']", Note.p_node_attr_id, noteId, Note.p_node_name)
            Dim noteNode As XmlNode = p_notesNode.SelectSingleNode(nodePath)
            If Not noteNode Is Nothing Then

                ' Each call wraps the node in a new Note, so two lookups return different objects
                ' over the same XML.
                Return New Note(noteNode)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' 根据位置返回批注
        ''' </summary>
        Public Function getNoteByIndex(ByVal index As Integer) As Note
            Dim nodePath As String = String.Format("{0}", Note.p_node_name)

            Dim parents As XmlNodeList = p_notesNode.SelectNodes(nodePath)

            ' An index at or beyond the note count returns Nothing; positions follow document
            ' order.
            If index < parents.Count Then
                Return New Note(parents.Item(index))
            End If
            Return Nothing
        End Function


        Friend Sub New(ByVal xmlDoc As XmlDocument)
            ' Builds a fresh notes element with its ver child; the element is created by xmlDoc
            ' but is not added to it here.
            p_notesNode = xmlDoc.CreateElement(p_name_notes)
            Dim verNode As XmlNode = xmlDoc.CreateElement(p_name_ver)
            verNode.InnerText = NOTES_VER
            p_notesNode.AppendChild(verNode)
        End Sub

        Friend Sub New(ByVal parentNoteNode As XmlNode)
            ' Wraps an existing element without checking its name or version; NotePaper passes the
            ' document root.
            p_notesNode = parentNoteNode
        End Sub

        ''' <summary>
        ''' 移除便签
        ''' </summary>
        Public Function removeChild(ByVal Note As Note) As Boolean
            If Note Is Nothing Then Return False
            ' Removes the note's node from whatever parent it has, which need not be this list's
            ' element.
            Dim pNode As XmlNode = Note.outXmlNode
            If Not pNode Is Nothing Then
                pNode.ParentNode.RemoveChild(pNode)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' 移除便签
        ''' </summary>
        Public Function removeChild(ByVal noteId As String) As Boolean
            ' Same lookup as getNoteById, so only a direct child with exactly that id is removed,
            ' and only the first of any duplicates.
            Dim nodePath As String = String.Format("{2}[@{0}='{1}']", Note.p_node_attr_id, noteId, Note.p_node_name)
            Dim pNode As XmlNode = p_notesNode.SelectSingleNode(nodePath)
            If Not pNode Is Nothing Then
                pNode.ParentNode.RemoveChild(pNode)
                Return True
            End If
            Return False
        End Function


        ''' <summary>
        ''' 返回批注集合节点
        ''' </summary>
        Friend Function outXmlNode() As XmlNode
            Return p_notesNode
        End Function

        ''' <summary>
        ''' 增加或更新便签
        ''' </summary>
        Public Function appendNote(ByVal id As String, ByVal text As String) As Note
            ' Works as insert-or-update: for an existing id the node and its position are kept and
            ' only the text changes.
            Dim existNote As Note = getNoteById(id)
            If existNote Is Nothing Then
                ' A new note is created in the same document as this list so it can be appended
                ' here; its id is set before appending.
                Dim newNote As New Note(p_notesNode.OwnerDocument, text)
                newNote.id = id
                p_notesNode.AppendChild(newNote.outXmlNode)
                Return newNote
            End If
            existNote.noteValue = text
            Return existNote
        End Function

    End Class

End Namespace
