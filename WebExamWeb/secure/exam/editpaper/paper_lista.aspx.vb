' Lists the tests of one subject, filtered by key point and difficulty and shown ten per page. The
' first load shows the subject name, fills the key-point dropdown from a data reader, and binds
' page 1. Paging and the OK button both go through bound, which reads the subject id from the
' query string again on every call.
Imports WebExam.BLL
Imports WebExam.DAL
Partial Class paper_lista
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Rows per page passed to the pager on each bind.
    ''' </summary>
    Private pageSize As Int32 = 10
    Private Sub displayMsg(ByVal msg As String)
        WebMsg1.displayMsg(msg, WebControls.WebMsg.iconType.error, Nothing, WebControls.WebMsg.buttonType.ok)
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            Dim iSubjectId As Int64 = Request.QueryString("subjectid")
            Dim subject As SubjectSystem = SubjectSystem.getInstance(iSubjectId)
            If subject IsNot Nothing Then


                L_subjectName.Text = subject.fullName

                Dim dr As System.Data.IDataReader

                dr = TestKeyWordTable.getBySubject(iSubjectId)
                Dim li As ListItem

                Do While dr.Read()
                    ' Column 1 is the display text and column 0 the numeric id, which becomes the
                    ' item's value.
                    li = New ListItem(dr.GetString(1), dr.GetInt64(0))
                    D_keyPoint.Items.Add(li)
                Loop
                If dr IsNot Nothing Then dr.Close()

                bound(1)
                PageNumbersPager1.CurrentPageNumber = 1
            End If


        End If


    End Sub
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        With PageNumbersPager1
            bound(.CurrentPageNumber)
        End With
    End Sub

 
    ''' <summary>
    ''' A new filter choice starts again from page 1, since the old page number may no longer exist.
    ''' </summary>
    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        bound(1)
    End Sub
 
    Private Sub bound(ByVal pageNumber As Integer)
        ' The key-point and difficulty values must parse as numbers, and the subject id must still
        ' be in the query string.
        PageNumbersPager1.bind(ListView1, DAL.T0Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
