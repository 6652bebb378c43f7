/*
 * Loads a Word document from disk into an in-memory package, adds formatted paragraphs for a
 * title, numbered headings, plain text, judgement questions and multiple-choice questions, then
 * writes the result to a file or hands back the stream. The constructor copies the file's bytes
 * into bufferStream and opens the package on that stream, so every edit stays in memory until the
 * package is closed. All public generators share one private GenerateParagraph builder and add its
 * output to the shared body. saveAs or getStream must come last, because both close the package.
 */
using System;
using System.Text;
using System.Resources;
using System.IO;

using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;

public class word
{
    /// <summary>
    /// Holds the full package bytes; the source file is closed once they are copied here, so it is
    /// never changed.
    /// </summary>
    private MemoryStream bufferStream = null;
    private WordprocessingDocument myDoc;
    private Body body;
    public word(string sourceDocName)
    {
        FileStream fileall = new FileStream(sourceDocName, System.IO.FileMode.Open, System.IO.FileAccess.Read);//创建文件流对象并打开文件
        BinaryReader reader = new BinaryReader(fileall);            //创建对象 指定读取字节数据的流
        Byte[] docBytes = new Byte[fileall.Length];
        for (long i = 0; i < fileall.Length; ++i)
        {
            docBytes[i] = reader.ReadByte();//将文件数据读入字节数组
        }
        bufferStream = new MemoryStream();
        //创建缓冲流对象，将字节数组的内容写入缓冲
        bufferStream.Write(docBytes, 0, docBytes.Length);
        reader.Close();                              //关闭流
        fileall.Close();
        
        // Opened editable on the memory stream, so changes are written back into bufferStream
        // rather than the source file.
        myDoc = WordprocessingDocument.Open(bufferStream, true);// 打开Word文档
        body = myDoc.MainDocumentPart.Document.Body;
    }
    public void saveAs(string destDocName)
    {
        if (File.Exists(destDocName))
        {
            File.Delete(destDocName);
        }
        FileStream fileall = new FileStream(destDocName, System.IO.FileMode.CreateNew);//创建
        BinaryWriter writer = new BinaryWriter(fileall);            //创建文件写入对象

        // Closing the package first flushes pending edits into bufferStream; calling ToArray
        // before this would write the unmodified bytes.
        myDoc.Close();
        writer.Write(bufferStream.ToArray());//写入，写入对象已经在 myDoc构造函数打开时传入了bufferStream数组。
        // After this the object cannot be edited or saved again, since both the package and its
        // stream are closed.
        bufferStream.Close();                       //关闭支持写入的流
        writer.Close();
        fileall.Close();

    }
    public MemoryStream getStream()
    {
        // Closes the package so bufferStream holds the finished document, which leaves the
        // instance unusable for further edits.
        myDoc.Close();
        return bufferStream;
    }
    public Paragraph GenerateTitle(string txt)
    {
        //标题
        Paragraph titleParagraph = GenerateParagraph(txt, "32", JustificationValues.Center, true, "黑体",0,0);

        // Inserted at index 0 so the title precedes content appended earlier, unlike the other
        // generators.
        body.InsertAt(titleParagraph,0);
        return titleParagraph;
    }

    public Paragraph GenerateTheme(int number,string txt)
    {
        var themeParagraph =GenerateParagraph(GenerateThemeNumber(number)+txt, "21", JustificationValues.Left, true, "黑体",0,0);

        body.Append(themeParagraph);
        return themeParagraph;
    }
    public Paragraph GenerateTest(int number,string txt)
    {
        // Indent values are in hundredths of a character, so 200 indents the first line by two
        // characters.
        var testParagraph = GenerateParagraph(GenerateTestNumber(number) + txt, "21", JustificationValues.Left, false, "宋体", 200, 0);
        body.Append(testParagraph);
        return testParagraph;
    }
    public Paragraph GenerateText(string txt)
    {

        var paragraph = GenerateParagraph(txt, "21", JustificationValues.Left, false, "宋体", 200, 0);
        body.Append(paragraph);
        return paragraph;
    }
    public Paragraph GenerateParagraph()
    {
        var paragraph = new Paragraph();
        body.Append(paragraph);
        return paragraph;
    }
    public Paragraph GenerateJudgeTest(int number,string txt)
    {
        // The "(    )" prefix leaves a blank in front of the number for the answer to be written
        // in.
        var testParagraph = GenerateParagraph("(    )" + GenerateTestNumber(number) + txt, "21", JustificationValues.Left, false, "宋体", 200, 0);
        body.Append(testParagraph);
        return testParagraph;
    }

    public void GenerateSelectTest(int number,string txt,params string[] choices)
    {
        var testParagraph = GenerateParagraph("(    )" + GenerateTestNumber(number) + txt, "21", JustificationValues.Left, false, "宋体", 200, 0);
        body.Append(testParagraph);
        int chi = 0;
        foreach (string choice in choices){
            // Letters come from the running index: chi 0 gives "A.", chi 2 gives "C."; each choice
            // is a separate paragraph indented five characters.
            Paragraph paragraph = GenerateParagraph((char)(65 + chi) + "." + choice, "21", JustificationValues.Left, false, "宋体",-100,500);
            body.Append(paragraph);
            chi++;
        }
    }
    public void GenerateChoiceTest(int number, params string[] choices)
    {
        // With no choices the loop never runs and nothing, not even the number, is added.
        int chi = 0;
        bool first = true;
        foreach (string choice in choices)
        {
            if (first)
            {
                // The first choice shares the paragraph carrying the blank and the question
                // number.
                Paragraph paragraph = GenerateParagraph("(    )" + GenerateTestNumber(number) + (char)(65+chi)+"."+choice, "21", JustificationValues.Left, false, "宋体", 200, 0);
                body.Append(paragraph);
                first = false;
            }
            else
            {
                // Later choices are indented six characters so they line up beneath the first
                // choice's text.
                Paragraph paragraph = GenerateParagraph((char)(65 + chi) + "." + choice, "21", JustificationValues.Left, false, "宋体", -100, 600);
                body.Append(paragraph);
            }
            chi++;
        }
    }
    static bool IsQuanJiao(char c)
    {
        // True when the character encodes to exactly two bytes under the platform's default
        // encoding.
        if (Encoding.Default.GetByteCount(c.ToString()) == 2)
            return true;
        else
            return false;
    }
    private static string GenerateThemeNumber(int number)
    {
        return number.ToString() + ".";
    }
    private static string GenerateTestNumber(int number)
    {
        return number.ToString() + ".";
    }

    /// <summary>
    /// Returns a detached paragraph with one run; callers decide where it goes in the body.
    /// </summary>
    private static Paragraph GenerateParagraph(string txt, string fontSize, JustificationValues justification, BooleanValue bold, string fontName,int firstLineChars,int leftChars)
    {
        Paragraph paragraph = new Paragraph();
        var paragraphProperties = new ParagraphProperties();

        Indentation indentation = new Indentation() { FirstLineChars = firstLineChars,LeftChars = leftChars};
                
        ParagraphMarkRunProperties paragraphMarkRunProperties =
            new ParagraphMarkRunProperties();
       // Indentation is appended before justification to keep the element order the
       // paragraph-properties schema expects.
       Justification justification1 = new Justification() { Val = justification };
       paragraphProperties.Append(indentation);
       paragraphProperties.Append(justification1);
        paragraphProperties.Append(paragraphMarkRunProperties);

        var run = new Run();
        RunProperties runProperties = new RunProperties();
        // The same font name is set for ASCII and East Asian text, so Latin and CJK characters
        // share one face.
        RunFonts runFonts1 = new RunFonts
        {
            Hint = FontTypeHintValues.EastAsia,
            Ascii = fontName,
            EastAsia = fontName
        };
        FontSize fontSize1 = new FontSize() { Val = fontSize };
        // Bold goes in after the fonts and before the size, following the order the run-properties
        // schema requires.
        runProperties.Append(runFonts1);
        if (bold)
        {
            Bold bold1 = new Bold();
            runProperties.Append(bold1);
        }
        runProperties.Append(fontSize1);

        var text = new Text(txt);

        run.Append(runProperties);
        run.Append(text);

        paragraph.Append(paragraphProperties);
        paragraph.Append(run);
        return paragraph;
    }
}
