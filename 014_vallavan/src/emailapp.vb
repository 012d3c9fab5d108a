' Sends one HTML email through a fixed SMTP host on port 587 with SSL, logging in with the given
' sender credentials; the module fields hold default sender values for callers.
Imports System.Net.Mail

Module emailapp
    Public SENDER_EMAIL As String = "sender@license.example"
    Public SENDER_PASSWORD As String = "YOUR_SMTP_PASSWORD"

    Public Function SendEmail(ByVal senderEmail As String, ByVal senderPassword As String, ByVal recipientEmail As String, ByVal subject As String, ByVal body As String) As Boolean
        Try
            Using smtpClient As New SmtpClient
            smtpClient.Host = "smtp.gmail.com"
            smtpClient.Port = 587
            smtpClient.EnableSsl = True
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New System.Net.NetworkCredential(senderEmail, senderPassword)

            Using message As New MailMessage(senderEmail, recipientEmail, subject, body)
            message.IsBodyHtml = True

            smtpClient.Send(message)
            End Using
            End Using
            Return True
        Catch ex As Exception
            ' Any failure, including authentication or connection errors, yields False with no
            ' detail passed back to the caller.
            Return False
        End Try
    End Function
End Module
