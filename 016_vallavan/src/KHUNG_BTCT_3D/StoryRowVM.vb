' Mutable row pairing a column key with one story's identifier, text fields and two Double values.
Namespace KHUNG_BTCT_3D
Public Class StoryRowVM
    Public Property ColKey As String
    Public Property Stt As Integer
    Public Property StoryId As String
    Public Property TenTang As String
    Public Property TietDien As String
    Public Property TrangThai As String
    ''' <summary>
    ''' ColB and ColH default to 0, so an unset value reads the same as zero.
    ''' </summary>
    Public Property ColB As Double
    Public Property ColH As Double
End Class
End Namespace
