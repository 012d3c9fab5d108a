Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
''' <summary>
''' Where a dimension's text sits against its line (the DIMTAD values).
''' </summary>
Module DimensionSettings
    Public Enum DimTextVerticalMode
        Centered = 0
        Above = 1
        Outside = 2
        JIS = 3
        Below = 4
    End Enum
    Public Sub SetVerticalMode(d As Dimension, mode As DimTextVerticalMode)
        d.Dimtad = mode
    End Sub
End Module
End Namespace
