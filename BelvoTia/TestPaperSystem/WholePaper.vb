Imports BelvoTia.TestPaperSystem.FloatObj
Imports BelvoTia.KeyPaperSystem

Namespace TestPaperSystem
Public Class WholePaper
    Inherits ePaper


    ''' <summary>
    ''' Returns Nothing instead of throwing when the name is empty or the file does not exist.
    ''' </summary>
    Public Shared Function getInstanc(ByVal filename As String) As WholePaper
        If Len(filename) > 0 AndAlso System.IO.File.Exists(filename) Then
            Return New WholePaper(filename)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes a skeleton paper over any existing file and then reopens it. The skeleton holds
    ''' version 2.0, the title resource, a placeholder author, a full score of 0 at left 300 top
    ''' 100, and a main element holding one text element.
    ''' </summary>
    Public Shared Function creatNew(ByVal filename As String) As WholePaper
        Dim dir As String = System.IO.Path.GetDirectoryName(filename)
        If Len(dir) > 0 AndAlso Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)

        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        doc.LoadXml(String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><?xml-stylesheet href=""/paperStyle/whole_1.0/standard/test/paper.xslt"" type=""text/xsl""?><{1}><{0}>2.0</{0}><poweredBy url=""http://www.paper-service.example""></poweredBy><{3}>{5}</{3}><{4}>author</{4}><{8} left=""300"" top=""100"">0</{8}><{2}><{6}>{7}</{6}></{2}></{1}>", p_name_ver, p_name_paper, p_name_main, p_name_title, p_name_author, My.Resources.paperTitle, "text", My.Resources.editPaperInHere, p_name_fullScore))
        doc.Save(filename)

        Return New WholePaper(filename)
    End Function
    Private Sub New(ByVal filename As String)
        MyBase.New(filename)
    End Sub

#Region "floatObj"
    Public Function main() As BelvoTia.TestPaperSystem.FloatObj.Main
        Return BelvoTia.TestPaperSystem.FloatObj.Main.loadFromNode(p_mainNode)
    End Function

    ''' <summary>
    ''' Returns a wrapper for the root's "floats" child, creating it on first use and placing it
    ''' directly after the main element.
    ''' </summary>
    Public Function Floats() As BelvoTia.TestPaperSystem.FloatObj.Floats
        Dim Floats_Node As System.Xml.XmlElement = p_xmlDocument.DocumentElement.SelectSingleNode("floats")
        If Floats_Node Is Nothing Then
            Dim f As BelvoTia.TestPaperSystem.FloatObj.Floats = New BelvoTia.TestPaperSystem.FloatObj.Floats(p_mainNode.OwnerDocument)
            p_xmlDocument.DocumentElement.InsertAfter(f.outXmlNode, p_mainNode)
            Return f
        Else
            Return New BelvoTia.TestPaperSystem.FloatObj.Floats(Floats_Node)
        End If
    End Function
#End Region

#Region "分离与合并"
    Private Sub separate()

    End Sub

    Private Sub mix(ByVal keysXml As BelvoTia.KeyPaperSystem.KeyPaper)
        p_xmlDocument.AppendChild(keysXml.outXmlNode)
    End Sub
#End Region
    ''' <summary>
    ''' Rewrites local media paths in every text element, then writes the paper to its current file.
    ''' </summary>
    Public Sub processRichText()

        Dim textMark As String = String.Format("//{0}", BelvoTia.TestPaperSystem.Text.p_name_text)
        Dim nodes As System.Xml.XmlNodeList = p_xmlDocument.SelectNodes(textMark)
        processRichNode(nodes)

        save(Nothing)
    End Sub

    ''' <summary>
    ''' A node's own plain attribute decides. Without one, its parent's attribute decides, and with
    ''' neither the node counts as plain and is left untouched. Only "1" means plain, so plain="0"
    ''' on a node overrides plain="1" on its parent.
    ''' </summary>
    Private Sub processRichNode(ByVal nodes As System.Xml.XmlNodeList)
        For Each node As System.Xml.XmlElement In nodes
            Dim isPlainNode As Boolean = True
            If node.HasAttribute("plain") Then
                isPlainNode = node.GetAttribute("plain") = "1"
            Else
                Dim par As System.Xml.XmlElement = node.ParentNode
                If par.HasAttribute("plain") Then
                    isPlainNode = par.GetAttribute("plain") = "1"
                End If
            End If

            If Not isPlainNode Then
                Dim content As String = node.InnerText
                Dim newContent As String = Nothing

                'img
                newContent = getFormatRichText(content, "img", "src")
                'object
                newContent = getFormatRichText(newContent, "param", "value")
                'embed
                newContent = getFormatRichText(newContent, "embed", "src")
                'object
                newContent = getFormatRichText(newContent, "object", "src")


                node.InnerText = newContent
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies each local file named in tagAttr of tagName tags into an "other" folder beside the
    ''' paper and rewrites the path as "other\name". For example, &lt;img src='C:\p\a.png'/&gt;
    ''' becomes &lt;img src='other\a.png'/&gt;. Paths not found on disk stay unchanged.
    ''' </summary>
    Private Function getFormatRichText(ByVal content As String, ByVal tagName As String, ByVal tagAttr As String) As String
        Dim pos As Integer = 0
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
        'http://www.regexlib.com/REDetails.aspx?regexp_id=591&
        Dim regexStr As String = "(?i)(?<=<\s*{0}\s{1,}([^\s]{1,}\s{1,})*{1}=[""'](?<path>[,|\-|\s|\w|.|\\|/|:]+)['""](\s{1,}[^<>]{1,})*?\s*>)[\s\S]*?<\s*\/{0}\s*>|(?<=<\s*{0}\s{1,}([^\s]{1,}\s{1,})*{1}=['""](?<path>[,|\-|\s|\w|.|\\|/|:]+)['""](\s{1,}[^<>]{1,})*?\s*/\s*>)"
        ' Placeholders are filled with Replace rather than String.Format because the pattern also
        ' holds {1,} quantifiers, which Format would reject. Replace("{1}") leaves "{1,"
        ' untouched.
        regexStr = regexStr.Replace("{0}", tagName)
        regexStr = regexStr.Replace("{1}", tagAttr)
        ' Both alternatives, a tag with a closing tag and a self-closing tag, capture the
        ' attribute value in the path group. gr.Index and gr.Length therefore locate the path
        ' within content.
        Dim mch As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(content, regexStr)

        Dim imgFolderName As String = "other"
        Dim imgFolder As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Me.pFullName), imgFolderName)
        Dim i As Integer = 0
        If Not System.IO.Directory.Exists(imgFolder) Then System.IO.Directory.CreateDirectory(imgFolder)
        For i = 0 To mch.Count - 1
            Dim ma As System.Text.RegularExpressions.Match = mch(i)
            Dim gr As System.Text.RegularExpressions.Group = ma.Groups("path")

            Dim imgFi As System.IO.FileInfo = Nothing
            Dim imgFileName As String = gr.Value
            If imgFileName.StartsWith("file:") Then
                imgFileName = imgFileName.Substring(7)
                While imgFileName.StartsWith("/") OrElse imgFileName.StartsWith("\")
                    imgFileName = imgFileName.Substring(1)
                End While
            End If
            ' A path that FileInfo rejects leaves imgFi as Nothing, so the original text is kept
            ' and no copy is made.
            Try
                imgFi = New System.IO.FileInfo(imgFileName)
            Catch ex As Exception

            End Try

            If imgFi IsNot Nothing AndAlso imgFi.Exists Then
                Dim destFileName As String = System.IO.Path.Combine(imgFolder, imgFi.Name)
                ' Overwrites any file of the same name already in the folder.
                imgFi.CopyTo(destFileName, True)
            End If

            ' Appends the text between the previous path and this one, then the new or original
            ' path. pos then moves past the path, and the loop appends the tail afterwards.
            sb.Append(content.Substring(pos, gr.Index - pos))
            If imgFi IsNot Nothing AndAlso imgFi.Exists Then
                sb.Append(System.IO.Path.Combine(imgFolderName, imgFi.Name))
            Else
                sb.Append(gr.Value)
            End If

            If imgFi IsNot Nothing Then imgFi = Nothing
            pos = gr.Index + gr.Length
        Next
        sb.Append(content.Substring(pos))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Saves to the path the paper was last loaded from or saved to.
    ''' </summary>
    Public Overloads Function save(ByRef exMsg As String) As Boolean
        Return save(Me.pFullName, exMsg)
    End Function
    ''' <summary>
    ''' Runs calFullScore before writing. An empty path returns False with the inputDataNull
    ''' resource message, and directory or write failures return False with the exception's message.
    ''' </summary>
    Public Overloads Function save(ByVal filePath As String, ByRef exMsg As String) As Boolean
        calFullScore()
        If Len(filePath) > 0 Then
            Dim dir As String = System.IO.Path.GetDirectoryName(filePath)

            If Len(dir) > 0 AndAlso Not System.IO.Directory.Exists(dir) Then
                Try
                    System.IO.Directory.CreateDirectory(dir)
                Catch ex As Exception
                    exMsg = ex.Message
                    Return False
                End Try
            End If
            Try
                ' FileMode.Create truncates an existing file, and closing the XmlTextWriter also
                ' closes the writer and stream beneath it.
                Dim fs As System.IO.FileStream = New System.IO.FileStream(filePath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
                Dim sw As System.IO.TextWriter = System.IO.TextWriter.Synchronized(New System.IO.StreamWriter(fs, System.Text.Encoding.UTF8))
                Dim writer As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(sw)

                Try
                    p_xmlDocument.WriteContentTo(writer)
                    writer.Flush()
                Finally
                    writer.Close()
                End Try

            Catch ex As Exception
                exMsg = ex.Message
                Return False
            End Try
            If Me.pKeyPaper IsNot Nothing Then
                ' Derives the key file by dropping the last three characters and adding "k.xml",
                ' so "paper.xml" becomes "paper.k.xml". It is written only after the paper itself
                ' was written.
                Dim keyPath As String = filePath.Substring(0, filePath.Length - 3) & "k.xml"
                Me.pKeyPaper.save(keyPath)
            End If
            ' The path is remembered only on success, so later saves without a path use it.
            Me.pFullName = filePath
            Return True
        End If
        exMsg = My.Resources.inputDataNull
        Return False
    End Function

    ''' <summary>
    ''' Saves to temp\tempPaper.xml under the working directory. Because save remembers the path,
    ''' later save calls also go there.
    ''' </summary>
    Public Function saveTemp(ByRef exMsg As String) As Boolean
        Dim tempDir As String = System.IO.Directory.GetCurrentDirectory() & "\temp\"
        If Not System.IO.Directory.Exists(tempDir) Then System.IO.Directory.CreateDirectory(tempDir)
        Dim filePath As String = tempDir & "tempPaper.xml"
        Return Me.save(filePath, exMsg)
    End Function

    Public Function getTextById(ByVal textId As Integer) As BelvoTia.TestPaperSystem.Text
        ' Builds an XPath such as //text[@id='5'] and takes the first match anywhere in the
        ' document, returning Nothing when no text has that id.
        Dim textMark As String = String.Format("//{2}[@{0}='{1}']", BelvoTia.TestPaperSystem.Text.p_attr_id, textId, BelvoTia.TestPaperSystem.Text.p_name_text)
        Dim textNode As System.Xml.XmlElement = p_xmlDocument.DocumentElement.SelectSingleNode(textMark)
        If textNode IsNot Nothing Then
            Return BelvoTia.TestPaperSystem.Text.loadFromNode(textNode)
        End If
        Return Nothing
    End Function

End Class

End Namespace
