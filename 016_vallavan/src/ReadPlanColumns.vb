' Holds one public routine, ReadCols, whose body is empty, so calling it does nothing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Math

Module ReadPlanColumns
    Public Sub ReadCols()

    End Sub
End Module
