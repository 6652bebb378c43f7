' Shows the current user's papers in GridView1 and handles each row's actions. RowDataBound turns
' the paper id in cell 0 into links for editing, creating an exam, copying to the exercise depot
' through the client function creatEx, and loading the paper. RowCreated adds a delete
' confirmation to the link in cell 7. The word command streams a .docx built from the user's
' testpaper.xml. RowDeleting removes the paper and then its script folder. Btn_toEx adds an
' exercise from the posted ids. boundPaper binds the grid on first load and after a delete.
Imports System.Web.UI.WebControls
Imports BelvoTia.TestPaperSystem
Imports WebExam.WebControls.Pagers
Imports System.Data
Imports WebExam.Common
Imports WebExam.BLL
Imports WebExam.UI
Imports System.IO

Partial Class secure_editpaper_paperlist
    Inherits PageBase


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            boundPaper()
        End If
    End Sub
    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles GridView1.RowCommand
        If e.CommandName = "word" Then
            ' CommandArgument holds the row index; cell 0 carries the paper id, the same column
            ' RowDataBound and RowDeleting read.
            Dim id As Long = CType(GridView1.Rows(e.CommandArgument).Cells(0).Text, Long)
            Dim LocalPaperScriptPath = Configuration.myPaperScriptPath(Page.User.Identity.Name)
            Dim paperFile = IO.Path.Combine(LocalPaperScriptPath, CType(id, String))
            paperFile = IO.Path.Combine(paperFile, "testpaper.xml")
            If IO.File.Exists(paperFile) Then
                Dim pp As TestPaper = TestPaper.getInstanc(paperFile)
                ' The paper is rendered into a Word document based on the Doc1.docx template under
                ' the application's data folder.
                Dim stream As MemoryStream = pp.getWord2007Stream(Configuration.appRoot & "data\wordModel\Doc1.docx")
                Page.Response.ClearHeaders()
                ' The title is URL-encoded so that it can be used as the download filename.
                Page.Response.AddHeader("content-disposition", String.Format("attachment; filename={0}.docx", Page.Server.UrlEncode(pp.title)))
                Page.Response.ClearContent()
                Page.Response.ContentEncoding = System.Text.Encoding.UTF8
                Page.Response.ContentType = "application/vnd.ms-word.document.12"
                ' The stream is rewound before its whole length is copied to the response in one
                ' read.
                stream.Position = 0
                Dim pBinaryWriter As New System.IO.BinaryWriter(Page.Response.OutputStream)
                Dim binaryReader As New System.IO.BinaryReader(stream)
                pBinaryWriter.Write(binaryReader.ReadBytes(CType(stream.Length, Integer)))
                binaryReader.Close()
                pBinaryWriter.Close()
                stream.Close()

                ' Flushing and closing the response sends only the file, without the page markup
                ' that would follow.
                Page.Response.Flush()
                Page.Response.Close()

            Else

                Master.displayMsg(Resources.globalization.fileNotExists)
            End If

        End If
     
    End Sub

    Protected Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
        Select Case e.Row.RowType
            Case DataControlRowType.DataRow

                ' Cell 7 must hold the delete LinkButton as its first control, or the cast fails.
                Dim del As TableCell = e.Row.Cells(7)
                Dim ib_delete As LinkButton = CType(del.Controls(0), LinkButton)
                Utilities.ClientAPI.AddButtonConfirm(ib_delete, Resources.globalization.confirmDelete)
        End Select

    End Sub

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound

        Select Case e.Row.RowType
            Case DataControlRowType.DataRow
                Dim id As String = e.Row.Cells(0).Text
                'edit
                Dim edit As HyperLink = CType(e.Row.Cells(2).Controls(0), HyperLink)
                edit.NavigateUrl = String.Format("loadpaper.aspx?paperid={0}&edit=1", id)
                ' Using the id as the link target opens each paper in its own named window.
                edit.Target = id
                'toexam
                Dim newExams As HyperLink = CType(e.Row.Cells(3).Controls(0), HyperLink)
                newExams.NavigateUrl = String.Format("../manageexam/newexam.aspx?paperid={0}", id)
                'todepot
                Dim todepot As HyperLink = CType(e.Row.Cells(4).Controls(0), HyperLink)
                todepot.NavigateUrl = String.Format("javascript:creatEx({0})", id)
                Dim toword As HyperLink = CType(e.Row.Cells(5).Controls(0), HyperLink)
                toword.NavigateUrl = String.Format("loadpaper.aspx?paperid={0}", id)
        End Select
    End Sub

    Protected Sub GridView1_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles GridView1.RowDeleting
        Dim id As Long = CType(GridView1.Rows(e.RowIndex).Cells(0).Text, Long)
        Dim msg As String = Nothing
        Dim s As WebExam.BLL.PaperSystem = WebExam.BLL.PaperSystem.getInstance(id)
        ' Cancelling stops the grid's own delete; the paper is removed through delPaper, and the
        ' grid is rebound only when that succeeds.
        e.Cancel = True
        If s Is Nothing Then Return
        If s.delPaper(Me.getUserId, msg) Then
            'del paper file
            Dim paperdir = IO.Path.Combine(Configuration.myPaperScriptPath(Me.User.Identity.Name), CStr(id))
            Try
                ' The folder is removed with its contents; any error is caught, so the grid is
                ' still rebound.
                If IO.Directory.Exists(paperdir) Then IO.Directory.Delete(paperdir, True)
            Catch ex As Exception

            End Try
            boundPaper()
        End If

    End Sub

    Protected Sub Btn_toEx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_toEx.Click
        Dim s_paperId = Page.Request.Form("TB_paperId")
        Dim paperId As Long
        Dim toSubject = Page.Request.Form("TB_toSubject")
        ' Both form fields must be present, otherwise the click does nothing.
        If String.IsNullOrEmpty(s_paperId) OrElse String.IsNullOrEmpty(toSubject) Then
            Return
        End If
        paperId = CLng(s_paperId)
        Dim subId As Long = CLng(toSubject)
        Dim msg As String = Nothing
        Dim exlink As String = Nothing
        If BLL.Exercise.add(Me.getUserId, paperId, subId, exlink, msg) Then
            ' On success the returned exlink is shown as a link that opens in a new window.
            Master.displayMsg("<a href='" & exlink & "' target='_blank'>" & Resources.globalization.success & "</a>")

        Else
            Master.displayMsg(msg)
        End If

    End Sub
    Private Sub boundPaper()
        GridView1.DataSource = PaperSystem.myList(Me.getUserId)
        GridView1.DataBind()
    End Sub
End Class
