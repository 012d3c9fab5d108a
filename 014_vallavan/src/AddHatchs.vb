' Creates an associative hatch of a predefined pattern bounded by one curve. The angle is given in
' degrees, and color 256 means ByLayer. The hatch is added to the caller's block and transaction
' before Associative and AppendLoop are set, because associativity needs a database-resident
' hatch.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib

Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface

Module AddHatchs

    Public Function NewHatch(i As ObjectId, tr As Transaction, btr As BlockTableRecord, Optional pattern As String = "SOLID", Optional color As Integer = 256, Optional scale As Double = 1, Optional angle As Double = 0) As Hatch
        Dim ht As New Hatch
        ht.SetHatchPattern(HatchPatternType.PreDefined, pattern)
        ht.ColorIndex = color
        ht.PatternScale = scale
        ht.PatternAngle = angle * PI / 180
        btr.AppendEntity(ht)
        tr.AddNewlyCreatedDBObject(ht, True)
        ht.Associative = True
        ht.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection From {i})
        ht.EvaluateHatch(True)
        Return ht
    End Function
End Module
