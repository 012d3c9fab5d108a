Option Strict On
Option Explicit On

Namespace My

    ' The addresses the chat, translation and game-score services are reached at. They point at this
    ' machine, where the webhook stand-in (stubs/Webhook) listens.
    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:5678/webhook/")>
        Public ReadOnly Property WebhookBaseUrl() As String
            Get
                Return CType(Me("WebhookBaseUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:5678/webhook/score")>
        Public ReadOnly Property ScoreSyncUrl() As String
            Get
                Return CType(Me("ScoreSyncUrl"), String)
            End Get
        End Property
    End Class
End Namespace
