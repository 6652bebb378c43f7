Imports System.IO
Imports BelvoTia.TestPaperSystem
Imports BelvoTia.KeyPaperSystem
Imports BelvoTia.NotePaperSystem
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' BelvoTia 试卷库：按网页的用法建卷、存盘、重读、删题、导出 Word。
''' </summary>
Public Class BelvoTiaTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a fresh instance for each test, so every test gets its own GUID-named temporary
    ''' folder, which Dispose removes again.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "belvotia-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly file As String = Path.Combine(dir, "testpaper.xml")
    ' 题号（按题型）
    Private ids As New Dictionary(Of TestClassEnum, String)

    ''' <summary>
    ''' Some tests never write into the folder, so it may not exist; the delete is recursive because
    ''' the rich-text test fills subfolders.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    ''' <summary>每种题型一个大题，客观题带答案，填空题和问答题带批注；随机抽题 3 道每道 2 分。</summary>
    Private Function buildPaper() As TestPaper
        ' Builds one paper in memory and writes it only through the final save; the reload tests
        ' then read it back with getInstanc.
        Dim tp = TestPaper.creatNew(file)
        tp.title = "期中考试"
        Dim keys = tp.getKeys(), notes = tp.getNotes()
        ' Appends a top-level key whose id and score come from the question, and records only the
        ' first id per type, so the top-level judge question beats the reading one.
        Dim addKey = Sub(t As Test, v As String)
                         Dim k = keys.appendKey(True, t.score)
                         k.id = t.testId
                         k.keyValue = v
                         If Not ids.ContainsKey(t.TestClass) Then ids(t.TestClass) = t.testId
                     End Sub
        ' The second argument becomes the question's score, which addKey copies into the key (the
        ' fill question's 3 is read back as its key score).
        Dim sgl = TestSingle.creatNew(tp.themes.appendTheme(TestClassEnum.singleTest, "单选题"), 2)
        sgl.textNode.text = "1+1=?"
        sgl.choices.choices = {"1", "2", "3"}
        addKey(sgl, "b")
        Dim mul = TestMul.creatNew(tp.themes.appendTheme(TestClassEnum.mulTest, "多选题"), 2)
        mul.textNode.text = "偶数有"
        mul.choices.choices = {"2", "4", "5"}
        addKey(mul, "a,b")
        Dim fill = FillTest.creatNew(tp.themes.appendTheme(TestClassEnum.fillTest, "填空题"), 3)
        fill.textNode.text = "中国的首都是____"
        addKey(fill, "北京")
        notes.appendNote(fill.testId, "填空批注")
        Dim judge = JudgeTest.creatNew(tp.themes.appendTheme(TestClassEnum.judgeTest, "判断题"), 1)
        judge.textNode.text = "地球是圆的"
        addKey(judge, "1")
        Dim answer = AnswerTest.creatNew(tp.themes.appendTheme(TestClassEnum.answer, "问答题"), 10)
        answer.textNode.text = "简述光合作用"
        ' Essay, flow and upload questions get no key, so their ids are recorded by hand and their
        ' 10, 4 and 5 points stay out of the full score.
        ids(TestClassEnum.answer) = answer.testId
        notes.appendNote(answer.testId, "问答批注")
        Dim choice = TestChoice.creatNew(tp.themes.appendTheme(TestClassEnum.ChoiceTest, "选择题"), 2)
        choice.choices.choices = {"甲", "乙"}
        addKey(choice, "a")
        Dim read = tp.themes.appendTheme(TestClassEnum.readTest, "阅读题")
        read.getText.text = "短文"
        ' This judge question sits in the reading theme's own themes, yet its key goes into the
        ' same top-level key list, adding the last 1 to the full score.
        addKey(JudgeTest.creatNew(read.themes.appendTheme(TestClassEnum.judgeTest, "阅读判断"), 1), "0")
        Dim vr = VRFlowTest.creatNew(tp.themes.appendTheme(TestClassEnum.VRFlow, "流程题"), 4)
        Assert.Equal(0, vr.stepCount)
        vr.stepCount = 3
        ids(TestClassEnum.VRFlow) = vr.testId
        ids(TestClassEnum.upload) = UploadTest.creatNew(tp.themes.appendTheme(TestClassEnum.upload, "上交题"), 5).testId
        ' Adds a tenth theme with a random draw of 3 questions at 2 points each, read back as
        ' total 3 and totalScore 6.
        RanTest.creatNew(tp.themes.appendTheme(TestClassEnum.singleTest, "随机题"), 2, 1, 7, 5, 3)
        Dim msg As String = Nothing
        Assert.True(tp.save(msg), msg)
        Return tp
    End Function

    <Fact>
    Public Sub SavedPaperReloadsWithItsQuestionsKeysAndNotes()
        buildPaper()
        ' Reads a new instance from the file, so every assert below checks what save wrote.
        Dim tp = TestPaper.getInstanc(file)
        Assert.Equal("期中考试", tp.title)
        Assert.Equal({"单选题", "多选题", "填空题", "判断题", "问答题", "选择题", "阅读题", "流程题", "上交题", "随机题"},
                     Enumerable.Range(0, tp.themes.count).Select(Function(i) tp.themes.itemOf(i).themeExplication))
        ' Nine questions: the eight top-level ones plus the judge inside the reading theme; the
        ' random draw adds none.
        Assert.Equal(9, tp.tests.count)
        ' checkpaper 的取题方式
        Dim fill = tp.getTestById(ids(TestClassEnum.fillTest))
        ' The lookup by fillTest works only because addKey stored the id under t.TestClass, so 填空题
        ' is expected to equal fillTest.
        Assert.Equal(TestClassEnum.填空题, fill.TestClass)
        Assert.Equal("中国的首都是____", fill.convertToFillTest.textNode.text)
        Assert.Equal("简述光合作用", tp.getTestById(ids(TestClassEnum.answer)).convertToAnswerTest.textNode.text)
        Assert.Equal({"1", "2", "3"}, tp.getTestById(ids(TestClassEnum.singleTest)).convertToSingleTest.choices.choices)
        Assert.Equal({"2", "4", "5"}, tp.getTestById(ids(TestClassEnum.mulTest)).convertToMulTest.choices.choices)
        Assert.Equal({"甲", "乙"}, tp.getTestById(ids(TestClassEnum.ChoiceTest)).convertToChoiceTest.choices.choices)
        Assert.Equal("地球是圆的", tp.getTestById(ids(TestClassEnum.judgeTest)).convertToJudgeTest.textNode.text)
        Assert.Equal(3, tp.getTestById(ids(TestClassEnum.VRFlow)).convertToVRFlowTest.stepCount)
        Assert.NotNull(tp.getTestById(ids(TestClassEnum.upload)).convertToUploadTest)
        Dim read = tp.themes.itemOf(6)
        Assert.Equal("短文", read.getText.text)
        Assert.Equal(TestClassEnum.judgeTest, read.themes.itemOf(0).tests.itemOf(0).TestClass)
        Assert.Equal(6D, tp.ranTests.itemOf(0).totalScore)
        Assert.Equal("北京", tp.getKeys.getKeyById(fill.testId).keyValue)
        Assert.Equal(3D, tp.getKeys.getKeyById(fill.testId).score)
        Assert.Equal("问答批注", tp.getNotes.getNoteById(ids(TestClassEnum.answer)).noteValue)
        ' 总分 = 顶层答案分 (2+2+3+1+2+1) + 随机题 6
        Assert.Equal(17D, CDec(tp.fullScoreNode.fullScore))
    End Sub

    <Fact>
    Public Sub RemoveTestDropsItsKeyAndNote()
        buildPaper()
        Dim tp = TestPaper.getInstanc(file)
        Dim fillId = ids(TestClassEnum.fillTest)
        ' Removing the fill question must also drop its key and note once saved and reloaded,
        ' while other questions' keys and notes remain.
        Assert.True(tp.removeTest(fillId))
        Assert.True(tp.save(Nothing))
        tp = TestPaper.getInstanc(file)
        Assert.Null(tp.getTestById(fillId))
        Assert.Null(tp.getKeys.getKeyById(fillId))
        Assert.Null(tp.getNotes.getNoteById(fillId))
        Assert.NotNull(tp.getKeys.getKeyById(ids(TestClassEnum.singleTest)))
        Assert.NotNull(tp.getNotes.getNoteById(ids(TestClassEnum.answer)))
    End Sub

    <Fact>
    Public Sub WordExportStartsWithTheTitle()
        buildPaper()
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs parent folders from the test output until the one holding WebExam.sln, to reach
        ' the site's Word template.
        Do Until System.IO.File.Exists(Path.Combine(root, "WebExam.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        ' paperlist 的导出方式
        Dim stream = TestPaper.getInstanc(file).getWord2007Stream(Path.Combine(root, "WebExamWeb", "data", "wordModel", "Doc1.docx"))
        ' Resets the position so the package is read from its start.
        stream.Position = 0
        Using doc = WordprocessingDocument.Open(stream, False)
            Dim paras = doc.MainDocumentPart.Document.Body.Elements(Of W.Paragraph)().Select(Function(p) p.InnerText).ToList()
            Assert.Equal("期中考试", paras(0))
            Assert.Equal("1.单选题", paras(1))
            ' 段落与字的属性按架构的次序排列（缩进在对齐前，字体在粗体前），Word 才打得开
            Assert.Empty(New DocumentFormat.OpenXml.Validation.OpenXmlValidator().Validate(doc))
        End Using
    End Sub

    ''' <summary>Theme.ranTests 只取本大题下的随机题。</summary>
    <Fact>
    Public Sub ThemeListsItsRanTests()
        buildPaper()
        Dim tp = TestPaper.getInstanc(file)
        ' Index 9 is the 随机题 theme, the only one given a random draw in buildPaper.
        Assert.Equal(1, tp.themes.itemOf(9).ranTests.count)
        Assert.Equal(3, tp.themes.itemOf(9).ranTests.itemOf(0).total)
    End Sub

    ''' <summary>storage_listc 存填空题答案：一组可互换的答案对应多个空。</summary>
    <Fact>
    Public Sub FillKeyWithAlternativeGroup()
        ' The fill key scores 6 over three blanks: blank 0 takes a, and group g answers blanks 1
        ' and 2 with x and y in either order.
        Dim k = KeyPaper.creatNew("").keys.appendKey()
        k.score = 6
        k.appendKey(True, 2).keyValue = "a"
        k.children(0).forKey = New List(Of Integer) From {0}
        Dim g = k.appendKey(True, 2)
        g.scoreMode = Key.scoreModeEnum.averaget
        g.forKey = New List(Of Integer) From {1, 2}
        g.appendKey(True, 2).keyValue = "x"
        g.appendKey(True, 2).keyValue = "y"
        ' getStandedKey gives one entry per blank index, so both blanks of the group come back as
        ' the joined alternatives x,y.
        Dim std = k.getStandedKey()
        Assert.Equal("a", std(0))
        Assert.Equal("x,y", std(1))
        Assert.Equal("x,y", std(2))
        ' The test expects getStandedKey to switch the group's scoring from averaget to all.
        Assert.Equal(Key.scoreModeEnum.all, g.scoreMode)
    End Sub

    ''' <summary>题库的题只有一个选项时：选择题仍留两个选项，多出的那个为空。</summary>
    <Fact>
    Public Sub FewerChoicesThanTwoLeaveTheSecondEmpty()
        Dim choices = TestSingle.creatNew(TestPaper.creatNew(file).themes.appendTheme(TestClassEnum.singleTest, "单选题"), 2).choices
        choices.choices = {"1", "2", "3"}
        ' Setting one choice after three leaves two entries, the second empty, rather than keeping
        ' the old 2 and 3.
        choices.choices = {"唯一"}
        Assert.Equal({"唯一", ""}, choices.choices)
    End Sub

    ''' <summary>只给文件名（如默认的答案文件名）时存在当前目录；文件夹建不成时抛出，不装作已存好。</summary>
    <Fact>
    Public Sub SaveToABareFileNameOrToAFolderThatCannotBeMade()
        Dim name = "belvotia-" & Guid.NewGuid().ToString("N")
        Try
            ' A bare relative name, so the paper, keys and notes files land in the current
            ' directory; the Finally removes all three.
            Dim tp = TestPaper.creatNew(name & ".xml")
            tp.getKeys.appendKey(True, 1).id = "1"
            tp.getNotes.appendNote("1", "批注")
            Assert.True(tp.save(Nothing))
            ' The keys file name is the paper name with .k.xml instead of .xml, the notes file
            ' with .n.xml.
            Assert.Equal("1", KeyPaper.getInstanc(name & ".k.xml").keys.getKeyById("1").id)
            Assert.True(System.IO.File.Exists(name & ".n.xml"))
        Finally
            For Each ext In {".xml", ".k.xml", ".n.xml"}
                System.IO.File.Delete(name & ext)
            Next
        End Try
        Directory.CreateDirectory(dir)
        ' A plain file named block occupies the path where the save needs a folder, so making the
        ' folder fails; ThrowsAny accepts any IOException subtype.
        System.IO.File.WriteAllText(Path.Combine(dir, "block"), "")
        Assert.ThrowsAny(Of IOException)(Sub() KeyPaper.creatNew(Path.Combine(dir, "block", KeyPaper.defaultKeyFileName)).save())
        Assert.ThrowsAny(Of IOException)(Sub() NotePaper.creatNew(Path.Combine(dir, "block", NotePaper.defaultNoteFileName)).save())
    End Sub

    ''' <summary>
    ''' savepaper 的 processRichText：富文本中的文件拷进试卷旁的 other 并改指那里，成对的元素每个都处理；
    ''' 网址与找不到的文件不改。
    ''' </summary>
    <Fact>
    Public Sub RichTextTakesEachFoundFileAndKeepsOtherLinks()
        Directory.CreateDirectory(dir)
        System.IO.File.WriteAllText(Path.Combine(dir, "a.swf"), "a")
        System.IO.File.WriteAllText(Path.Combine(dir, "b.swf"), "b")
        ' Two embeds point at files that exist under dir, the image at a relative path that does
        ' not.
        Dim rich = String.Format("<embed src=""{0}/a.swf""></embed><embed src=""{0}/b.swf""></embed><img src=""lost/x.png"" />", dir)
        Dim expected = "<embed src=""other/a.swf""></embed><embed src=""other/b.swf""></embed><img src=""lost/x.png"" />"
        ' 标准试卷：试卷的文字与流程题的 object
        Dim tp = TestPaper.creatNew(Path.Combine(dir, "tp", "testpaper.xml"))
        Dim t = tp.getText()
        t.isPlainText = False
        t.text = rich
        Dim vr = VRFlowTest.creatNew(tp.themes.appendTheme(TestClassEnum.VRFlow, "流程题"), 4)
        vr.objectFile = "http://www.example.com/c.swf"
        tp.processRichText()
        ' No explicit save is called: the test expects processRichText itself to write the paper
        ' to its file.
        tp = TestPaper.getInstanc(tp.fileName)
        Assert.Equal(expected, tp.getText.text)
        Assert.Equal("http://www.example.com/c.swf", tp.getTestById(vr.testId).convertToVRFlowTest.objectFile)
        ' Checking the second embed's copy shows that each element of the pair was processed, not
        ' only the first.
        Assert.Equal("b", System.IO.File.ReadAllText(Path.Combine(dir, "tp", "other", "b.swf")))
        ' 整页试卷
        Dim wp = WholePaper.creatNew(Path.Combine(dir, "wp", "testpaper.xml"))
        Dim node As Xml.XmlElement = wp.getXMLDoc.SelectSingleNode("//text")
        ' WholePaper's text is edited directly in its XML, with plain set to 0 so it is treated as
        ' rich text.
        node.SetAttribute("plain", "0")
        node.InnerText = rich
        wp.processRichText()
        Assert.Equal(expected, WholePaper.getInstanc(wp.fileName).getXMLDoc.SelectSingleNode("//text").InnerText)
        Assert.Equal("b", System.IO.File.ReadAllText(Path.Combine(dir, "wp", "other", "b.swf")))
    End Sub
End Class
