' One story's quantity totals, keyed by story Id with a display name, with one concrete and one
' formwork figure each for columns, beams and slabs.
Namespace KHUNG_BTCT_3D
Public Class StoryQuantity
    Public Property StoryId As String
    Public Property StoryName As String

    ' --------------- BÊ TÔNG (m³) ---------------
    Public Property ConcreteColumn As Double
    Public Property ConcreteBeam As Double
    Public Property ConcreteSlab As Double

    ' --------------- VÁN KHUÔN (m²) ---------------
    Public Property FormworkColumn As Double
    Public Property FormworkBeam As Double
    Public Property FormworkSlab As Double
End Class
End Namespace
