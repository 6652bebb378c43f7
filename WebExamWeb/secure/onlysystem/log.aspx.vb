' Shows the application log in pages of 20 rows, newest first, together with the number of users
' online, and deletes log entries based on a date typed into TB_start. Each page stores the dates
' of its first and last rows in ViewState, and the next and previous buttons continue from those
' dates.
Partial Class secure_onlysystem_log
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The first column of each page table holds the entry date that paging relies on.
    ''' </summary>
    Const dateIndex As Integer = 0
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            Literal2.Text = BLL.User.Membership.GetNumberOfUsersOnline()
            TB_start.Text = Now.ToShortDateString
            bound(True, Now)
        End If

    End Sub

    Protected Sub LB_next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_next.Click
        ' If no page has held rows yet, ViewState("min") is Nothing and CDate gives the default
        ' date.
        Dim value As Date = CDate(ViewState("min"))
        bound(True, value)
    End Sub

    Protected Sub LB_pre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_pre.Click
        Dim value As Date = CDate(ViewState("max"))
        bound(False, value)
    End Sub


    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim min As Date
        Try
            min = CDate(TB_start.Text)
        Catch ex As Exception
            ' An unparsable date deletes nothing and leaves the grid as it was.
            Return
        End Try
        DAL.LogTable.delete(min)
        bound(True, Now)
    End Sub

    ''' <summary>一页日志（20 条，新的在前）：forward 为真时早于 from，否则晚于 from；本页最晚、最早的时间记为 max、min 供翻页。</summary>
    Private Sub bound(ByVal forward As Boolean, ByVal from As Date)
        Dim t As Data.DataTable = DAL.LogTable.getPage(forward, from, 20)
        ' An empty page keeps the earlier max and min, so paging past either end still starts from
        ' the last non-empty page.
        If t.Rows.Count > 0 Then
            ViewState("max") = t.Rows(0)(dateIndex)
            ViewState("min") = t.Rows(t.Rows.Count - 1)(dateIndex)
        End If
        GridView1.DataSource = t
        GridView1.DataBind()
    End Sub

End Class
