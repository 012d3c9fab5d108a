' Holds one player's name, contact fields, high score and sound setting, with default values until
' loaded or edited.
Imports Newtonsoft.Json
Imports System.Text.Json
Public Class PlayerData

    Public Property Name As String = "Engineer"
    Public Property Email As String = "engineer@mail.example"
    Public Property Phone As String = "0900000000"
    Public Property HighScore As Integer = 0
    Public Property IsSoundOn As Boolean = True

End Class
