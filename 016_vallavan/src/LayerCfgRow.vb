' Holds one row of three text fields, defaulting to empty, and an integer defaulting to 7.
Imports System.Text.Json
Imports System.Text.Json.Serialization

Public Class LayerCfgRow
    Public Property Key As String = ""
    Public Property DoiTuong As String = ""
    Public Property TenLayer As String = ""
    Public Property Mau As Integer = 7
End Class
