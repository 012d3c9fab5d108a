' Per-story display flags, all on by default: one for the whole story, one per member type.
Namespace KHUNG_BTCT_3D
Public Class StoryVisibility
    Public Property StoryId As String
    Public Property ShowColumns As Boolean = True
    Public Property ShowBeams As Boolean = True
    Public Property ShowSlabs As Boolean = True
    Public Property IsVisible As Boolean = True
End Class
End Namespace
