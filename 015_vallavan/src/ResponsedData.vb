''' <summary>
''' Holds a response message string and an untyped data payload.
''' </summary>
Public Class ResponsedData
    Public Property message As String
    Public Property data As Object
End Class
