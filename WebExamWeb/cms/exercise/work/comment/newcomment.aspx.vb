Partial Public Class newcomment
    Inherits PageBase
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Handles the submit button: it validates the query string and form values in order, stops
    ''' quietly at the first missing one, and then ends the response.
    ''' </summary>
    Private Sub Bttj_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bttj.Click
        Dim work As String
        Dim test As String
        Dim filename As String
        Dim answer As String
        Dim exam_class As Char
        work = Request.QueryString("work")
        If work Is Nothing Then
            Exit Sub
        ElseIf work = "" Then
            Exit Sub
        End If
        test = Request.QueryString("test")
        If test Is Nothing Then
            Exit Sub
        ElseIf test = "" Then
            Exit Sub
        End If
        ' This check must come before Chars(0), which would throw on an empty string.
        If String.IsNullOrEmpty(Request.QueryString("class")) Then
            Exit Sub
        End If
        ' Only the first character of the class value is kept, so "AB" becomes 'A'.
        exam_class = Request.QueryString("class").Chars(0)
        ' For a Char, Nothing is the null character ChrW(0), so a class value starting with that
        ' character exits here.
        If exam_class = Nothing Then
            Exit Sub
        ElseIf CStr(exam_class) = "" Then
            Exit Sub
        End If
        ' An empty filename passes; only a missing field exits.
        filename = Request.Form("filename")
        If filename Is Nothing Then
            Exit Sub
        End If
        answer = Request.Form("test_0")
        Dim plainText As String
        plainText = Request.Form("plainTextBox")
        Dim Ifplain As Boolean
        ' The plainTextBox value must be exactly "1" or "0". Any other value, including a missing
        ' field, redirects to the message page.
        Select Case plainText
            Case "1"
                Ifplain = True
            Case "0"
                Ifplain = False
            Case Else
                Response.Redirect("../../../../msg.htm?jm=unkownerror", True)
                Exit Sub
        End Select
        If answer Is Nothing Then
            Response.End()
        Else
            Response.End()
        End If
    End Sub
End Class
