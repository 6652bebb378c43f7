' KeyPaper holds one answer-key XML document together with the file path it is saved to. A paper
' comes either from getInstanc, which loads an existing file, or from creatNew, which builds an
' in-memory skeleton that reaches disk only on save. keys() hands out a Keys view on the
' document's root element. Every Key change made through it stays in this document until save
' writes it out.
Imports System.Xml
Namespace KeyPaperSystem
    Public Class KeyPaper
        Public Const defaultKeyFileName As String = "testpaper.k.xml"
        Private Const p_name_key = "key"
        Private p_XmlNode As XmlNode
        Private p_xmlDocument As XmlDocument
        Private pFullName As String
        Private pKeys As Keys
        Public Shared Function getInstanc(ByVal fileName As String) As KeyPaper
            ' Returns Nothing, rather than throwing, when the name is empty or no file exists
            ' there. A file that exists but is not well-formed XML still makes Load throw.
            If Len(fileName) > 0 Then
                If System.IO.File.Exists(fileName) Then
                    Return New KeyPaper(fileName)
                End If
            End If
            Return Nothing
        End Function
        Public Shared Function creatNew(ByVal filename As String) As KeyPaper
            Dim xmlDoc As New XmlDocument
            ' The skeleton is a keys root holding a ver element with the version text, plus an
            ' empty poweredBy element.
            Dim str As String = String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><{1}><{0}>{2}</{0}><poweredBy url=""http://www.paperkeys.example""></poweredBy></{1}>", _
                                              KeyPaperSystem.Keys.p_name_ver, KeyPaperSystem.Keys.p_name_keys, KeyPaperSystem.Keys.KEYS_VER)

            xmlDoc.LoadXml(str)
            Return New KeyPaper(filename, xmlDoc)
        End Function
        Private Sub New(ByVal fileName As String)
            pFullName = fileName
            p_xmlDocument = New XmlDocument()
            p_xmlDocument.Load(pFullName)
            p_XmlNode = p_xmlDocument.DocumentElement
        End Sub
        Private Sub New(ByVal fileName As String, ByVal xmlDoc As XmlDocument)
            pFullName = fileName
            p_xmlDocument = xmlDoc
            p_XmlNode = p_xmlDocument.DocumentElement
        End Sub
        Public Function keys() As Keys
            ' Built once and cached, so repeated calls return the same Keys object.
            If pKeys Is Nothing Then
                pKeys = New Keys(p_XmlNode)
            End If
            Return pKeys
        End Function
        Friend ReadOnly Property outXmlNode() As XmlNode
            Get
                Return p_XmlNode
            End Get
        End Property
        Public Sub save()
            save(pFullName)
        End Sub
        Friend Sub save(ByVal filePath As String)
            ' An empty path does nothing. A bare file name is written in the current directory. If
            ' the folder cannot be created, the exception reaches the caller like any other failure
            ' to write.
            If Len(filePath) > 0 Then
                Dim writer As XmlTextWriter
                Dim folder As String = System.IO.Path.GetDirectoryName(filePath)
                If Len(folder) > 0 AndAlso Not IO.Directory.Exists(folder) Then
                    IO.Directory.CreateDirectory(folder)
                End If
                ' FileMode.Create overwrites an existing file, and FileShare.None blocks other
                ' openers while writing.
                Dim fs As New System.IO.FileStream(filePath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
                Dim sw As System.IO.TextWriter = New System.IO.StreamWriter(fs, System.Text.Encoding.UTF8)
                Dim tw = System.IO.TextWriter.Synchronized(sw)
                writer = New XmlTextWriter(tw)
                Try
                    p_xmlDocument.WriteContentTo(writer)
                    writer.Flush()
                Finally
                    writer.Close()
                End Try
                ' Reached only after a successful write; later calls to save() go to this path.
                pFullName = filePath
            End If
        End Sub
        Friend Function saveTemp() As String
            ' Uses a fixed name under temp in the current directory, so each call overwrites the
            ' last temp copy. Because save records the path, a later save() writes here too.
            Dim folder As String = IO.Directory.GetCurrentDirectory() & "\temp\"
            If Not IO.Directory.Exists(folder) Then
                IO.Directory.CreateDirectory(folder)
            End If
            Dim fileName As String = folder & "tempPaper.k.xml"
            Me.save(fileName)
            Return fileName
        End Function
        Friend ReadOnly Property fileName() As String
            Get
                Return pFullName
            End Get
        End Property
    End Class
End Namespace
