' Shows the answer keys of one test to a user who belongs to a checker group for the exam.
' Page_Load reads the exam id from "id" and the test id from "test" in the query string. It stops
' silently if either is missing, if the test id is not numeric, or if the user has no checker
' group; otherwise it calls bound. bound walks the "examinee_key_t2" rows returned by getCheckKeys
' and keeps those of the requested test. For each kept row it adds a row of seven label cells to
' Table1, with alternating background colours.
Imports WebExam.DAQ
Partial Public Class exam_overArtificial_check2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim examId As String = Request.QueryString("id")
        ' Len of Nothing is 0, so a parameter that is absent also ends the load here.
        If Len(examId)=0 Then
            Exit Sub
        End If
        Dim examTestId_search As String = Request.QueryString("test")
        If Len(examTestId_search)=0 Then
            Exit Sub
        End If

        Dim examTestId As Int64
        Try
            ' CLng throws on non-numeric or out-of-range text. The page then renders with an empty
            ' table instead of an error.
            examTestId = CLng(examTestId_search)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim userId As String = User.Identity.Name
        Dim checkerGroup As Int32?
        Dim code As String = ""

        checkerGroup = CheckerGroupTable.getCheckerGroup(examId, userId, code)
        ' A checker group without a value means the user may not check this exam, so no rows are
        ' built.
        If checkerGroup.HasValue = False Then
            Exit Sub
        End If
        bound(examId, userId, examTestId)

    End Sub
    Private Sub bound(ByVal examId As String, ByVal userId As String, ByVal examTestId As Int64)
        ' examineeId is never reassigned, so the first half of the filter below passes for every
        ' row whose examinee id is not empty.
        Dim examineeId As String = ""
        Dim ds_examineeKey = examineeKeyT2Table.getCheckKeys(examId, userId)
        Dim oddRow As Boolean
        oddRow = True
        For Each dr As DataRow In ds_examineeKey.Tables("examinee_key_t2").Rows
            Dim content, answer As String
            Dim keyType As Short
            Dim examineeId_temp As String
            Dim testId As Int64
            Dim score As Decimal
            Dim keyAddr As Int32

            ' Columns are read by position: 1 examinee, 2 test, 3 key type, 4 answer, 5 score, 8
            ' content, 9 key address. Reordering the query's columns changes what is shown, and a
            ' DBNull in any of them makes the conversion throw.
            examineeId_temp = CStr(dr.Item(1))
            testId = CLng(dr.Item(2))
            keyType = CShort(dr.Item(3))
            score = CDec(dr.Item(5))
            content = CStr(dr.Item(8))
            answer = CStr(dr.Item(4))
            keyAddr = CInt(dr.Item(9))
            If examineeId <> examineeId_temp AndAlso testId = examTestId Then
                Dim tableRow As New TableRow
                Dim tableCell_0 As TableCell
                Dim label_0 As Label

                tableCell_0 = New TableCell

                label_0 = New Label
                ' Server.HtmlEncode makes any markup in the examinee id show as plain text.
                label_0.Text = Server.HtmlEncode(examineeId_temp)

                tableCell_0.Controls.Add(label_0)
                tableRow.Cells.Add(tableCell_0)

                Dim tableCell_1 As TableCell
                Dim label_1 As Label

                tableCell_1 = New TableCell

                label_1 = New Label
                label_1.Text = CStr(testId)

                tableCell_1.Controls.Add(label_1)
                tableRow.Cells.Add(tableCell_1)

                Dim tableCell_2 As TableCell
                Dim label_2 As Label

                tableCell_2 = New TableCell

                label_2 = New Label
                label_2.Text = CStr(keyType)

                tableCell_2.Controls.Add(label_2)
                tableRow.Cells.Add(tableCell_2)

                Dim tableCell_3 As TableCell
                Dim label_3 As Label

                tableCell_3 = New TableCell

                label_3 = New Label
                label_3.Text = content

                tableCell_3.Controls.Add(label_3)
                tableRow.Cells.Add(tableCell_3)

                Dim tableCell_4 As TableCell
                Dim label_4 As Label

                tableCell_4 = New TableCell

                label_4 = New Label
                label_4.Text = Server.HtmlEncode(answer)

                tableCell_4.Controls.Add(label_4)
                tableRow.Cells.Add(tableCell_4)

                Dim tableCell_5 As TableCell
                Dim label_5 As Label

                tableCell_5 = New TableCell

                label_5 = New Label
                label_5.Text = CStr(score)

                tableCell_5.Controls.Add(label_5)
                tableRow.Cells.Add(tableCell_5)


                Dim tableCell_6 As TableCell
                Dim label_6 As Label

                tableCell_6 = New TableCell

                label_6 = New Label
                label_6.Text = CStr(keyAddr)

                tableCell_6.Controls.Add(label_6)
                tableRow.Cells.Add(tableCell_6)

                '添加显示数据部分
                If oddRow Then
                    tableRow.Style.Value = "color:#333333;background-color:#F7E6F3;"
                    oddRow = False
                Else
                    tableRow.Style.Value = "color:#333333;background-color:#F7F6F3;"
                    oddRow = True
                End If
                ' Rows added in code are not kept in view state, so every request rebuilds the
                ' table from the data.
                Me.Table1.Rows.Add(tableRow)
            End If
        Next
    End Sub
End Class
