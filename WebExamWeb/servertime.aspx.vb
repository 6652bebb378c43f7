' Returns the server's current local time as DateTime ticks (100-nanosecond units) inside a
' ServerTime XML element, then ends the response.
Imports System.Xml
Imports WebExam.UI

Public Class servertime
    Inherits PageBase

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim doc As New XmlDocument
        doc.LoadXml("<?xml version='1.0' ?><ServerTime>" + Now.Ticks.ToString + "</ServerTime>")
        Response.ContentType = "text/xml"
        Response.Write(doc.OuterXml)
        ' Response.End stops any further page output after the XML.
        Response.End()
    End Sub
End Class
