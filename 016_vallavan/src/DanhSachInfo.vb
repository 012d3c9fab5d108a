' A serializable value record of seven public fields: an index, a length, a coordinate and column
' section sizes.
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Serializable lets the structure go through .NET binary serialization.
''' </summary>
<Serializable>
Public Structure DanhSachInfo
    Public STT As Integer
    Public L As Double
    Public ToaDo As Double
    Public RongCCotX As Double
    Public MepTraiDenTimX As Double
    Public RongCCotY As Double
    Public CaoCCot As Double
End Structure
