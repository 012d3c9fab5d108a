' Sends an HTML email through Gmail's SMTP server on port 587 with SSL, signing in with the sender
' credentials passed in.
Imports System.Net.Mail
Module emailapp
    ''' <summary>
    ''' These are module-level sender settings; SendEmail takes its credentials as parameters and
    ''' does not read these fields itself.
    ''' </summary>
    Public SENDER_EMAIL As String = "sender@vendor.example"
    Public SENDER_PASSWORD As String = "YOUR_SMTP_APP_PASSWORD"
    Public Function SendEmail(ByVal senderEmail As String, ByVal senderPassword As String, ByVal recipientEmail As String, ByVal subject As String, ByVal body As String) As Boolean
        Try
            Using smtpClient As New SmtpClient()
            smtpClient.Host = "smtp.gmail.com"
            smtpClient.Port = 587
            smtpClient.EnableSsl = True
            smtpClient.UseDefaultCredentials = False
            smtpClient.Credentials = New System.Net.NetworkCredential(senderEmail, senderPassword)

            Using mailMessage As New MailMessage(senderEmail, recipientEmail, subject, body)
            mailMessage.IsBodyHtml = True
            smtpClient.Send(mailMessage)
            End Using
            End Using
            Return True
        Catch ex As Exception
            ' Any failure, including connection or sign-in errors, is reported only as False, and
            ' the exception detail is discarded.
            Return False
        End Try
    End Function
End Module
