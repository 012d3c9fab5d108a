' Nests integer serial records for rebar: each record holds three sections, each with Top and
' Bottom serials of eight integer fields, all created by New initializers.
Namespace KHUNG_BTCT_3D
''' <summary>Serial of rebars</summary>
Public Class BeamRebarSerialVM
    Public Property N As Integer
    Public Property I As Integer
    Public Property M As Integer
    Public Property J As Integer
    Public Property K As Integer
    Public Property T As Integer
    Public Property K3 As Integer
    Public Property T3 As Integer
End Class

Public Class BeamSectionRebarVM
    Public Property Top As New BeamRebarSerialVM
    Public Property Bottom As New BeamRebarSerialVM
End Class
''' <summary>
''' Constructing one creates six serial objects, two per section.
''' </summary>
Public Class BeamRebarVM
    Public Property SNode As New BeamSectionRebarVM
    Public Property MNode As New BeamSectionRebarVM
    Public Property ENode As New BeamSectionRebarVM
End Class
End Namespace
