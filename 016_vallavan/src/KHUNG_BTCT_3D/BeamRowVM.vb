' Flat row records: BeamRowVM carries one beam's key, story and status, and StoryBeamRowVM carries
' per-story totals in BeamCount and DesignedCount. SoLuong defaults to 1, and all other fields
' take their type defaults.
Namespace KHUNG_BTCT_3D
Public Class BeamRowVM

    Public Property BeamKey As String
    Public Property TenDam As String
    Public Property StoryId As String
    Public Property TenTang As String
    Public Property NhipCount As Integer

    Public Property TietDien As String
    Public Property SoLuong As Integer = 1

    Public Property TrangThai As String
    Public Property HasDesign As Boolean

End Class
Public Class StoryBeamRowVM

    Public Property StoryId As String
    Public Property TenTang As String
    Public Property BeamCount As Integer
    Public Property DesignedCount As Integer
    Public Property TrangThai As String

End Class
End Namespace
