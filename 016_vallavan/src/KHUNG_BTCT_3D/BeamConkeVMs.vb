' Nested value holders: each span holds three sections, each section holds four info records, so a
' newly created span already has all twelve records through its New initializers.
Namespace KHUNG_BTCT_3D
Public Class BeamConkeInfoVM
    Public Property Label As Integer
    Public Property Status As Boolean
    Public Property Fi As Integer
    Public Property A1 As Integer
    Public Property L1 As Decimal
End Class

Public Class BeamConkeSectionVM
    Public Property Top As New BeamConkeInfoVM
    Public Property Top2 As New BeamConkeInfoVM
    Public Property Bottom As New BeamConkeInfoVM
    Public Property Bottom2 As New BeamConkeInfoVM
End Class

Public Class BeamConkeSpanVM
    Public Property SNode As New BeamConkeSectionVM
    Public Property MNode As New BeamConkeSectionVM
    Public Property ENode As New BeamConkeSectionVM
End Class
End Namespace
