' Sets up the storage edit page: on the first request it reads subjectId and class from the query
' string, points testsPane at lista.aspx with that subject id for class "a" or any unlisted class,
' leaves ContentUrl unset for "b", and collapses LeftPane. FillTabStrip appends four tabs whose
' captions use the tab count after each Add, giving "Root Tab 1" to "Root Tab 4" on an empty
' strip.
Partial Class storage_edit
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Dim subjectid As String = Request.QueryString("subjectId")
            Dim testClass As String = Request.QueryString("class")
            Select Case testClass
                Case "a"
                    testsPane.ContentUrl = "lista.aspx?subjectid=" & subjectid
                Case "b"

                Case Else
                    testsPane.ContentUrl = "lista.aspx?subjectid=" & subjectid
            End Select
            LeftPane.Collapsed = True
        End If

    End Sub



    Private Sub FillTabStrip(ByVal tabStrip As Telerik.Web.UI.RadTabStrip)
        For i As Integer = 0 To 3
            Dim tab As New Telerik.Web.UI.RadTab()
            tabStrip.Tabs.Add(tab)
            tab.Text = "Root Tab " & tabStrip.Tabs.Count
        Next
    End Sub
End Class
