' Holds one beam's stored design: general data, spans, supports, top and bottom main and
' additional bars, stirrups, typical bars, conke and rebar records. Every collection starts empty
' rather than Nothing, so callers can add items directly.
Namespace KHUNG_BTCT_3D
Public Class BeamDesignData

    Public Property HasDesign As Boolean = False
    Public Property IsExcluded As Boolean = False

    Public Property General As New BeamGeneralVM

    Public Property Spans As New List(Of BeamSpanVM)
    Public Property Supports As New List(Of BeamSupportVM)

    ' ===== REBAR MAIN =====
    Public Property BarsMainBottom As New List(Of BeamBarMainVM)
    Public Property BarsAddBottom As New List(Of BeamBarAddVM)
    Public Property BarsMainTop As New List(Of BeamBarMainVM)
    Public Property BarsAddTop As New List(Of BeamBarAddVM)
    Public Property Stirrups As New List(Of BeamStirrupVM)
    ''' <summary>
    ''' Nested list: the outer list starts empty, and each inner list must be created before it is
    ''' added.
    ''' </summary>
    Public Property SubPoints As New List(Of List(Of BeamSubPointVM))

    ' ===== REBAR TYPICAL =====
    Public Property BarsTypicalMid As New List(Of BeamBarTypicalMidVM)
    Public Property BarsTypicalTop As New List(Of BeamBarTypicalTopVM)
    Public Property Hungbars As New List(Of BeamBarMainVM)

    ' ===== CONKE =====
    Public Property Conkes As New List(Of BeamConkeSpanVM)
    ' ===== REBAR =====
    Public Property Rebars As New List(Of BeamRebarVM)
End Class
End Namespace
