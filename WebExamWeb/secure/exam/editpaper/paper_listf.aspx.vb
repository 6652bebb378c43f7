' Pages through one subject's tests ten at a time, narrowed by the keyword and degree drop-downs.
' Only the first request resolves the subject, fills the keyword list from a reader and binds page
' 1. After that, the OK button and the pager rebind via bound, which rebuilds the query from the
' query string and the current selections.
Imports WebExam.Resources
Imports WebExam.BLL
Imports WebExam.DAL

Partial Public Class paper_listf
    Inherits System.Web.UI.Page
    Private Sub displayMsg(ByVal msg As String)
        WebMsg1.displayMsg(msg, WebExam.WebControls.WebMsg.iconType.info, Nothing, WebExam.WebControls.WebMsg.buttonType.ok)
    End Sub
    ''' <summary>
    ''' Rows per page, passed to the pager on every bind.
    ''' </summary>
    Private pageSize As Integer = 10
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.Page.IsPostBack Then
            Dim subjectId As Long = CLng(Request.QueryString("subjectid"))
            Dim subject = SubjectSystem.getInstance(subjectId)
            If Not subject Is Nothing Then
                L_subjectName.Text = subject.fullName
                Dim dr = TestKeyWordTable.getBySubject(subjectId)
                While dr.Read()
                    Dim item = New ListItem(dr.GetString(1), dr.GetInt64(0))
                    D_keyPoint.Items.Add(item)
                End While
                If Not dr Is Nothing Then
                    ' The reader is closed once the keyword list is filled, before bound runs.
                    dr.Close()
                End If

                bound(1)
                PageNumbersPager1.CurrentPageNumber = 1

            End If

        End If

    End Sub

    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        ' Rebinds using the pager's CurrentPageNumber rather than anything in the event arguments.
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        bound(1)
    End Sub
    Private Sub bound(ByVal pageNumber As Integer)
        PageNumbersPager1.bind(ListView1, DAL.T5Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
