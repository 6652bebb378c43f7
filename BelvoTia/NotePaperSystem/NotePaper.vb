Imports System.Xml
Imports System.Xml.Xsl

Namespace NotePaperSystem


    ''' <summary>
    ''' 便签纸对象
    ''' </summary>
    Public Class NotePaper
        Public Const defaultNoteFileName As String = "testpaper.n.xml"
        Private Const p_name_note As String = "note"


        ''' <summary>
        ''' The document's root element; the Notes wrapper is built on it, so notes are its direct
        ''' children.
        ''' </summary>
        Private p_XmlNode As XmlNode
        Private p_xmlDocument As XmlDocument
        ''' <summary>
        ''' Path that save() with no argument writes to; set at construction and replaced by every
        ''' successful save(path), including the one saveTemp makes.
        ''' </summary>
        Private pFullName As String

        Private pNotes As Notes


        ''' <summary>
        ''' Opens an existing file, or returns Nothing when the name is empty or no file is there; a
        ''' file that is present but not well-formed XML makes XmlDocument.Load throw.
        ''' </summary>
        Public Shared Function getInstanc(ByVal fileName As String) As NotePaper

            If Len(fileName) > 0 AndAlso IO.File.Exists(fileName) Then
                Return New NotePaper(fileName)
            End If

            Return Nothing
        End Function

        Public Shared Function creatNew(ByVal filename As String) As NotePaper
            Dim xmlDoc As New XmlDocument()
            ' Builds an in-memory document whose root is the notes element, holding a ver child
            ' with the current NOTES_VER and a poweredBy element; nothing is written to filename
            ' until save() is called.
            xmlDoc.LoadXml(String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><{1}><{0}>{2}</{0}><poweredBy url=""http://www.exampaper.example""></poweredBy></{1}>", NotePaperSystem.Notes.p_name_ver, NotePaperSystem.Notes.p_name_notes, NotePaperSystem.Notes.NOTES_VER))

            Return New NotePaper(filename, xmlDoc)
        End Function

        Private Sub New(ByVal fileName As String)
            Me.pFullName = fileName
            p_xmlDocument = New XmlDocument()
            ' Loads the whole file at once; edits change only this in-memory copy until a save.
            p_xmlDocument.Load(Me.pFullName)

            p_XmlNode = p_xmlDocument.DocumentElement
        End Sub

        Private Sub New(ByVal fileName As String, ByVal xmlDoc As XmlDocument)
            Me.pFullName = fileName
            p_xmlDocument = xmlDoc

            p_XmlNode = p_xmlDocument.DocumentElement
        End Sub

        ''' <summary>
        ''' 返回所有便签
        ''' </summary>
        Public Function Notes() As Notes
            ' Created once and cached, so every call shares one Notes object over the root
            ' element.
            If pNotes Is Nothing Then
                pNotes = New Notes(p_XmlNode)
            End If
            Return pNotes
        End Function

        ''' <summary>
        ''' 返回批注集合节点
        ''' </summary>
        Friend ReadOnly Property outXmlNode() As XmlNode
            Get
                Return p_XmlNode
            End Get
        End Property

        Public Sub save()
            Me.save(pFullName)
        End Sub

        Friend Sub save(ByVal filePath As String)
            ' An empty path makes the call a silent no-op and leaves pFullName unchanged.
            If Len(filePath) > 0 Then
                Dim xtw As XmlTextWriter
                Dim directory As String = IO.Path.GetDirectoryName(filePath)
                ' GetDirectoryName gives an empty string for a bare file name, which is then
                ' written relative to the current directory.
                If Len(directory) > 0 AndAlso Not (IO.Directory.Exists(directory)) Then
                    IO.Directory.CreateDirectory(directory)
                End If

                ' FileMode.Create truncates any existing file, and FileShare.None blocks other
                ' opens while writing.
                Dim fs As New IO.FileStream(filePath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                Dim sw As New IO.StreamWriter(fs, System.Text.Encoding.UTF8)
                Dim tw As IO.TextWriter = IO.TextWriter.Synchronized(sw)

                xtw = New XmlTextWriter(tw)

                Try
                    ' WriteContentTo writes the document's children, including the XML
                    ' declaration, rather than the document node itself.
                    p_xmlDocument.WriteContentTo(xtw)

                    xtw.Flush()
                Finally
                    ' Closing the XmlTextWriter also closes the wrapped writers and the file
                    ' stream, even when writing throws.
                    xtw.Close()
                End Try

                ' Reached only after a successful write, so a failed save keeps the previous path.
                Me.pFullName = filePath
            End If
        End Sub

        Friend Function saveTemp() As String
            ' Folder under the process's current directory, not beside the paper's own file.
            Dim tempDir As String = IO.Directory.GetCurrentDirectory() & "\temp\"
            If Not (IO.Directory.Exists(tempDir)) Then
                IO.Directory.CreateDirectory(tempDir)
            End If

            Dim tempFile As String = tempDir & "tempPaper.n.xml"
            ' Overwrites the same fixed file on each call and, through save(path), makes it the
            ' paper's path, so a later save() writes to the temp file.
            Me.save(tempFile)
            Return tempFile
        End Function

        ''' <summary>
        ''' 试卷文件名
        ''' </summary>
        Friend ReadOnly Property fileName() As String
            Get
                Return pFullName
            End Get
        End Property
    End Class

End Namespace
