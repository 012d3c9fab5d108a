' Sends one HTML e-mail through an authenticated SMTP server and returns True on success or False
' on any failure. The module fields hold default sender credentials for callers.
Imports System.Net.Mail
Imports System.Net

Module emailapp
    Public SENDER_EMAIL As String = "license.sender@mail.example"
    Public SENDER_PASSWORD As String = "YOUR_SMTP_APP_PASSWORD"

    Public Function SendEmail(ByVal senderEmail As String, _
                            ByVal senderPassword As String, _
                            ByVal recipientEmail As String, _
                            ByVal subject As String, _
                            ByVal body As String) As Boolean
        Try
            Using smtpClient As New SmtpClient()
            smtpClient.Host = "smtp.gmail.com"
            smtpClient.Port = 587
            ' With port 587, EnableSsl makes SmtpClient upgrade the connection with STARTTLS
            ' before it sends the credentials.
            smtpClient.EnableSsl = True
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New NetworkCredential(senderEmail, senderPassword)
            Using message As New MailMessage(senderEmail, recipientEmail, subject, body)
            message.IsBodyHtml = True
            smtpClient.Send(message)
            End Using
            End Using
            Return True
        Catch ex As Exception
            ' Exceptions from connecting, authenticating or sending are not rethrown, so callers
            ' only see False.
            Return False
        End Try
    End Function


End Module
