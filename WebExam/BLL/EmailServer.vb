Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Web
Imports System.Xml

Namespace BLL
    ''' <summary>发送邮件；邮件服务器与发件人是 Web.config 的 system.net/mailSettings。</summary>
    Public Class EmailServer
        ''' <summary>
        ''' 发一封邮件；cc、bcc 为逗号分开的地址，attachments 为逗号分开的文件路径（可为空）。失败时 msg 为原因。
        ''' 给了 server 时经由 server:port 发送（测试未保存的服务器），否则经由 Web.config 中的服务器。
        ''' </summary>
        Public Shared Function SendMail(ByVal toAddress As String, ByVal subject As String, ByVal body As String, ByVal isHtml As Boolean, ByVal cc As String, ByVal bcc As String, ByVal attachments As String, ByRef msg As String, Optional ByVal server As String = Nothing, Optional ByVal port As Integer = 25) As Boolean
            Try
                ' The sender is always the configured From, even when another server is given.
                Dim smtp As SmtpSection = ConfigurationManager.GetSection("system.net/mailSettings/smtp")
                ' Using disposes the message, releasing attachment file handles, and the client.
                Using m As New MailMessage(smtp.From, toAddress, subject, body), client As New SmtpClient()
                    ' In a one-line If, both statements after Then are conditional, so the port is
                    ' only changed together with the host; otherwise the client keeps its
                    ' configured host and port.
                    If server IsNot Nothing Then client.Host = server : client.Port = port
                    m.IsBodyHtml = isHtml
                    m.SubjectEncoding = Text.Encoding.UTF8
                    m.BodyEncoding = Text.Encoding.UTF8
                    ' The address collection's Add accepts a comma-separated list, so one call
                    ' adds every address.
                    If Not String.IsNullOrEmpty(cc) Then m.CC.Add(cc)
                    If Not String.IsNullOrEmpty(bcc) Then m.Bcc.Add(bcc)
                    If Not String.IsNullOrEmpty(attachments) Then
                        ' Paths are split on commas without trimming; e.g. "a.txt,b.pdf" gives two
                        ' attachments.
                        For Each f As String In attachments.Split(","c)
                            m.Attachments.Add(New Attachment(f))
                        Next
                    End If
                    client.Send(m)
                End Using
                Return True
            Catch ex As Exception
                msg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' 把邮件服务器（地址、端口、账号、密码）与发件人写入 Web.config 的 system.net/mailSettings/smtp。
        ''' 直接改文件中的这两个元素：Mono 的 Configuration.Save 重写整个 Web.config，丢掉其中的其他设置。
        ''' </summary>
        Public Shared Sub setMailServer(ByVal server As String, ByVal port As Integer, ByVal userId As String, ByVal password As String, ByVal sender As String)
            Common.Utilities.Config.editWebConfig(Sub(doc)
                                                      ' The two elements are edited in place in the
                                                      ' document handed over by editWebConfig.
                                                      Dim smtp As XmlElement = doc.SelectSingleNode("/configuration/system.net/mailSettings/smtp")
                                                      smtp.SetAttribute("from", sender)
                                                      Dim network As XmlElement = smtp.SelectSingleNode("network")
                                                      network.SetAttribute("host", server)
                                                      ' The integer port is stored as its text form.
                                                      network.SetAttribute("port", port)
                                                      network.SetAttribute("userName", userId)
                                                      network.SetAttribute("password", password)
                                                  End Sub)
        End Sub
    End Class
End Namespace
