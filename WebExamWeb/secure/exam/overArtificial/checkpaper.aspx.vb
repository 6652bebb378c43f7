Imports WebExam
Imports WebExam.BLL
Imports WebExam.BLL.Exam
Imports WebExam.DAQ
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports BelvoTia.TestPaperSystem

Partial Class checkpaper
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Set by bound just before DataBind, and read by GridView1_RowDataBound during that bind to
    ''' reach the underlying DataRow. It holds data only for the current request.
    ''' </summary>
    Private table As DataTable
    ''' <summary>
    ''' Loads the examinee's paper file through the exam system and finds the test by id. Only
    ''' fill-in and answer tests yield text; other test classes leave it empty. Plain text goes into
    ''' the TextBox and anything else into the Label, so only one of the two controls ends up
    ''' visible.
    ''' </summary>
    Private Sub displayTest(ByVal examId As String, ByVal examinee As String, ByVal testId As String)
        Dim es As ExamSystem = ExamSystem.getExamSystem(examId)
        If es Is Nothing Then
            Exit Sub
        End If
        Dim pfile As String = es.getExamPaperFile(examinee)

        ' Both controls are cleared and hidden first, so a missing paper file or test leaves
        ' nothing from the previous question on screen.
        TB_test.Text = ""
        L_test.Text = ""
        TB_test.Visible = False
        L_test.Visible = False
        If Len(pfile) > 0 AndAlso IO.File.Exists(pfile) Then
            Dim tp As TestPaper = TestPaper.getInstanc(pfile)
            Dim t As Test = tp.getTestById(testId)
            If Not t Is Nothing Then
                Dim s As String = ""
                Select Case t.TestClass
                    Case TestClassEnum.填空题
                        s = t.convertToFillTest.textNode.text
                    Case TestClassEnum.问答题
                        s = t.convertToAnswerTest.textNode.text
                End Select

                If t.isPlainText Then
                    TB_test.Text = s
                    TB_test.Visible = True
                Else
                    L_test.Text = s
                    L_test.Visible = True
                End If

            End If
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then

            ' Preselects the test type from the "tx" query value. bound clears and refills the
            ' list on first load and reapplies "tx" only when that value exists.
            Dim t As String = Request.QueryString("tx")
            If Len(t) > 0 Then
                DropDownList1.SelectedValue = t
            End If
            bound(True, -1)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid for the current checker and test type, then returns the grid row
    ''' count, or 0 when the exam id or checker group is missing. In leader mode (RadioButton2) the
    ''' rows come from distributeExamineeKey. Otherwise they come from checkedTest_Next or
    ''' checkedTest_pre, relative to compareSn; callers pass -1 to start from the beginning.
    ''' </summary>
    Private Function bound(ByVal isNext As Boolean, ByVal compareSn As Integer) As Integer
        Dim examId As String = Request.QueryString("id")
        If examId = "" Or examId Is Nothing Then
            Return 0
        End If
        Me.L_examId.Text = examId
        Dim checkerGroupSn As Integer
        Dim isGroupLeader As Boolean
        Dim userId As String = Me.getUserId


        Dim tmpCheckerGroupSn As Integer? = CheckerGroupTable.getCheckerGroup(examId, userId, "")

        If Not tmpCheckerGroupSn.HasValue Then
            Return 0
        End If

        checkerGroupSn = tmpCheckerGroupSn.Value
        Dim t As New CheckPaper_Group(checkerGroupSn, examId)

        ' Checked counts are refreshed on every call. Totals and the type list are built only on
        ' first load, because they don't change while checking.
        lb_t2_checked.Text = t.getCheckedTestCount_fill.ToString
        lb_t4_checked.Text = t.getCheckedTestCount_answer.ToString

        If Not Page.IsPostBack Then

            Dim t2Count As Integer = t.getTestCount_fill
            Dim t4Count As Integer = t.getTestCount_answer

            lb_t2_total.Text = t2Count.ToString
            lb_t4_total.Text = t4Count.ToString
            DropDownList1.Items.Clear()
            If t2Count > 0 Then
                Dim i As New ListItem(Resources.globalization.testDesribe2, "c")

                DropDownList1.Items.Add(i)
            End If
            If t4Count > 0 Then
                Dim i As New ListItem(Resources.globalization.testDesribe4, "e")

                DropDownList1.Items.Add(i)
            End If
            ' Appending "" turns a missing "tx" value into an empty string, so FindByValue gets a
            ' string.
            If Not DropDownList1.Items.FindByValue(Request.QueryString("tx") & "") Is Nothing Then
                DropDownList1.SelectedValue = Request.QueryString("tx")
            End If

            Me.lbtotal.Text = (ExamineeListSystem.get_submitCount(examId)).ToString
        End If
        Dim allowMinSn As Integer
        Dim allowMaxsn As Integer
        ' "c" stands for fill-in tests and "e" for answer tests. The same codes select the key
        ' table here, in Button1_Click and in the role_paperChecker calls.
        Dim tp As Char = CChar(DropDownList1.SelectedValue)
        allowMinSn = 0
        allowMaxsn = 0
        Select Case tp
            Case "c"c
                ' Fills allowMinSn and allowMaxsn with the serial-number range this checker may
                ' page through. Both stay 0 for any other type.
                examineeKeyT2Table.getCheckedRange(examId, userId, allowMinSn, allowMaxsn, "")

            Case "e"c
                examineeKeyT4Table.getCheckedRange(examId, userId, allowMinSn, allowMaxsn, "")

        End Select

        Dim oc As New role_paperChecker(userId, examId)
        isGroupLeader = RadioButton2.Checked
        If isGroupLeader Then
            table = oc.distributeExamineeKey(tp)
        Else
            If isNext Then
                table = oc.checkedTest_Next(tp, compareSn)
            Else
                table = oc.checkedTest_pre(tp, compareSn)
            End If
        End If


        ' Drops the key and score columns added by an earlier bind, so only the four declared
        ' columns remain before the pairs are re-added.
        Do While GridView1.Columns.Count > 4
            Dim f As DataControlField = GridView1.Columns(GridView1.Columns.Count - 1)

            GridView1.Columns.Remove(f)
        Loop


        If table.Rows.Count > 0 Then

            Dim row As DataRow = table.Rows(0)
            ' The table has four fixed columns, then a Key{i}/Score{i} pair per scoring slot. For
            ' example, 10 columns give (10-4)\2 = 3 pairs. Row 0 supplies each Score{i} value,
            ' which is passed to the score column as its maximum.
            For i As Integer = 1 To (table.Columns.Count - 4) \ 2


                Dim colId As String = String.Format("Score{0}", i)
                Dim defScore As Decimal = CDec(row(colId))

                Dim colId_ic As String = String.Format("Key{0}", i)


                addCloumn(True, colId_ic, colId_ic, 0)
                addCloumn(False, colId, colId, defScore)


            Next
        End If
        ' TB_check is emptied before DataBind because GridView1_RowDataBound rebuilds it from the
        ' freshly bound rows.
        Me.TB_check.Text = ""
        Me.GridView1.DataSource = table
        Me.GridView1.DataBind()
        If isGroupLeader Then

            Me.LB_pre.Enabled = False
            Me.LB_next.Enabled = False

        Else
            Dim _min_sn, _max_sn As Integer
            _min_sn = 0
            _max_sn = 0
            ' Grid row 0 is the standard key, so examinee serial numbers come from row 1 through
            ' the last row. With only the key row, both bounds stay 0.
            If GridView1.Rows.Count > 1 Then


                _min_sn = CInt(GridView1.Rows(1).Cells(0).Text)
                _max_sn = CInt(GridView1.Rows(GridView1.Rows.Count - 1).Cells(0).Text)
            End If
            ' Later postbacks need these bounds to page forward (maxSN) or back (minSN).
            Me.ViewState("minSN") = _min_sn
            Me.ViewState("maxSN") = _max_sn

            ' Paging links are disabled once the shown rows reach the checker's allowed range. For
            ' example, with an allowed range of 1..50 and rows 41..50, only LB_pre stays enabled.
            If _min_sn <= allowMinSn Then
                Me.LB_pre.Enabled = False
            Else
                Me.LB_pre.Enabled = True
            End If
            If _max_sn >= allowMaxsn Then
                Me.LB_next.Enabled = False
            Else
                Me.LB_next.Enabled = True

            End If

        End If

        If GridView1.Rows.Count > 0 Then
            Dim firstRow As GridViewRow = GridView1.Rows(0)

            Dim examinee As String = table.Rows(1).Item("examineeId").ToString
            Dim testId As String = firstRow.Cells(2).Text
            displayTest(examId, examinee, testId)

            ' The first row is the standard answer. It is locked and highlighted so it can't be
            ' scored; every other row is marked as an examinee's answer.
            firstRow.Enabled = False
            firstRow.Font.Bold = True
            firstRow.BackColor = Drawing.Color.Pink
            firstRow.ToolTip = Resources.globalization.standKey
            firstRow.ForeColor = Drawing.Color.Red
            For i As Integer = 1 To GridView1.Rows.Count - 1
                Dim row As GridViewRow = GridView1.Rows(i)
                row.ToolTip = Resources.globalization.examineeKey
            Next

        End If
        Return GridView1.Rows.Count

    End Function
    Private Sub addCloumn(ByVal isKeyCloumn As Boolean, ByVal title As String, ByVal dataItem As String, ByVal maxScore As Decimal)
        Dim f2 As New TemplateField
        f2.ShowHeader = True

        If isKeyCloumn Then
            f2.HeaderTemplate = New Add_GridViewTemplate(isKeyCloumn, DataControlRowType.Header, String.Format("<font color=yellow>{0}</font>", title), "", maxScore)
        Else
            f2.HeaderTemplate = New Add_GridViewTemplate(isKeyCloumn, DataControlRowType.Header, String.Format("<font color=red>{0}</font>", title), "", maxScore)

        End If

        f2.ItemTemplate = New Add_GridViewTemplate(isKeyCloumn, DataControlRowType.DataRow, "", dataItem, maxScore)
        GridView1.Columns.Add(f2)
    End Sub

    ''' <summary>
    ''' Saves every score collected in TB_check, then rebinds. Fill-in tests store one score per key
    ''' slot, while answer tests store only slot 1. The test id is taken from the standard-key row.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Me.TB_check.Text = "" Then
            Exit Sub
        End If
        Dim examId, userId, testId As String
        examId = Request.QueryString("id")
        userId = Me.getUserId
        Dim tp As Char = CChar(DropDownList1.SelectedValue)
        testId = GridView1.Rows(0).Cells(2).Text
        Dim tc As New checkScore(Me.TB_check.Text)
        For Each es As examineeScore In tc.getExaminees
            Dim examinee As String
            Dim scores As Dictionary(Of Integer, Decimal)
            examinee = es.getExamineeId
            scores = es.getScores

            Select Case tp
                Case "c"c
                    For Each s As KeyValuePair(Of Integer, Decimal) In scores
                        examineeKeyT2Table.up_examineeKeyT2_score_checker(examId, examinee, testId, userId, CSng(s.Value), s.Key)
                    Next
                Case "e"c
                    examineeKeyT4Table.upScore_checker(examId, examinee, testId, scores(1), userId, "")
            End Select
        Next
        If RadioButton2.Checked Then
            bound(True, CInt(Me.ViewState("maxSN")))
        Else

            ' When LB_next is disabled, the current page is the last one. Rebinding from minSN - 1
            ' instead of maxSN then targets the page that starts at the current first row.
            If LB_next.Enabled = False Then
                bound(True, CInt(Me.ViewState("minSN")) - 1)

            Else
                bound(True, CInt(Me.ViewState("maxSN")))
            End If
        End If
    End Sub

    Protected Sub DropDownList1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DropDownList1.SelectedIndexChanged
        If bound(True, -1) > 0 And Me.RadioButton1.Checked Then


        End If

    End Sub

    Protected Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Not RadioButton1.Checked Then
            Exit Sub
        End If
        If bound(True, -1) = 0 Then
            Exit Sub
        End If

    End Sub

    Protected Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Not RadioButton2.Checked Then
            Exit Sub
        End If
        bound(True, -1)

    End Sub

    Protected Sub LB_next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_next.Click
        If bound(True, CInt(Me.ViewState("maxSN"))) = 0 Then

        End If
    End Sub

    Protected Sub LB_pre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_pre.Click
        If bound(False, CInt(Me.ViewState("minSN"))) = 0 Then

        End If
    End Sub

    ''' <summary>
    ''' Skips headers and grid row 0 (the standard key). For each examinee row, it records the bound
    ''' scores in TB_check and wires each score box to the client-side changeScore call, so edits
    ''' update that string before Button1_Click reads it.
    ''' </summary>
    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound

        If e.Row.RowType <> DataControlRowType.DataRow Then
            Exit Sub
        End If

        If e.Row.RowIndex <= 0 Then
            Exit Sub
        End If

        Dim row As DataRow = table.Rows(e.Row.RowIndex)

        Dim examinee As String = row("examineeId").ToString


        ' Derived from the grid's columns in the same way bound derives pairs from the table, so
        ' both counts agree after bound adds its columns.
        Dim sc As Integer = (GridView1.Columns.Count - 4) \ 2

        Dim cs As New checkScore(Me.TB_check.Text)
        For i As Integer = 0 To sc - 1

            ' Pair i sits at cells 4+2i (key) and 5+2i (score). For example, i = 1 reads cell 7
            ' for slot 2. The cast expects the score template's first control to be a TextBox.
            Dim t As TextBox = CType(e.Row.Cells(5 + i * 2).Controls(0), TextBox)
            Dim s As String
            s = row(String.Format("Score{0}", i + 1)).ToString
            cs.setExaminee(examinee, i + 1, CDec(s))
            t.Attributes.Add("onchange", String.Format("changeScore('{0}',{1},this.value)", examinee, i + 1))


        Next
        Me.TB_check.Text = cs.ToString

    End Sub

End Class

''' <summary>
''' Wraps a comma-separated list of examinee entries of the form "id=…", which is the string kept in
''' TB_check. Each entry is parsed and rendered by examineeScore.
''' </summary>
Public Class checkScore

    Private pCheckScoreStr As String
    Private pMC As MatchCollection

    Public Sub New(ByVal checkScoreStr As String)
        pCheckScoreStr = checkScoreStr
    End Sub

    ''' <summary>
    ''' The matches are cached in pMC, and any change to the string must reset pMC. A token is any
    ''' run without commas or whitespace that contains "=".
    ''' </summary>
    Private Function getMatch() As MatchCollection
        If pMC Is Nothing Then
            Dim re As New Regex("[^,\s]+=[^,\s]+")
            pMC = re.Matches(pCheckScoreStr)

        End If
        Return pMC

    End Function
    ''' <summary>
    ''' 获得所有考生数据
    ''' </summary>
    ''' <returns>考生核分数据列表</returns>
    ''' <remarks></remarks>
    Public Function getExaminees() As List(Of examineeScore)
        Dim rList As New List(Of examineeScore)
        ' getMatch is called in the loop bound so that pMC is filled before it is indexed
        ' directly.
        For i As Integer = 0 To getMatch.Count - 1
            Dim m As Match = pMC(i)
            Dim es As String = m.Value
            rList.Add(New examineeScore(es))

        Next
        Return rList
    End Function
    Public Function getExamineeById(ByVal examineeId As String) As examineeScore
        For Each e As examineeScore In getExaminees()
            If e.getExamineeId = examineeId Then
                Return e
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds or updates one examinee's score for key slot keyAddr. An unknown examinee is first
    ''' appended as "id=1&amp;0". The old rendering of the entry is then swapped for the new one,
    ''' either at the start of the string or after a comma.
    ''' </summary>
    Public Sub setExaminee(ByVal examneeId As String, ByVal keyAddr As Integer, ByVal score As Decimal)
        ' The string is about to change, so the cached matches are discarded and getExamineeById
        ' re-parses the current text.
        pMC = Nothing
        Dim et As examineeScore = getExamineeById(examneeId)
        Dim newEntry As String
        Dim oldEntry As String
        If et Is Nothing Then

            oldEntry = String.Format("{0}=1&0", examneeId)
            et = New examineeScore(oldEntry)

            If Len(pCheckScoreStr) = 0 Then
                pCheckScoreStr = oldEntry
            Else
                pCheckScoreStr &= ("," & oldEntry)
            End If


        End If
        oldEntry = et.ToString
        et.setScore(keyAddr, score)
        newEntry = et.ToString
        If pCheckScoreStr.StartsWith(oldEntry) Then
            pCheckScoreStr = newEntry & pCheckScoreStr.Substring(oldEntry.Length)
        Else
            pCheckScoreStr = pCheckScoreStr.Replace("," & oldEntry, "," & newEntry)
        End If

    End Sub
    Public Overrides Function ToString() As String

        Return pCheckScoreStr
    End Function
End Class
