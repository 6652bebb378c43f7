Imports System.IO

Partial Public Class secure_exam_accessexam_upload
    Inherits WebExam.Web.PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Saves the file chosen in Fpath into the examinee's upload folder for this exam and question
    ''' control, then reports the result through opener.uploadStatu and closes the popup.
    ''' </summary>
    Protected Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Dim postedFile As System.Web.HttpPostedFile = Nothing
        Dim sl_from As String = Request.Form("sl_from")
        Dim ctrlId As String = Request("test")
        Dim examId As String = Request("exam")
        Dim userId = getUserId
        postedFile = Fpath.PostedFile
        Dim fileLen As Integer = postedFile.ContentLength

        Dim msg As String
        ' An empty upload writes no file and reports the fileLenZero message instead of a file
        ' name.
        If fileLen = 0 Then
            msg = Resources.globalization.fileLenZero
        Else
            ' GetFileName keeps only the last part of the client path, so C:\work\a.doc becomes
            ' a.doc.
            Dim fileName = System.IO.Path.GetFileName(postedFile.FileName)
            Dim uploadPath As String = Common.Configuration.getExamineeUploadPath(examId, userId, ctrlId)

            ' CreateDirectory also builds any missing parent folders on the first upload.
            If Not Directory.Exists(uploadPath) Then Directory.CreateDirectory(uploadPath)
            postedFile.SaveAs(System.IO.Path.Combine(uploadPath, fileName))

            msg = fileName
        End If

        ' Both arguments are JavaScript-string-encoded, so quotes or line breaks in them cannot
        ' end the single-quoted literals early.
        Response.Write(String.Format("<script type='text/javascript'>opener.uploadStatu('{0}',2,'{1}');self.close();</script>", HttpUtility.JavaScriptStringEncode(ctrlId), HttpUtility.JavaScriptStringEncode(msg)))

    End Sub

End Class
