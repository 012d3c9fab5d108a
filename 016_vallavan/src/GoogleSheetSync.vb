Imports System.Net
Imports Newtonsoft.Json
''' <summary>
''' Posts the player's name, email, phone and high score as JSON to SCRIPT_URL.
''' </summary>
Public Class GoogleSheetSync

    ' --- C?U HÌNH ---
    ' URL b?n v?а copy ? Bu?c 4
    Public Shared ReadOnly SCRIPT_URL As String = My.Settings.ScoreSyncUrl
    ' ----------------

    ' H àm g?i d? li?u (Ch?y ng?m)
    Public Shared Sub SyncData(data As PlayerData)
        ' N?u b?n ch?a s?a URL thì không làm gì c?
        If SCRIPT_URL.Contains("Example") Then Return

        ' Runs on its own thread so the caller is not held up. Any failure is swallowed with
        ' no retry.
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              Using client As New WebClient()
                                                  client.Headers(HttpRequestHeader.ContentType) = "application/json"
                                                  Dim json = $"{{""name"":""{data.Name}"", ""email"":""{data.Email}"", ""phone"":""{data.Phone}"", ""score"":{data.HighScore}}}"
                                                  client.UploadString(SCRIPT_URL, "POST", json)
                                              End Using
                                          Catch ex As Exception
                                              ' L? im l?ng n?u không g?i ???c
                                          End Try
                                      End Sub)
        ' A background thread does not keep the process alive, so a post in flight can be lost
        ' when the program closes.
        t.IsBackground = True
        t.Start()
    End Sub
End Class
