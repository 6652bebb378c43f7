Imports System.IO

Partial Public Class secure_exam_accessexam_upload
    Inherits WebExam.Web.PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Dim hfpostfilepath As System.Web.HttpPostedFile = Nothing
        Dim sl_from As String = Request.Form("sl_from")
        Dim filter As FileInfo = Nothing
        Dim ctrlId As String = Request("test")
        Dim examId As String = Request("exam")
        Dim userId = getUserId
        hfpostfilepath = Fpath.PostedFile
        Dim fileLen As Integer = hfpostfilepath.ContentLength

        Dim msg As String
        If fileLen = 0 Then
            msg = Resources.globalization.fileLenZero
        Else
            Dim fn = System.IO.Path.GetFileName(hfpostfilepath.FileName)
            Dim uploadPath As String = Common.Configuration.getExamineeUploadPath(examId, userId, ctrlId)

            If Not Directory.Exists(uploadPath) Then Directory.CreateDirectory(uploadPath)
            hfpostfilepath.SaveAs(System.IO.Path.Combine(uploadPath, fn))

            msg = fn
        End If

        Response.Write(String.Format("<script type='text/javascript'>opener.uploadStatu('{0}',2,'{1}');self.close();</script>", HttpUtility.JavaScriptStringEncode(ctrlId), HttpUtility.JavaScriptStringEncode(msg)))

    End Sub

End Class
