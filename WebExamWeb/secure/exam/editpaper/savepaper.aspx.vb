Imports BelvoTia.KeyPaperSystem
Imports BelvoTia.TestPaperSystem
Imports WebExam.BLL

''' <summary>
''' 编辑试卷（secure/exam/editpaper/savepaper.aspx?paperid=）：编辑页（paperStyle/…/edit/ 与 edit.js）的一次修改（表单 op 及其值）
''' 用到当前用户自己的试卷上，保存试卷及其答案（.k.xml）与注释（.n.xml）。回应纯文本：成功时为 ok，否则为原因。
''' op：addTheme（class、explication，theme 给出时加在其中）、addTest（theme、testid 题库中的编号，可用逗号分隔多个、score）、
''' addRanTest（theme、total、score、level、kp）、text（theme 或 test 或都不给，text）、key（test、key，有子答案的填空题为子答案的 XML）、
''' removeTest（test）、removeRanTest（test）、removeTheme（theme）、save。
''' </summary>
Partial Public Class secure_editpaper_savepaper
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim p As PaperSystem = PaperSystem.getInstance(CLng(Request.QueryString("paperid")))
        ' If the paper is not found, this default is the reply. openFor may replace it with its
        ' own reason when it returns Nothing.
        Dim msg As String = Resources.globalization.fileNotExists
        Dim paper As ePaper = If(p Is Nothing, Nothing, p.openFor(User.Identity.Name, msg))
        Response.ContentType = "text/plain"
        ' apply runs only on a paper the current user could open. Otherwise the message from the
        ' lookup is written back.
        msg = If(paper Is Nothing, msg, apply(p, paper, Request.Form))
        ' 保存后 GetMyPaper.zip.aspx 缓存的 testpaper.zip 已旧，下次下载时重建
        If msg = "ok" Then IO.File.Delete(IO.Path.Combine(p.folder, "testpaper.zip"))
        Response.Write(msg)
        ' Response.End stops the page here, so the plain-text message is the whole response body.
        Response.End()
    End Sub

    Private Shared Function apply(ByVal p As PaperSystem, ByVal paper As ePaper, ByVal f As System.Collections.Specialized.NameValueCollection) As String
        Dim msg As String = Nothing
        ' The text op is applied before the type check, so it works on both whole papers and test
        ' papers.
        If f("op") = "text" Then PaperSystem.textOf(paper, f("theme"), f("test")).text = f("text")
        If TypeOf paper Is WholePaper Then
            CType(paper, WholePaper).processRichText()
            ' A whole paper accepts only the text op. Any other op does nothing to it and still
            ' gets ok.
            Return "ok"
        End If
        Dim tp As TestPaper = paper, keys As Keys = tp.getKeys(), notes = tp.getNotes()
        ' An empty theme field gives Nothing, which makes addTheme work on the paper's top-level
        ' themes.
        Dim theme As Theme = If(Len(f("theme")) > 0, tp.getThemeById(CInt(f("theme"))), Nothing)
        Select Case f("op")
            Case "addTheme"
                ' If appendTheme returns Nothing, the op stops here without saving.
                If If(theme Is Nothing, tp.themes(), theme.themes()).appendTheme(CInt(f("class")), f("explication")) Is Nothing Then Return Resources.globalization.dataerror
            Case "addTest"
                ' Each comma-separated bank id is appended with the same score, so testid "12,15"
                ' adds two tests. This op needs theme, which supplies the test class.
                For Each id As String In f("testid").Split(","c)
                    PaperSystem.appendBankTest(theme, keys, notes, theme.testClass, p.subjectId, CLng(id), CDec(f("score")))
                Next
            Case "addRanTest"
                RanTest.creatNew(theme, CDec(f("score")), CInt(f("level")), If(Len(f("kp")) > 0, CLng(f("kp")), -1), p.subjectId, CInt(f("total")))
            Case "key"
                Dim k As Key = keys.getKeyById(f("test"))
                If k Is Nothing Then
                    ' A test without a key gets a new one, built from the test's score and given
                    ' the test's id.
                    k = keys.appendKey(True, tp.getTestById(f("test")).score)
                    k.id = f("test")
                End If
                ' 填空题的答案每空一个子答案，交来的是其 XML（子答案的 key 元素）
                If k.keyValue Is Nothing Then k.outXmlNode.InnerXml = f("key") Else k.keyValue = f("key")
            Case "removeTest"
                tp.removeTest(f("test"))
            Case "removeRanTest"
                tp.removeRanTest(CLng(f("test")))
            Case "removeTheme"
                tp.removeTheme(theme)
        End Select
        ' The text and save ops go through processRichText instead of tp.save. Every other op
        ' saves, and if saving fails the save message is returned in place of ok.
        If f("op") = "text" OrElse f("op") = "save" Then
            tp.processRichText()
        ElseIf Not tp.save(msg) Then
            Return msg
        End If
        Return "ok"
    End Function
End Class
