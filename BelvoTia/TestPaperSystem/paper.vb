' Wraps an XML test-paper document. TestPaper loads, creates, edits and saves the file, and Test
' and its subclasses wrap single test elements that sit under theme elements. A Test wrapper
' copies a few attributes into fields when it is built and writes each property change straight
' back to its element, so the XmlDocument is the state every wrapper shares. Removing a test or a
' theme also removes the entries with the same test ids from the key and note companions, and
' saving writes any loaded companion next to the paper file. processRichText copies files that
' rich text and object elements refer to into an "other" folder beside the paper and rewrites
' those references, and changeToWord walks themes and tests in document order to build a Word
' document.
Imports System.Xml
Imports BelvoTia.NotePaperSystem
Imports BelvoTia.KeyPaperSystem
Imports System.Text
Imports System.Text.RegularExpressions
Namespace TestPaperSystem
    ''' <summary>
    ''' Wraps one test element. A new Test object is made on each lookup, so several wrappers can
    ''' share one node, and each one keeps its own cached id, score and plain flag.
    ''' </summary>
    Public Class Test

        ''' <summary>
        ''' The wrapped test element. Every property reads or writes attributes on it, and its
        ''' parent is taken to be the owning theme.
        ''' </summary>
        Protected p_testNode As XmlNode

        ''' <summary>
        ''' Builds a new test element with the given score and appends it as the last child of the
        ''' theme. The id comes from Text.getNewId, which is given every test element in the whole
        ''' document with the id attribute name. Those elements are selected before the new element
        ''' is appended. The score is written with Single.ToString, so it uses the current culture's
        ''' format.
        ''' </summary>
        Friend Shared Function creatTest(theme As Theme, score As Single) As XmlElement
            Dim doc As XmlDocument = theme.themeNode.OwnerDocument
            Dim testElement As XmlElement = doc.CreateElement(p_name_test)
            Dim tests As XmlNodeList = doc.DocumentElement.SelectNodes("//" & p_name_test)
            testElement.SetAttribute(p_attr_score, score.ToString)
            testElement.SetAttribute(p_attr_id, Text.getNewId(tests, p_attr_id, 0))
            theme.themeNode.AppendChild(testElement)
            Return testElement
        End Function
        ''' <summary>
        ''' Gives the 0-based position of this node among all of its parent's child nodes. Non-test
        ''' siblings are counted too. Returns -1 if the node is not found among them.
        ''' </summary>
        Public Function index() As Integer
            Dim parent As XmlNode = p_testNode.ParentNode
            For i As Integer = 0 To parent.ChildNodes.Count - 1
                If p_testNode.Equals(parent.ChildNodes(i)) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        Friend Const p_name_test As String = "test"
        Friend Const p_attr_id As String = "id"
        Friend Const p_attr_isPlainText As String = "plain"
        Friend Const p_attr_score As String = "score"
        Const p_attr_level As String = "level"
        Const p_attr_kPointsId As String = "kPointsId"
        Const p_attr_kPointsName As String = "kPointsName"

        ''' <summary>
        ''' The knowledge-point name attribute. Reading gives Nothing when the attribute is absent.
        ''' Setting Nothing or an empty string removes the attribute, because Len(Nothing) is 0.
        ''' </summary>
        Public Property kPointsName As String
            Get
                Dim testElement As XmlElement = p_testNode
                If testElement.HasAttribute(p_attr_kPointsName) Then
                    Return testElement.GetAttribute(p_attr_kPointsName)
                Else
                    Return Nothing
                End If
            End Get
            Set(value As String)
                If p_testNode IsNot Nothing Then
                    If Len(value) > 0 Then
                        CType(p_testNode, XmlElement).SetAttribute(p_attr_kPointsName, value)
                    Else
                        CType(p_testNode, XmlElement).RemoveAttribute(p_attr_kPointsName)
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' The knowledge-point id attribute. It follows the same rules as kPointsName: Nothing when
        ''' absent, and removed when set to an empty value.
        ''' </summary>
        Public Property kPointsId As String
            Get
                Dim testElement As XmlElement = p_testNode
                If testElement.HasAttribute(p_attr_kPointsId) Then
                    Return testElement.GetAttribute(p_attr_kPointsId)
                Else
                    Return Nothing
                End If
            End Get
            Set(value As String)
                If p_testNode IsNot Nothing Then
                    If Len(value) > 0 Then
                        CType(p_testNode, XmlElement).SetAttribute(p_attr_kPointsId, value)
                    Else
                        CType(p_testNode, XmlElement).RemoveAttribute(p_attr_kPointsId)
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' The level attribute, read with CInt. Reading gives 0 when the attribute is absent.
        ''' Setting always writes the attribute, even for 0.
        ''' </summary>
        Public Property level As Integer
            Get
                Dim testElement As XmlElement = p_testNode
                If testElement.HasAttribute(p_attr_level) Then
                    Return CInt(testElement.GetAttribute(p_attr_level))
                Else
                    Return 0
                End If
            End Get
            Set(value As Integer)
                If p_testNode IsNot Nothing Then
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_level, CStr(value))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cached id, filled by the constructor. Changes made to the attribute through another
        ''' wrapper of the same node are not seen here.
        ''' </summary>
        Dim pTestId As String
        Public Property testId As String
            Get
                Return pTestId
            End Get
            Set(ByVal Value As String)
                ' The field and the attribute change together, and only when a node is wrapped.
                ' Without a node the assignment is dropped and the field keeps its old value.
                If p_testNode IsNot Nothing Then
                    pTestId = Value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_id, Value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached score, filled from the score attribute when the wrapper is built.
        ''' </summary>
        Dim pScore As Decimal
        Public Property score As Decimal
            Get
                Return pScore
            End Get
            Set(ByVal Value As Decimal)
                If p_testNode IsNot Nothing Then
                    pScore = Value
                    CType(p_testNode, XmlElement).SetAttribute(p_attr_score, CStr(Value))
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached plain-text flag. It is True only when the attribute is exactly "1", so an absent
        ''' attribute reads as False.
        ''' </summary>
        Dim pPlain As Boolean
        Public Property isPlainText As Boolean
            Get
                Return pPlain
            End Get
            Set(ByVal Value As Boolean)
                If p_testNode IsNot Nothing Then
                    pPlain = Value
                    ' Stores the flag as "1" or "0". processRichNode reads the same attribute to
                    ' decide whether a node's text holds markup.
                    If Value = True Then
                        CType(p_testNode, XmlElement).SetAttribute(p_attr_isPlainText, "1")
                    Else
                        CType(p_testNode, XmlElement).SetAttribute(p_attr_isPlainText, "0")
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Caches the id, plain flag and score from the element. The element must carry a score
        ''' attribute that CDec can convert.
        ''' </summary>
        Friend Sub New(ByVal test_Node As XmlNode)
            p_testNode = test_Node
            With CType(p_testNode, XmlElement)
                pTestId = .GetAttribute(p_attr_id)
                pPlain = .GetAttribute(p_attr_isPlainText) = "1"
                pScore = CDec(.GetAttribute(p_attr_score))
            End With
        End Sub

        Friend ReadOnly Property testNode As XmlNode
            Get
                Return p_testNode
            End Get
        End Property

        ''' <summary>
        ''' Builds a new Theme over the parent node on each call. TestClass depends on it, so every
        ''' convertTo call except convertToSingleTest reads it.
        ''' </summary>
        Public ReadOnly Property parentTheme As Theme
            Get
                Return New Theme(p_testNode.ParentNode)
            End Get
        End Property
        ''' <summary>
        ''' Gives the 1-based position among all of the parent's child nodes. Returns 0 when the
        ''' node is not found. For example, a test that is the third child of its theme gives 3,
        ''' even if the first child is not a test.
        ''' </summary>
        Public ReadOnly Property serialNumber As Integer
            Get
                Dim parent As XmlNode = p_testNode.ParentNode
                For i As Integer = 0 To parent.ChildNodes.Count - 1
                    If parent.ChildNodes(i).Equals(p_testNode) Then
                        Return i + 1
                    End If
                Next
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Walks forward over siblings and skips any whose name is not "test". Returns Nothing when
        ''' no later test sibling exists.
        ''' </summary>
        Friend Function nextTest() As Test
            Dim nextSibling As XmlNode = p_testNode.NextSibling
            While nextSibling IsNot Nothing
                If nextSibling.Name = p_name_test Then
                    Exit While
                End If
                nextSibling = nextSibling.NextSibling
            End While
            If nextSibling IsNot Nothing Then
                Return New Test(nextSibling)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Mirrors nextTest, but walks backward to the nearest earlier test sibling.
        ''' </summary>
        Friend Function PreviousTest() As Test
            Dim PreviousSibling As XmlNode = p_testNode.PreviousSibling
            While PreviousSibling IsNot Nothing
                If PreviousSibling.Name = p_name_test Then
                    Exit While
                End If
                PreviousSibling = PreviousSibling.PreviousSibling
            End While
            If PreviousSibling IsNot Nothing Then
                Return New Test(PreviousSibling)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Each convertTo method except convertToSingleTest returns a subclass wrapper only when
        ''' the parent theme's testClass matches, and Nothing otherwise.
        ''' </summary>
        Public Function convertToUploadTest() As UploadTest
            If TestClass = TestClassEnum.upload Then
                Return New UploadTest(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        Public Function convertToVRFlowTest() As VRFlowTest
            If TestClass = TestClassEnum.VRFlow Then
                Return New VRFlowTest(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Has no class check, so both single and multiple choice tests can be read through a
        ''' TestSingle wrapper, as changeToWord does for mulTest.
        ''' </summary>
        Public Function convertToSingleTest() As TestSingle
            Return New TestSingle(p_testNode)
        End Function
        Public Function convertToChoiceTest() As TestChoice
            If TestClass = TestClassEnum.ChoiceTest Then
                Return New TestChoice(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        Public Function convertToMulTest() As TestMul
            If TestClass = TestClassEnum.mulTest Then
                Return New TestMul(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        Public Function convertToFillTest() As FillTest
            If TestClass = TestClassEnum.fillTest Then
                Return New FillTest(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        Public Function convertToAnswerTest() As AnswerTest
            If TestClass = TestClassEnum.answer Then
                Return New AnswerTest(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        Public Function convertToJudgeTest() As JudgeTest
            If TestClass = TestClassEnum.judgeTest Then
                Return New JudgeTest(p_testNode)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' A test has no class of its own. Its class is the testClass of the theme that contains
        ''' it.
        ''' </summary>
        Public ReadOnly Property TestClass As TestClassEnum
            Get
                Return parentTheme.testClass
            End Get
        End Property
    End Class
    ''' <summary>
    ''' A list of test elements selected by XPath. It hands out a new Test wrapper for each item it
    ''' is asked for.
    ''' </summary>
    Public Class TestList
        Private p_testsNode As XmlNodeList
        Public Function count() As Integer
            Return p_testsNode.Count
        End Function
        ''' <summary>
        ''' An index at or beyond count gives Nothing instead of a wrapper.
        ''' </summary>
        Public Function itemOf(ByVal index As Integer) As Test
            Dim value As XmlNode = p_testsNode(index)
            If value IsNot Nothing Then
                Return New Test(value)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' With all set to True, "//test" searches the whole document no matter which node is
        ''' passed. Otherwise only the direct test children of paperMain are selected.
        ''' </summary>
        Friend Sub New(ByVal paperMain As XmlNode, Optional ByVal all As Boolean = False)
            If all = True Then
                p_testsNode = paperMain.SelectNodes(String.Format("//{0}", Test.p_name_test))
            Else
                p_testsNode = paperMain.SelectNodes(Test.p_name_test)
            End If
        End Sub
    End Class

    Partial Public Class TestPaper
        Inherits ePaper
        ''' <summary>
        ''' The constructor is private, so instances come only from getInstanc and creatNew.
        ''' </summary>
        Private Sub New(ByVal filename As String)
            MyBase.New(filename)
        End Sub

        ''' <summary>
        ''' The note paper, loaded on the first getNotes call. save writes it out only once it has
        ''' been loaded.
        ''' </summary>
        Dim pNotePaper As NotePaper
        ''' <summary>
        ''' The note file name replaces the last three characters of the paper path. For example,
        ''' "D:\p\a.xml" becomes "D:\p\a.n.xml". If the note file cannot be loaded, a new one is
        ''' created at that path.
        ''' </summary>
        Public Function getNotes() As Notes
            Dim nFileName As String
            nFileName = pFullName.Substring(0, pFullName.Length - 3) & "n.xml"
            If pNotePaper Is Nothing Then
                pNotePaper = NotePaper.getInstanc(nFileName)
            End If
            If pNotePaper Is Nothing Then
                pNotePaper = NotePaper.creatNew(nFileName)
            End If
            Return pNotePaper.Notes
        End Function

        ''' <summary>
        ''' Refreshes the full score, opens the Word document named by sourceDocName, writes the
        ''' title, then adds every theme and test through changeToWord and returns the result as a
        ''' stream.
        ''' </summary>
        Public Function getWord2007Stream(sourceDocName As String) As IO.MemoryStream
            Me.calFullScore()
            Dim w As New word(sourceDocName)
            w.GenerateTitle(title)
            changeToWord(w, themes)
            Return w.getStream
        End Function
        ''' <summary>
        ''' Builds the Word document the same way as getWord2007Stream, but saves it to DocName
        ''' instead of returning a stream.
        ''' </summary>
        Public Sub saveAsWord2007(sourceDocName As String, DocName As String)
            Me.calFullScore()
            Dim w As New word(sourceDocName)
            w.GenerateTitle(title)
            changeToWord(w, themes)
            w.saveAs(DocName)
        End Sub
        ''' <summary>
        ''' Returns the paper-level text element. If none exists, it creates one and inserts it
        ''' before the main element. When no main element is found, InsertBefore receives Nothing
        ''' and appends the text at the end of the root.
        ''' </summary>
        Public Function getText() As Text
            Dim textDom As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode("text")
            If textDom Is Nothing Then
                Dim t As New Text(p_xmlDocument, Nothing, False)
                p_xmlDocument.DocumentElement.InsertBefore(t.outXmlNode, p_xmlDocument.DocumentElement.SelectSingleNode(p_name_main))
                Return t
            Else
                Return Text.loadFromNode(textDom)
            End If
        End Function
        ''' <summary>
        ''' Numbers themes from 1 and restarts test numbering at 1 inside each theme. Because the
        ''' Select Case runs on the theme's own class, the class-checked converters return wrappers
        ''' here rather than Nothing.
        ''' </summary>
        Private Shared Sub changeToWord(ByRef w As word, ByVal alltheme As ThemeList)
            For i As Integer = 0 To alltheme.count - 1
                Dim currentTheme As Theme = alltheme.itemOf(i)
                w.GenerateTheme(i + 1, currentTheme.themeExplication)
                Select Case currentTheme.testClass
                    Case TestClassEnum.singleTest
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim ts As TestSingle = tests.itemOf(j).convertToSingleTest
                            w.GenerateSelectTest(j + 1, ts.textNode.text, ts.choices.choices)
                        Next
                    ' Multiple choice tests are read through convertToSingleTest, which has no
                    ' class check and gives access to the same text and choice children.
                    Case TestClassEnum.mulTest
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim mul As TestSingle = tests.itemOf(j).convertToSingleTest
                            w.GenerateSelectTest(j + 1, mul.textNode.text, mul.choices.choices)
                        Next
                    Case TestClassEnum.fillTest
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim ft As FillTest = tests.itemOf(j).convertToFillTest
                            w.GenerateTest(j + 1, ft.textNode.text)
                        Next
                    Case TestClassEnum.judgeTest
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim jt As JudgeTest = tests.itemOf(j).convertToJudgeTest
                            w.GenerateJudgeTest(j + 1, jt.textNode.text)
                        Next
                    ' Each answer question is followed by six empty paragraphs from
                    ' GenerateParagraph. No other test kind gets these.
                    Case TestClassEnum.answer
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim at As AnswerTest = tests.itemOf(j).convertToAnswerTest
                            w.GenerateTest(j + 1, at.textNode.text)
                            w.GenerateParagraph()
                            w.GenerateParagraph()
                            w.GenerateParagraph()
                            w.GenerateParagraph()
                            w.GenerateParagraph()
                            w.GenerateParagraph()
                        Next
                    Case TestClassEnum.ChoiceTest
                        Dim tests As TestList = currentTheme.tests
                        For j As Integer = 0 To tests.count - 1
                            Dim ct As TestChoice = tests.itemOf(j).convertToChoiceTest
                            w.GenerateChoiceTest(j + 1, ct.choices.choices)
                        Next
                    ' A reading theme writes its passage, then recurses into its sub-themes.
                    ' Numbering of those sub-themes starts again at 1.
                    Case TestClassEnum.readTest
                        w.GenerateText(currentTheme.getText.text)
                        changeToWord(w, currentTheme.themes)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns Nothing for an empty name or a path that does not exist, so callers must check
        ''' the result before using it.
        ''' </summary>
        Public Shared Overloads Function getInstanc(ByVal filename As String) As TestPaper
            If Len(filename) > 0 AndAlso IO.File.Exists(filename) Then
                Return New TestPaper(filename)
            Else
                Return Nothing
            End If
        End Function
        Public Shared Overloads Function creatNew(ByVal filename As String) As TestPaper
            ' A bare file name is created in the current directory. A failure to create the folder
            ' or the file reaches the caller with its reason. An existing file is overwritten.
            Dim dirname As String = IO.Path.GetDirectoryName(filename)
            ' An empty directory name means a bare file name, so no folder is created.
            If Len(dirname) > 0 AndAlso Not IO.Directory.Exists(dirname) Then
                IO.Directory.CreateDirectory(dirname)
            End If

            Dim doc As New XmlDocument
            ' Builds the skeleton document: a stylesheet instruction, the version element, the
            ' title taken from My.Resources.paperTitle, an author placeholder, a full score of 0
            ' and an empty main element. The file is saved and then reopened through the
            ' constructor.
            doc.LoadXml(String.Format("<?xml version=""1.0"" encoding=""utf-8"" ?><?xml-stylesheet href=""/paperStyle/3.1/standard/test/paper.xslt"" type=""text/xsl""?><{1}><{0}>3.2</{0}><poweredBy url=""http://www.paperpublisher.example""></poweredBy><{3}>{5}</{3}><{4}>author</{4}><{6}>0</{6}><{2}></{2}></{1}>",
                                        p_name_ver, p_name_paper, p_name_main, p_name_title, p_name_author, My.Resources.paperTitle, p_name_fullScore))
            doc.Save(filename)
            Return New TestPaper(filename)
        End Function
        Public Sub appendKeys(ByVal keysXml As KeyPaper)
            p_xmlDocument.AppendChild(keysXml.outXmlNode)
        End Sub
        ''' <summary>
        ''' Prepares rich content for storage with the paper. Text and choice nodes go through
        ''' processRichNode. Then each object element's local src file is copied into the "other"
        ''' folder beside the paper, and the src is rewritten to the relative path. The document is
        ''' saved to the current path at the end.
        ''' </summary>
        Public Sub processRichText()
            Const imgSelectStr As String = "//text"
            ' The expression starts with "//", so it searches the whole document from the root,
            ' not only the part below the main node.
            Dim imgNodes As XmlNodeList = p_mainNode.SelectNodes(imgSelectStr)
            processRichNode(imgNodes)

            Const choiceSelectStr As String = "//" & TestChoice.p_name_choice
            Dim choiceNodes As XmlNodeList = p_mainNode.SelectNodes(choiceSelectStr)
            processRichNode(choiceNodes)

            Const object_SelectStr As String = "//object"
            Dim objectNodes As XmlNodeList = p_mainNode.SelectNodes(object_SelectStr)

            Const attachDirName As String = "other"
            Dim attachDir As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pFullName), attachDirName)


            For Each ionode As XmlElement In objectNodes
                Dim srcPath As String = ionode.GetAttribute("src")
                Dim srcFile As IO.FileInfo = Nothing
                If srcPath.StartsWith("file:") Then
                    srcPath = srcPath.Substring(7)
                    While srcPath.StartsWith("/") OrElse srcPath.StartsWith("\")
                        srcPath = srcPath.Substring(1)
                    End While
                End If
                ' A path that FileInfo rejects leaves srcFile as Nothing, so that element is
                ' skipped and its src stays as it was.
                Try
                    srcFile = New IO.FileInfo(srcPath)
                Catch ex As Exception

                End Try


                If srcFile IsNot Nothing AndAlso srcFile.Exists Then
                    Dim destFilename = IO.Path.Combine(attachDir, srcFile.Name)
                    If Not IO.Directory.Exists(attachDir) Then
                        IO.Directory.CreateDirectory(attachDir)
                    End If
                    ' The destination depends only on the file name, and CopyTo overwrites. Two
                    ' sources with the same name from different folders end up as a single file in
                    ' "other".
                    srcFile.CopyTo(destFilename, True)
                    srcFile = Nothing
                    ionode.SetAttribute("src", IO.Path.Combine(attachDirName, IO.Path.GetFileName(srcPath)))
                End If
            Next

            save(Nothing)
        End Sub
        ''' <summary>
        ''' Decides for each node whether its text holds markup. The node's own plain attribute is
        ''' used first, then its parent's. When neither has one, the node counts as plain and is
        ''' left alone. This default differs from Test.isPlainText, which reads an absent attribute
        ''' as False.
        ''' </summary>
        Private Sub processRichNode(ByVal nodes As System.Xml.XmlNodeList)
            Dim isPlain As Boolean

            For Each eachNode As XmlElement In nodes
                isPlain = True
                If eachNode.HasAttribute(Test.p_attr_isPlainText) Then
                    isPlain = eachNode.GetAttribute(Test.p_attr_isPlainText) = "1"
                Else
                    Dim parent As XmlElement = CType(eachNode.ParentNode, XmlElement)
                    If parent.HasAttribute(Test.p_attr_isPlainText) Then
                        isPlain = parent.GetAttribute(Test.p_attr_isPlainText) = "1"
                    End If
                End If
                If isPlain = False Then
                    ' The markup is stored as escaped text, so it is read and written through
                    ' InnerText. The four passes rewrite img src, param value, embed src and
                    ' object src in turn, and each pass works on the previous pass's output.
                    Dim tmpText As String = eachNode.InnerText
                    Dim result As String = Nothing
                    result = getFormatRichText(tmpText, "img", "src")
                    result = getFormatRichText(result, "param", "value")
                    result = getFormatRichText(result, "embed", "src")
                    result = getFormatRichText(result, "object", "src")
                    eachNode.InnerText = result
                End If
            Next

        End Sub
        ''' <summary>
        ''' Rebuilds content piece by piece. For each match, it appends the text from pos up to
        ''' where the path starts, then either the new "other" path or the original path, and then
        ''' moves pos past the path. The rest of the text is appended after the last match.
        ''' </summary>
        Private Function getFormatRichText(ByVal content As String, ByVal tagName As String, ByVal tagAttr As String) As String
            Dim pos As Integer = 0
            Dim sb As New StringBuilder
            ' The first alternative matches a paired tag, "<tag ... attr='path' ...>" through the
            ' nearest "</tag>", and the second matches a self-closing "<tag ... attr='path' ... />".
            ' The opening tag sits inside a lookbehind, so only the "path" group's Index and Length
            ' locate the attribute value. The match is case-insensitive, and the value may hold
            ' word characters, spaces, commas, dots, hyphens, colons and both kinds of slash.
            Const pattern As String = "(?i)(?<=<\s*{0}\s{1,}([^\s]{1,}\s{1,})*{1}=[""'](?<path>[,|\-|\s|\w|.|\\|/|:]+)['""](\s{1,}[^<>]{1,})*?\s*>)[\s\S]*?<\s*\/{0}\s*>|" &
            "(?<=<\s*{0}\s{1,}([^\s]{1,}\s{1,})*{1}=['""](?<path>[,|\-|\s|\w|.|\\|/|:]+)['""](\s{1,}[^<>]{1,})*?\s*/\s*>)"

            ' Plain Replace is used instead of String.Format because the pattern holds {1,}
            ' quantifiers. Replace leaves those alone, since "{1," is not "{1}".
            Dim regexStr As String = pattern.Replace("{0}", tagName)
            regexStr = regexStr.Replace("{1}", tagAttr)
            Dim matches As MatchCollection = Regex.Matches(content, regexStr)

            Const attachDirName As String = "other"
            Dim attachDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(pFullName), attachDirName)
            ' The "other" folder is created even when the content has no matches.
            If Not IO.Directory.Exists(attachDir) Then
                IO.Directory.CreateDirectory(attachDir)
            End If
            For i As Integer = 0 To matches.Count - 1
                Dim currentMatch As Match = matches(i)
                Dim pathGroup As Group = currentMatch.Groups.Item("path")

                Dim srcFile As IO.FileInfo = Nothing
                Dim srcPath As String = pathGroup.Value
                If srcPath.StartsWith("file:") Then
                    srcPath = srcPath.Substring(7)
                    While srcPath.StartsWith("/") OrElse srcPath.StartsWith("\")
                        srcPath = srcPath.Substring(1)
                    End While
                End If
                Try
                    srcFile = New IO.FileInfo(srcPath)
                Catch ex As Exception

                End Try

                ' Copies into "other", overwriting any file with the same name. For example, the
                ' text "<img src='C:\a.png'/>" becomes "<img src='other\a.png'/>" on Windows.
                If srcFile IsNot Nothing AndAlso srcFile.Exists Then
                    Dim destFilename = IO.Path.Combine(attachDir, srcFile.Name)
                    srcFile.CopyTo(destFilename, True)
                End If
                ' The path is rewritten only when the file was found and copied. Any other path,
                ' such as a web address or a missing file, is kept as it was.
                If srcFile IsNot Nothing AndAlso srcFile.Exists Then
                    sb.Append(content.Substring(pos, pathGroup.Index - pos)).Append(IO.Path.Combine(attachDirName, srcFile.Name))
                Else
                    sb.Append(content.Substring(pos, pathGroup.Index - pos)).Append(pathGroup.Value)
                End If
                If srcFile IsNot Nothing Then
                    srcFile = Nothing
                End If
                pos = pathGroup.Index + pathGroup.Length
            Next
            sb.Append(content.Substring(pos))
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Saves to the path the paper was loaded from or last saved to.
        ''' </summary>
        Public Overloads Function save(ByRef exMsg As String) As Boolean
            Return save(pFullName, exMsg)
        End Function
        ''' <summary>
        ''' Writes the document, then writes each loaded key and note paper beside it. Their paths
        ''' swap the last three characters of the paper path, so "D:\p\a.xml" gives "D:\p\a.k.xml"
        ''' and "D:\p\a.n.xml". An empty path returns False with the inputDataNull resource message.
        ''' Folder and write errors return False with the exception message.
        ''' </summary>
        Public Overloads Function save(ByVal filePath As String, ByRef exMsg As String) As Boolean
            ' Recalculates the full score first, so the stored total matches the tests being
            ' written.
            calFullScore()
            If Len(filePath) > 0 Then
                Dim dirName As String = System.IO.Path.GetDirectoryName(filePath)
                If Len(dirName) > 0 AndAlso Not System.IO.Directory.Exists(dirName) Then
                    Try
                        System.IO.Directory.CreateDirectory(dirName)
                    Catch ex As Exception
                        exMsg = ex.Message
                        Return False
                    End Try
                End If
                Try
                    ' FileMode.Create truncates any existing file, and FileShare.None blocks other
                    ' access while writing. WriteContentTo writes the document's children, so the
                    ' declaration and processing instructions are kept.
                    Dim writer As New XmlTextWriter(IO.TextWriter.Synchronized(New IO.StreamWriter(New IO.FileStream(filePath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None), System.Text.Encoding.UTF8)))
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
                If pKeyPaper IsNot Nothing Then
                    Dim keyPaperPath As String = filePath.Substring(0, filePath.Length - 3) & "k.xml"
                    pKeyPaper.save(keyPaperPath)
                End If
                If pNotePaper IsNot Nothing Then
                    Dim notePaperPath As String = filePath.Substring(0, filePath.Length - 3) & "n.xml"
                    pNotePaper.save(notePaperPath)
                End If
                ' The path is updated only after the main file is written. Later calls to
                ' save(exMsg) and getNotes then use this new location.
                pFullName = filePath
                Return True
            Else
                exMsg = My.Resources.inputDataNull
                Return False
            End If
        End Function
        '用于临时保存
        Public Function saveTemp(ByRef exMsg As String) As Boolean
            ' Because save replaces pFullName, the paper's path becomes temp\tempPaper.xml under
            ' the current directory after this call.
            Dim tmpPath As String = IO.Directory.GetCurrentDirectory() & "\temp\"
            If Not IO.Directory.Exists(tmpPath) Then
                IO.Directory.CreateDirectory(tmpPath)
            End If
            Dim paperPath As String = tmpPath & "tempPaper.xml"
            Return save(paperPath, exMsg)
        End Function
        ''' <summary>
        ''' Finds the theme element by its id anywhere in the document. Before removing it, the
        ''' method gathers the ids of the theme's tests and of the tests in each entry of
        ''' theme.themes. It then removes the key and note entries for those ids. Returns False when
        ''' no theme element has the id.
        ''' </summary>
        Public Function removeTheme(ByVal theme As Theme) As Boolean
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, theme.themeId, "theme")

            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            If currentNode IsNot Nothing Then
                Dim testIds As New List(Of String)
                Dim allTest As TestList = theme.tests
                For j As Integer = 0 To allTest.count - 1
                    testIds.Add(allTest.itemOf(j).testId)
                Next
                Dim subThemes As ThemeList = theme.themes
                For i As Integer = 0 To subThemes.count - 1
                    Dim subTheme As Theme = subThemes.itemOf(i)
                    Dim SubAllTest As TestList = subTheme.tests
                    For j As Integer = 0 To SubAllTest.count - 1
                        testIds.Add(SubAllTest.itemOf(j).testId)
                    Next
                Next
                currentNode.ParentNode.RemoveChild(currentNode)
                ' getNotes creates a note file if none exists, so paperNotes is set on this path.
                Dim paperNotes As Notes = getNotes()
                Dim paperKeys As Keys = getKeys()
                For Each testId As String In testIds
                    paperKeys.removeChild(testId)
                    If paperNotes IsNot Nothing Then
                        paperNotes.removeChild(testId)
                    End If
                Next
                Return True
            Else
                Return False
            End If
        End Function
        Public Function getTextById(ByVal textId As Integer) As Text
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, textId, "text")
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            If currentNode IsNot Nothing Then
                Return Text.loadFromNode(currentNode)
            Else
                '错误，
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' True when a ranTest element exists anywhere in the document.
        ''' </summary>
        Public ReadOnly Property hasRanTest As Boolean
            Get
                Dim xpath As String = String.Format("//{0}", "ranTest")
                Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
                Return currentNode IsNot Nothing
            End Get
        End Property
        ''' <summary>
        ''' Looks up a theme element by id anywhere in the document. Returns Nothing when no theme
        ''' has that id.
        ''' </summary>
        Public Function getThemeById(ByVal themeId As Integer) As Theme
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, themeId, "theme")
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            If currentNode IsNot Nothing Then
                Return New Theme(currentNode)
            Else
                '错误，
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Removes the first ranTest element whose id matches. Unlike removeTest, it leaves the key
        ''' and note entries alone.
        ''' </summary>
        Public Function removeRanTest(ByVal testId As Long) As Boolean
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, testId, "ranTest")
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            currentNode.ParentNode.RemoveChild(currentNode)
            Return True
        End Function
        ''' <summary>
        ''' Returns True even when the node was already detached from its parent. It returns False
        ''' only when there is no test or no node.
        ''' </summary>
        Public Function removeRanTest(ByVal test As RanTest) As Boolean
            If test Is Nothing Then
                Return False
            End If
            Dim testNode As XmlNode = test.testNode
            If testNode IsNot Nothing Then
                If testNode.ParentNode IsNot Nothing Then
                    testNode.ParentNode.RemoveChild(testNode)
                End If
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Removes the first test element with this id, then removes the key and note entries for
        ''' the same id.
        ''' </summary>
        Public Function removeTest(ByVal testId As String) As Boolean
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, testId, Test.p_name_test)
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            currentNode.ParentNode.RemoveChild(currentNode)
            Dim paperKeys As Keys = getKeys()
            If paperKeys IsNot Nothing Then
                paperKeys.removeChild(testId)
            End If
            Dim paperNotes As Notes = getNotes()
            If paperNotes IsNot Nothing Then
                paperNotes.removeChild(testId)
            End If
            Return True
        End Function

        ''' <summary>
        ''' The key and note entries are removed only when the node still had a parent. True is
        ''' returned whenever the wrapper holds a node.
        ''' </summary>
        Public Function removeTest(ByVal test As Test) As Boolean
            If test Is Nothing Then
                Return False
            End If
            Dim testNode As XmlNode = test.testNode
            If testNode IsNot Nothing Then
                If testNode.ParentNode IsNot Nothing Then
                    testNode.ParentNode.RemoveChild(testNode)
                    Dim paperKeys As Keys = getKeys()
                    If paperKeys IsNot Nothing Then
                        paperKeys.removeChild(test.testId)
                    End If
                    Dim paperNotes As Notes = getNotes()
                    If paperNotes IsNot Nothing Then
                        paperNotes.removeChild(test.testId)
                    End If
                End If
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Looks up a test element by id anywhere in the document and wraps it in a new Test.
        ''' Returns Nothing when no test has that id.
        ''' </summary>
        Public Function getTestById(ByVal testId As String) As Test
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, testId, Test.p_name_test)
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            If currentNode IsNot Nothing Then
                Return New Test(currentNode)
            Else
                '错误，
                Return Nothing
            End If
        End Function
        Public Function getRanTestById(ByVal testId As Long) As RanTest
            Dim xpath As String = String.Format("//{2}[@{0}='{1}']", Test.p_attr_id, testId, "ranTest")
            Dim currentNode As XmlNode = p_xmlDocument.DocumentElement.SelectSingleNode(xpath)
            If currentNode IsNot Nothing Then
                Return New RanTest(currentNode)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Wraps the main node in a new ThemeList on each call.
        ''' </summary>
        Public Function themes() As ThemeList
            Return New ThemeList(p_mainNode)
        End Function
        ''' <summary>
        ''' Passes all as True, so every test element in the document is listed, at any depth and in
        ''' document order.
        ''' </summary>
        Public Function tests() As TestList
            Return New TestList(p_mainNode, True)
        End Function
        Public Function ranTests() As RanTestList
            Return New RanTestList(p_mainNode, True)
        End Function

        Friend ReadOnly Property mainNode As XmlNode
            Get
                Return p_mainNode
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A single choice test: an empty text child followed by choice elements, each with a key
    ''' attribute.
    ''' </summary>
    Public Class TestSingle
        Inherits Test
        Friend Const p_name_choice As String = "choice"
        Const p_attr_key As String = "key"
        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
        End Sub
        Public Function textNode() As Text
            ' Only a direct "text" child is read. Returns Nothing when the test has none.
            Dim textDom As XmlNode = testNode.SelectSingleNode("text")
            If textDom Is Nothing Then
                Return Nothing
            Else
                Return Text.loadFromNode(textDom)
            End If
        End Function
        Public Shared Shadows Function creatNew(ByVal theme As Theme, ByVal score As Single) As TestSingle
            Return New TestSingle(creatNewNode(theme, score))
        End Function
        ''' <summary>
        ''' Builds on creatTest by appending an empty text element and two choices keyed "a" and
        ''' "b". TestMul uses the same layout.
        ''' </summary>
        Shared Friend Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
            Dim testNode As XmlNode = Test.creatTest(theme, score)
            Dim doc As XmlDocument = testNode.OwnerDocument
            Dim textDom As New Text(doc, Nothing, False)
            testNode.AppendChild(textDom.outXmlNode)
            Dim choiceA As XmlElement = doc.CreateElement(p_name_choice)
            choiceA.SetAttribute(p_attr_key, "a")
            testNode.AppendChild(choiceA)
            Dim choiceB As XmlElement = doc.CreateElement(p_name_choice)
            choiceB.SetAttribute(p_attr_key, "b")
            testNode.AppendChild(choiceB)
            Return testNode
        End Function
        Public Function choices() As ChoiceList
            Dim choiceNode As XmlNodeList = testNode.SelectNodes(p_name_choice)
            Return New ChoiceList(choiceNode)
        End Function
    End Class

    ''' <summary>
    ''' A multiple choice test. It stores exactly the same node layout as TestSingle and differs
    ''' only in the type it returns.
    ''' </summary>
    Public Class TestMul
        Inherits TestSingle
        Shadows Shared Function creatNew(ByVal theme As Theme, ByVal score As Single) As TestMul
            Return New TestMul(creatNewNode(theme, score))
        End Function
        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
        End Sub
    End Class
    ''' <summary>
    ''' A choice test without a question text. Its new node holds only the two choices keyed "a" and
    ''' "b".
    ''' </summary>
    Public Class TestChoice
        Inherits Test
        Friend Const p_name_choice As String = "choice"
        Const p_attr_key As String = "key"
        Dim p_textNode As XmlNode
        Friend Sub New(ByVal testNode As XmlNode)
            MyBase.New(testNode)
        End Sub
        Public Function choices() As ChoiceList
            Dim choiceNode As XmlNodeList = testNode.SelectNodes(p_name_choice)
            Return New ChoiceList(choiceNode)
        End Function
        Public Shared Shadows Function creatNew(ByVal theme As Theme, ByVal score As Single) As TestChoice
            Return New TestChoice(creatNewNode(theme, score))
        End Function
        ''' <summary>
        ''' Same as TestSingle.creatNewNode, but no text child is added.
        ''' </summary>
        Shared Friend Function creatNewNode(ByVal theme As Theme, ByVal score As Single) As XmlNode
            Dim testNode As XmlNode = Test.creatTest(theme, score)
            Dim doc As XmlDocument = testNode.OwnerDocument
            Dim choiceA As XmlElement = doc.CreateElement(p_name_choice)
            choiceA.SetAttribute(p_attr_key, "a")
            testNode.AppendChild(choiceA)
            Dim choiceB As XmlElement = doc.CreateElement(p_name_choice)
            choiceB.SetAttribute(p_attr_key, "b")
            testNode.AppendChild(choiceB)
            Return testNode
        End Function
    End Class

End Namespace
