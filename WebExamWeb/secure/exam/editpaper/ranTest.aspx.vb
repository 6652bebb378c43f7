' Shows, for one subject and one question type, how many stored questions match a chosen
' difficulty and key point, alongside score and total boxes for a random test. On the first
' request Page_Load reads subjectid, tx, sfe, level, kp and total from the query string. It fills
' the key-point list through boundKP, restores those values into the controls, then calls
' boundCount to show the count. On later postbacks the two selection handlers take subjectid and
' tx from the query string again and recount. Nothing is kept in fields between requests; the
' query string and the control state carry everything.
Imports WebExam.BLL.SubjectSystem
Imports BelvoTia.TestPaperSystem
Public Class exam_editpaper_ranTest
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Picks a question table from tx: the six cases map to T0Table through T5Table. It then picks
    ''' one of four getCount overloads, depending on whether a difficulty and a key point are
    ''' selected. For example, difficulty "-1" with key point "12" calls getCount(subjectId, 12L),
    ''' and difficulty "3" with no key point calls getCount(subjectId, CByte 3). If tx matches none
    ''' of the cases, neither L_testTotal nor L_tx changes.
    ''' </summary>
    Private Sub boundCount(ByVal subjectId As Int64, ByVal tx As TestClassEnum)
        Select Case tx
            Case TestClassEnum.choice
                ' "-1" in DDL_d means no difficulty filter. The overload is chosen by argument
                ' type: the key point is passed as Long and the difficulty as Byte. CByte throws
                ' for values outside 0 to 255.
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T0Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T0Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If

                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T0Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T0Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If


                End If
                ' L_tx shows a localized description of the question type whose count was just
                ' written.
                L_tx.Text = Resources.globalization.testDesribe0
            Case TestClassEnum.ckze
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T1Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T1Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If
                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T1Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T1Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If
                End If
                L_tx.Text = Resources.globalization.testDesribe1
            Case TestClassEnum.ckxxk
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T2Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T2Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If
                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T2Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T2Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If
                End If
                L_tx.Text = Resources.globalization.testDesribe2
            Case TestClassEnum.gczmc
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T3Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T3Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If
                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T3Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T3Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If
                End If
                L_tx.Text = Resources.globalization.testDesribe3
            Case TestClassEnum.kpkf
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T4Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T4Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If
                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T4Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T4Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If
                End If
                L_tx.Text = Resources.globalization.testDesribe4
            Case TestClassEnum.sdghzskx
                If DDL_d.SelectedValue = "-1" Then
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T5Table.getCount(subjectId)
                    Else
                        L_testTotal.Text = DAL.T5Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue))
                    End If
                Else
                    If LB_keyPoint.SelectedValue = "" Then
                        L_testTotal.Text = DAL.T5Table.getCount(subjectId, CByte(DDL_d.SelectedValue))
                    Else
                        L_testTotal.Text = DAL.T5Table.getCount(subjectId, CLng(LB_keyPoint.SelectedValue), CByte(DDL_d.SelectedValue))
                    End If
                End If
                L_tx.Text = Resources.globalization.testDesribe5
        End Select
        ' Label1 is shown only when the subject exists and canUseStore returns False for the
        ' logged-in user's name. A subject that is not found keeps the label hidden.
        Dim subject = BLL.SubjectSystem.getInstance(subjectId)
        If subject Is Nothing Then
            Label1.Visible = False
        Else
            If subject.canUseStore(User.Identity.Name) Then
                Label1.Visible = False
            Else
                Label1.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the subject's full name and refills LB_keyPoint from the reader, using column 0
    ''' (Int64) as the item value and column 1 as the text. The list is cleared first so repeated
    ''' calls do not duplicate items. If the subject is not found, neither control is touched.
    ''' </summary>
    Private Sub boundKP(ByVal subjectId As Int64)
        Dim subject = WebExam.BLL.SubjectSystem.getInstance(subjectId)
        If subject Is Nothing Then

        Else
            L_selectedSubjectName.Text = subject.fullName
            LB_keyPoint.Items.Clear()
            Dim rd As IDataReader = WebExam.DAL.TestKeyWordTable.getBySubject(subjectId)
            Do While rd.Read
                Dim li As New ListItem(rd.GetString(1), rd.GetInt64(0))
                LB_keyPoint.Items.Add(li)
            Loop
            If rd IsNot Nothing Then rd.Close()
        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup runs only on the first request; postbacks keep the control state and rely on the
        ' change handlers instead.
        If Not Page.IsPostBack Then
            Dim ssubjectid = Request.QueryString.Item("subjectid")
            If Len(ssubjectid) > 0 Then
                Dim subjectId As Int64 = -1
                Try
                    ' A subjectid that does not convert leaves -1, so the page binds nothing.
                    subjectId = CLng(ssubjectid)
                Catch ex As Exception

                End Try
                If subjectId > -1 Then
                    Dim tx As TestClassEnum = TestClassEnum.choice
                    Dim stx As String = Request.QueryString.Item("tx")
                    ' The whole setup depends on tx being present. Without it, nothing is bound
                    ' even though tx defaults to choice. A tx that does not convert keeps choice.
                    If Len(stx) > 0 Then
                        Try
                            ' The integer is assigned straight to the enum, so its number must
                            ' match one of the TestClassEnum values for boundCount to count
                            ' anything.
                            tx = CInt(stx)
                        Catch ex As Exception

                        End Try
                        ' Must run before kp is applied below, because LB_keyPoint can only select
                        ' a value that is already among its items.
                        boundKP(subjectId)
                        Dim score As String = Request.QueryString.Item("sfe")
                        Dim lv As String = Request.QueryString.Item("level")

                        Dim kp As String = Request.QueryString.Item("kp")
                        Dim total As String = Request.QueryString.Item("total")


                        ' The score and total boxes are overwritten only when the query string
                        ' supplies them; otherwise they keep their markup defaults.
                        If Len(score) > 0 Then
                            RTB_score.Text = score
                        End If
                        DDL_d.SelectedValue = lv
                        LB_keyPoint.SelectedValue = kp
                        If Len(total) > 0 Then
                            RTB_testTotal.Text = total
                        End If
                        ' Counted once the difficulty and key point from the query string are selected.
                        boundCount(subjectId, tx)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Difficulty changed on postback. subjectid and tx are read from the query string again,
    ''' because the postback URL still carries them. The new DDL_d value is then counted together
    ''' with the current key-point selection.
    ''' </summary>
    Protected Sub DDL_d_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDL_d.SelectedIndexChanged
        Dim subjectId As Int64 = -1
        Try
            subjectId = CLng(Request.QueryString.Item("subjectid"))
        Catch ex As Exception

        End Try
        If subjectId > -1 Then
            Dim tx As TestClassEnum = TestClassEnum.choice
            Dim stx As String = Request.QueryString.Item("tx")
            If Len(stx) > 0 Then
                Try
                    tx = CInt(stx)
                Catch ex As Exception

                End Try
                ' Recounts with the difficulty just selected. Label1 is also re-evaluated here.
                boundCount(subjectId, tx)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Key point changed on postback. It follows the same steps as the difficulty handler, so the
    ''' count reflects the new key point and the current difficulty.
    ''' </summary>
    Protected Sub LB_keyPoint_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_keyPoint.SelectedIndexChanged
        Dim subjectId As Int64 = -1
        Try
            subjectId = CLng(Request.QueryString.Item("subjectid"))
        Catch ex As Exception

        End Try
        If subjectId > -1 Then
            Dim tx As TestClassEnum = TestClassEnum.choice
            Dim stx As String = Request.QueryString.Item("tx")
            If Len(stx) > 0 Then
                Try
                    tx = CInt(stx)
                Catch ex As Exception

                End Try
                ' With nothing selected in LB_keyPoint, SelectedValue is "", so boundCount drops
                ' the key-point filter.
                boundCount(subjectId, tx)
            End If
        End If
    End Sub
End Class
