' Saves or deletes the grade bands of the exam named by the query-string id and reports the
' outcome with a JavaScript alert. Butn_save_Click reads up to five name and minimum pairs, posted
' as grade1 to grade5 and min1 to min5, into a dictionary for insertGrade. After a successful save
' that carries a from parameter, it redirects to kslist instead of showing an alert.
Imports System.Collections.Generic
Imports WebExam.BLL.Exam

Partial Class grade
    Inherits PageBase

    Protected Sub LinkButton_del_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim id As String = Request.QueryString("id")
        ' In VB, a Nothing string equals "", so the first test alone already catches a missing id.
        If id = "" Or id Is Nothing Then Return
        Dim userId As String = getUserId
        Dim es As ExamSystem = ExamSystem.getExamSystem(id)
        If es Is Nothing Then Return
        Dim deleted As Boolean = es.deleteGrade(userId, "")
        If deleted Then
            ' Each alert is registered under the key "a", which keeps it from being written twice
            ' in one response.
            If Not Page.ClientScript.IsClientScriptBlockRegistered("a") Then
                Dim sc As String = "alert('" & GetGlobalResourceObject("globalization", "success") & "')"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "a", sc, True)
            End If
        Else
            If Not Page.ClientScript.IsClientScriptBlockRegistered("b") Then
                Dim sc As String = "alert('" & GetGlobalResourceObject("globalization", "fail") & "')"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "a", sc, True)
            End If
        End If
    End Sub

    Protected Sub Butn_save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Butn_save.Click
        Dim id As String = Request.QueryString("id")
        If id = "" Or id Is Nothing Then Return
        Dim userId As String = getUserId
        Dim gradeValueList As Dictionary(Of String, Decimal) = New Dictionary(Of String, Decimal)
        ' Reading stops at the first empty grade name: with grade1 and grade2 filled and grade3
        ' empty, two bands are saved, and grade4 is not read even if it is filled.
        For i As Short = 1 To 5
            Dim grade As String = ""
            grade = Request.Form("grade" + CStr(i))
            If grade = "" Or grade Is Nothing Then
                Exit For
            End If
            ' The minimum is read as a Decimal, so "59.5" stays 59.5. An empty or non-numeric
            ' minimum, or a grade name posted twice, ends the save with a data error message.
            Dim minValue As Decimal
            If gradeValueList.ContainsKey(grade) OrElse Not Decimal.TryParse(Request.Form("min" + CStr(i)), minValue) Then
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "a", "alert('" & GetGlobalResourceObject("globalization", "dataerror") & "')", True)
                Return
            End If
            gradeValueList.Add(grade, minValue)
        Next
        Dim es As ExamSystem = ExamSystem.getExamSystem(id)
        If es Is Nothing Then Return
        ' If grade1 is empty, the dictionary is empty and insertGrade still runs.
        Dim saved As Boolean = es.insertGrade(gradeValueList, userId, "")
        If saved Then
            ' A missing from parameter is Nothing, which equals "", so the alert path is taken.
            If Request.QueryString("from") = "" Then
                If Not Page.ClientScript.IsClientScriptBlockRegistered("a") Then
                    Dim sc As String = "alert('" & GetGlobalResourceObject("globalization", "success") & "')"
                    Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "a", sc, True)
                End If
            Else
                Response.Redirect("kslist.aspx?id=" + Server.UrlEncode(id), True)
            End If
        Else
            If Not Page.ClientScript.IsClientScriptBlockRegistered("b") Then
                Dim sc As String = "alert('" & GetGlobalResourceObject("globalization", "fail") & "')"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "a", sc, True)
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The id is HTML-encoded before it is shown, since it comes straight from the query
        ' string.
        Me.L_name.Text = Server.HtmlEncode(Request.QueryString("id"))
    End Sub

End Class
