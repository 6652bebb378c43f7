' Lists the tests of one subject a page at a time, filtered by key point and difficulty. The first
' load fills the key-point drop-down for the query-string subjectid and binds page 1. The pager
' and the OK button rebind through bound, which rereads subjectid and both filters on each call.
Imports System.Web.UI.WebControls
Imports WebExam.WebControls.Pagers
Imports WebExam.BLL
Imports System.Data

Partial Class paper_listc
    Inherits System.Web.UI.Page

    Private pageSize As Integer = 10
    Private Sub displayMsg(ByVal msg As String)
        Me.WebMsg1.displayMsg(msg)

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.Page.IsPostBack Then
            ' A non-numeric subjectid makes CLng throw; an unknown subject returns before anything
            ' is bound.
            Dim subjectid As Long = CLng(Me.Request.QueryString("subjectid"))
            Dim subject As SubjectSystem = SubjectSystem.getInstance(subjectid)
            If subject Is Nothing Then Return
            Me.L_subjectName.Text = subject.fullName
            Dim kr = DAL.TestKeyWordTable.getBySubject(subjectid)
            Dim li As ListItem
            While kr.Read
                ' Reader column 0 is the keyword id, used as the item value, and column 1 is its
                ' display text.
                li = New ListItem(kr.GetString(1), CStr(kr.GetInt64(0)))
                Me.D_keyPoint.Items.Add(li)
            End While
            If Not kr Is Nothing Then kr.Close()
            bound(1)
            PageNumbersPager1.CurrentPageNumber = 1
            
        End If

    End Sub
  
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(Me.PageNumbersPager1.CurrentPageNumber)
    End Sub
    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        bound(1)
    End Sub

  
    ''' <summary>
    ''' The OK button always restarts at page 1, because a new filter can leave fewer pages.
    ''' </summary>
    Private Sub bound(ByVal pageNumber As Integer)
        PageNumbersPager1.bind(ListView1, DAL.T2Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
