' Shows a paged list of tests for the subject named by the subjectid query value, filtered by the
' keyword and degree drop-downs. On first load it shows the subject name, fills the keyword list
' and binds page one; after that, the pager and the OK button only rebind. Every bind reads
' subjectid and both filters again, so a new filter applies on the next page change even before OK
' is pressed.
Imports System.Data
Imports WebExam.BLL
Imports WebExam.DAL
Imports WebExam.WebControls.WebMsg

Imports WebExam.WebControls.Pagers

Partial Public Class paper_listb
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Rows per page, passed to the pager on each bind.
    ''' </summary>
    Dim pageSize As Integer = 10

    Private Sub displayMsg(ByVal msg As String)
        WebMsg1.displayMsg(msg, WebExam.WebControls.WebMsg.iconType.Information, Nothing, WebExam.WebControls.WebMsg.buttonType.OK)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            Dim subjectid As Int64 = CType(Request.QueryString("subjectid"), Int64)
            Dim subject As WebExam.BLL.SubjectSystem
            subject = WebExam.BLL.SubjectSystem.getInstance(subjectid)
            ' An unknown subject leaves the keyword list empty and binds nothing.
            If subject Is Nothing Then
                Exit Sub
            End If
            Me.L_subjectName.Text = subject.fullName
            Dim reader As IDataReader
            reader = WebExam.DAL.TestKeyWordTable.getBySubject(subjectid)
            Dim li As ListItem
            While reader.Read() = True
                ' Column 0 is the keyword id, used as the item value, and column 1 is the text
                ' shown.
                li = New ListItem(reader.GetString(1), CStr(reader.GetInt64(0)))
                Me.D_keyPoint.Items.Add(li)
            End While
            If Not reader Is Nothing Then
                reader.Close()
            End If

            bound(1)

            PageNumbersPager1.CurrentPageNumber = 1
        End If
    End Sub


#Region "数据读取与绑定"
    Protected Sub PageNumbersPager1_PageNumberChanged(ByVal sender As Object, ByVal e As WebExam.WebControls.Pagers.PageNumberChangedEventArgs) Handles PageNumbersPager1.PageNumberChanged
        bound(PageNumbersPager1.CurrentPageNumber)
    End Sub

    Protected Sub Btn_ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ok.Click
        ' A new filter restarts at page one, since the old page number may exceed the new page
        ' count.
        bound(1)
    End Sub

#End Region
    Private Sub bound(ByVal pageNumber As Integer)
        PageNumbersPager1.bind(ListView1, DAL.T1Table.getTests(CLng(Request.QueryString("subjectid")), CLng(D_keyPoint.SelectedValue), CInt(D_dgree.SelectedValue)).DefaultView, pageNumber, pageSize)
    End Sub
End Class
