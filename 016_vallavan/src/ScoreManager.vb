' Stores a PlayerData as plain key=value lines in a file under the user's application-data folder,
' and reads it back. The constructor creates that folder if needed and fixes the file path that
' LoadData and SaveData share. LoadData starts from PlayerData defaults and overwrites only the
' keys it recognises, so a missing file, an unknown key or a read error leaves the defaults in
' place. SaveData writes the same five keys that LoadData reads.
Imports System.IO
Imports System.Text
Public Class ScoreManager
    ' --- N?I L?U FILE (APP DATA) ---
    Private ReadOnly _filePath As String

    Public Sub New()
        Dim appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim dir = Path.Combine(appData, "VallavanBird")
        If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
        _filePath = Path.Combine(dir, "playerdata.sxc")
    End Sub

    Public Function LoadData() As PlayerData
        Dim data As New PlayerData()

        If File.Exists(_filePath) Then
            Try
                Dim lines = File.ReadAllLines(_filePath)
                For Each line In lines
                    Dim parts = line.Split("="c)
                    ' A value that contains "=" splits into more than two parts, so that line is
                    ' skipped and the field keeps its default.
                    If parts.Length = 2 Then
                        Dim key = parts(0)
                        Select Case key
                            Case "Name" : data.Name = parts(1)
                            Case "Email" : data.Email = parts(1)
                            Case "Phone" : data.Phone = parts(1)
                            ' A bad value sets HighScore to 0, and a bad Sound value sets
                            ' IsSoundOn to False, because TryParse writes those on failure.
                            Case "HighScore" : Integer.TryParse(parts(1), data.HighScore)
                            Case "Sound" : Boolean.TryParse(parts(1), data.IsSoundOn)
                        End Select
                    End If
                Next
            Catch ex As Exception
                ' File l?i ho?c corrupt -> tr? v? default
            End Try
        End If

        Return data
    End Function

    Public Sub SaveData(data As PlayerData)
        Try
            Dim sb As New StringBuilder()
            sb.AppendLine($"Name={data.Name}")
            sb.AppendLine($"Email={data.Email}")
            sb.AppendLine($"Phone={data.Phone}")
            sb.AppendLine($"HighScore={data.HighScore}")
            sb.AppendLine($"Sound={data.IsSoundOn}")

            File.WriteAllText(_filePath, sb.ToString())
        Catch ex As Exception
            ' Không l?u ???c
        End Try
    End Sub
End Class
