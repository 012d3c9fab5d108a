' Creates a predefined-pattern hatch bounded by a single object as its external loop, with the
' angle given in degrees.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Module AddHatchs
    Public Function NewHatch(ByVal i As ObjectId, ByVal tr As Transaction, ByVal btr As BlockTableRecord, Optional ByVal pattern As String = "SOLID", Optional ByVal color As Integer = 256, Optional ByVal scale As Double = 1, Optional ByVal angle As Double = 0) As Hatch
        Dim hs As Hatch = New Hatch()
        hs.SetHatchPattern(HatchPatternType.PreDefined, pattern)
        hs.ColorIndex = color
        hs.PatternScale = scale
        hs.PatternAngle = angle * Math.PI / 180
        ' The hatch is added to the block and the transaction before it is made associative and
        ' given its loop.
        btr.AppendEntity(hs)
        tr.AddNewlyCreatedDBObject(hs, True)
        hs.Associative = True
        hs.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection() From {i})
        hs.EvaluateHatch(True)
        Return hs
    End Function
End Module
