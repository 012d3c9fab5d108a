' Groups beam spans under one key, story and perpendicular axis, with a display name.
Namespace KHUNG_BTCT_3D
Public Class BeamGroupInfo
    Public Property BeamKey As String
    Public Property AxisIdPerp As String
    Public Property StoryId As String
    Public Property TenTang As String
    Public Property DisplayName As String
    ''' <summary>
    ''' Starts as an empty list, so spans can be added without creating it first.
    ''' </summary>
    Public Property Spans As New List(Of Member)
End Class
End Namespace
