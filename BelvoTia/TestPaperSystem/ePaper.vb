Imports System.Xml
Imports System.Xml.Xsl
Imports System.Text.RegularExpressions

Namespace TestPaperSystem


    Public Class ePaper
        ''' <summary>
        ''' Names of the elements that the properties below look for as direct children of the
        ''' document element.
        ''' </summary>
        Friend Const p_name_paper As String = "paper"

        Friend Const p_name_ver As String = "ver"
        Friend Const p_name_title As String = "title"
        Friend Const p_name_fullScore As String = "fullScore"
        Friend Const p_name_author As String = "author"
        Friend Const p_name_main As String = "main"

        ''' <summary>
        ''' p_author, p_title and p_ver cache text read from the XML; Nothing means it has not been
        ''' read yet or the element was missing.
        ''' </summary>
        Friend p_author As String
        Public Const defaultPaperFileName As String = "testpaper.xml"
        ''' <summary>
        ''' Path given to the constructor; getKeys derives the answer file's name from it.
        ''' </summary>
        Friend pFullName As String
        ''' <summary>
        ''' Found once in the constructor; calFullScore runs its random-test query from this node.
        ''' </summary>
        Friend p_mainNode As XmlNode
        Friend p_title As String
        Friend p_xmlDocument As XmlDocument
        Friend p_ver As String
        ''' <summary>
        ''' Loaded on the first getKeys call and reused after that.
        ''' </summary>
        Friend pKeyPaper As BelvoTia.KeyPaperSystem.KeyPaper

        ''' <summary>
        ''' 标准版本
        ''' </summary>
        Public ReadOnly Property ver() As String
            Get
                ' The cache is filled only when the element exists, so a paper without ver repeats
                ' the lookup on every read.
                If p_ver Is Nothing Then
                    Dim vernode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_ver)
                    If Not vernode Is Nothing Then
                        p_ver = vernode.InnerText
                    End If
                End If
                Return p_ver
            End Get
        End Property

        ''' <summary>
        ''' 试卷标题
        ''' </summary>
        Public Property title() As String
            Get
                ' Lazy read, like ver: the cached value wins over later edits made straight to the
                ' XML.
                If p_title Is Nothing Then
                    Dim titleNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_title)
                    If Not titleNode Is Nothing Then
                        p_title = titleNode.InnerText
                    End If
                End If
                Return p_title
            End Get
            Set(ByVal value As String)
                ' Empty or Nothing values are ignored (Len of Nothing is 0), and a missing title
                ' element is never created, so the cache changes only when the XML changes with
                ' it.
                If Len(value) > 0 Then
                    Dim titleNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_title)
                    If Not titleNode Is Nothing Then
                        p_title = value
                        titleNode.InnerText = p_title
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' 试卷作者
        ''' </summary>
        Public Property author() As String
            Get
                If p_author Is Nothing Then
                    Dim authorNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_author)
                    If Not authorNode Is Nothing Then
                        p_author = authorNode.InnerText
                    End If
                End If
                Return p_author
            End Get
            Set(ByVal value As String)
                ' Same rule as title: author is only rewritten when the value is non-empty and the
                ' element already exists.
                If Len(value) > 0 Then
                    Dim authorNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_author)
                    If Not authorNode Is Nothing Then
                        p_author = value
                        authorNode.InnerText = p_author
                    End If
                End If
            End Set
        End Property


        ''' <summary>
        ''' 返回总分
        ''' </summary>
        Public Function fullScoreNode() As FloatObj.FullScoreNode
            ' The element is created on first use and placed right after author; if there is no
            ' author, InsertAfter with a Nothing reference puts it first among the root's
            ' children.
            Dim scoreNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_fullScore)
            If scoreNode Is Nothing Then
                scoreNode = p_xmlDocument.CreateElement(ePaper.p_name_fullScore)
                Dim authorNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_author)
                p_xmlDocument.DocumentElement.InsertAfter(scoreNode, authorNode)

            End If
            Return New FloatObj.FullScoreNode(scoreNode)

        End Function

        ''' <summary>
        ''' 试卷文件名
        ''' </summary>
        Public ReadOnly Property fileName() As String
            Get
                Return pFullName
            End Get
        End Property

        Public Function getRootNode() As XmlNode
            Return p_xmlDocument.DocumentElement
        End Function


        ''' <summary>
        ''' Sums every key's score from the answer file, then the score attribute of each random
        ''' test, and writes the total into fullScore as text; e.g. keys worth 2 and 3 plus one
        ''' random test worth 5 give "10".
        ''' </summary>
        Protected Function calFullScore() As Decimal

            Dim fullScoreKeys As Decimal = 0
            Dim Keys As BelvoTia.KeyPaperSystem.Keys
            Keys = Me.getKeys()

            ' If getKeys gives no keys, the sum starts from the random tests alone.
            If Not Keys Is Nothing Then

                Dim count As Integer = Keys.count
                For i As Integer = 0 To count - 1
                    fullScoreKeys += Keys.getKeyByIndex(i).score
                Next

            End If


            '计算全参随机试题分数

            Dim nodePath As String
            Dim nodeList As XmlNodeList
            Dim te As XmlElement

            ' Gives "//name[@score]" with RanTest's element name; because the path starts with //,
            ' it matches such elements anywhere in the document, not only under main.
            nodePath = String.Format("//{1}[@{0}]", "score", RanTest.p_name_test)
            nodeList = p_mainNode.SelectNodes(nodePath)

            For Each te In nodeList
                ' The text-to-Decimal conversion uses the current culture and throws when the
                ' attribute is not a number.
                fullScoreKeys += CType(te.GetAttribute("score"), Decimal)
            Next


            Me.fullScoreNode().fullScore = CType(fullScoreKeys, String)

        End Function


        ''' <summary>
        ''' Returns Nothing for an empty name or a missing file; a file that is not well-formed XML
        ''' still throws from Load.
        ''' </summary>
        Public Shared Function getInstanc(ByVal filename As String) As ePaper

            If Len(filename) > 0 AndAlso IO.File.Exists(filename) Then
                Return New ePaper(filename)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Protected, so callers outside the class hierarchy go through getInstanc, which checks
        ''' the file first.
        ''' </summary>
        Protected Sub New(ByVal filename As String)
            Me.p_xmlDocument = New XmlDocument()
            Me.p_xmlDocument.Load(filename)
            p_mainNode = p_xmlDocument.DocumentElement.SelectSingleNode(ePaper.p_name_main)

            Me.pFullName = filename
        End Sub


        Public Function saveAsHtm(ByVal testPaperDir As String, ByRef exMsg As String) As Boolean
            '处理计算全参人员分数合计
            Me.calFullScore()


            ' The xml-stylesheet processing instruction may sit anywhere in the document; only its
            ' value is searched.
            Dim processNode As XmlNode = p_xmlDocument.SelectSingleNode("//processing-instruction('xml-stylesheet')")
            If Not processNode Is Nothing Then
                ' Only a double-quoted href is matched and only the first match is used; e.g.
                ' href="paper.xsl" gives paper.xsl, while a single-quoted href leads to the
                ' not-found message.
                Dim matches As MatchCollection = Regex.Matches(processNode.Value, "href=""([^""]*)""")
                Dim xsltFile As String = Nothing
                For Each tm As Match In matches
                    Dim g As Group = tm.Groups.Item(1)
                    xsltFile = g.Value
                    Exit For
                Next
                If Not xsltFile Is Nothing Then
                    Dim xmlDocXSLT As New XmlDocument()
                    xmlDocXSLT.Load(xsltFile)

                    Dim divPaperArea As XmlNode = xmlDocXSLT.SelectSingleNode("//div[@id='paperArea']")

                    Dim divCopyRight As XmlElement = xmlDocXSLT.SelectSingleNode("//div[@class='copyright']")

                    ' This exact text is also compared below to decide whether the stylesheet
                    ' needs rewriting.
                    Dim cotentCopyRight As String = "<p>" & _
                            "<a href=""http://www.exampaper.example"" target=""_blank"">在线测评平台</a>--" & _
                            "稳定、安全、高效的<a href=""http://www.exampaper.example"" target=""_blank"">网络考试系统</a>平台" & _
                        "</p>" & _
                        "<p>Powered by <a href=""http://www.exampaper.example"" target=""_blank'"">WebTestEditor</a></p>"

                    If divCopyRight Is Nothing Then
                        divCopyRight = xmlDocXSLT.CreateElement("div")
                        divCopyRight.SetAttribute("class", "copyright")
                        divCopyRight.InnerXml = cotentCopyRight

                        divPaperArea.AppendChild(divCopyRight)

                        ' The stylesheet file itself is saved, so the block is in place for every
                        ' later transform.
                        xmlDocXSLT.Save(xsltFile)

                    Else

                        ' The file is rewritten only when the block differs, so repeated exports
                        ' leave an up-to-date stylesheet alone.
                        If divCopyRight.InnerXml <> cotentCopyRight Then
                            divCopyRight.InnerXml = cotentCopyRight
                            xmlDocXSLT.Save(xsltFile)
                        End If

                    End If

                    Dim xslTrans As New XslCompiledTransform()

                    Dim result As Boolean = False
                    ' The two False arguments turn off the XSLT document() function and embedded
                    ' script blocks.
                    Dim xsltSetting As New XsltSettings(False, False)
                    ' A load error is caught and only reported through exMsg; the exception's
                    ' details are dropped.
                    Try
                        xslTrans.Load(xsltFile, xsltSetting, New XmlUrlResolver())
                        result = True
                    Catch ex As Exception

                    End Try

                    If result Then
                        ' FileMode.Create replaces any earlier testpaper.htm in the folder.
                        Using htm As New IO.FileStream(IO.Path.Combine(testPaperDir, "testpaper.htm"), IO.FileMode.Create)
                            ' Transforms the in-memory document, which already holds the score
                            ' written by calFullScore.
                            xslTrans.Transform(p_xmlDocument, Nothing, htm)
                        End Using
                        exMsg = Nothing
                        Return True
                    Else
                        exMsg = "XSLT file trans error."
                        Return False
                    End If
                Else
                    exMsg = "Don't found XSLT file."
                    Return False
                End If

            Else
                exMsg = "Don't found XSLT file."
                Return False
            End If

        End Function


        Public Function getXMLDoc() As XmlDocument
            Return Me.p_xmlDocument

        End Function

        Public Function getKeys() As BelvoTia.KeyPaperSystem.Keys
            ' Drops the last three characters and adds "k.xml"; e.g. testpaper.xml gives
            ' testpaper.k.xml beside it.
            Dim keyPaperFileName As String = Me.pFullName.Substring(0, Me.pFullName.Length() - 3) & "k.xml"

            If pKeyPaper Is Nothing Then
                pKeyPaper = BelvoTia.KeyPaperSystem.KeyPaper.getInstanc(keyPaperFileName)
            End If
            ' If the answer file cannot be loaded, a new one is created under the same name, so
            ' pKeyPaper is set before keys() is called.
            If pKeyPaper Is Nothing Then
                pKeyPaper = BelvoTia.KeyPaperSystem.KeyPaper.creatNew(keyPaperFileName)
            End If

            Return pKeyPaper.keys()
        End Function

    End Class

End Namespace
