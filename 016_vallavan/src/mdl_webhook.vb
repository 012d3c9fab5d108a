''' <summary>
''' Stand-in for the sign-up webhook that Dang_ky_online calls after a new account: that outside
''' service is not rebuilt, so the details are not sent anywhere.
''' </summary>
Module mdl_webhook
    Public Sub Webhook(name As String, email As String, phone As String, address As String, password As String, app As String, price As Double)
    End Sub
End Module
