Imports System.Xml
Imports WebExam.UI

Public Class servertime
    Inherits PageBase

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x As New XmlDocument
        ' Ticks is local server time in 100-nanosecond units since the start of year 1.
        x.LoadXml("<?xml version='1.0' ?><ServerTime>" + Now.Ticks.ToString + "</ServerTime>")
        Response.ContentType = "text/xml"
        Dim y As String = x.OuterXml
        Response.Write(y)
        Response.End()
    End Sub
End Class
