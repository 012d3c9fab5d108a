Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
''' <summary>The line the plan, wall and beam windows ask the user to pick: two points on the drawing.</summary>
Public Module Voids
    ''' <summary>A Line (not added to the drawing) between two picked points; Nothing when either pick is cancelled.</summary>
    <Extension()>
    Public Function GetLine(ed As Editor) As Line
        Dim r1 As PromptPointResult = ed.GetPoint(vbLf & "Chọn điểm đầu")
        If r1.Status <> PromptStatus.OK Then Return Nothing
        Dim o As New PromptPointOptions(vbLf & "Chọn điểm cuối") With {.UseBasePoint = True, .BasePoint = r1.Value}
        Dim r2 As PromptPointResult = ed.GetPoint(o)
        If r2.Status <> PromptStatus.OK Then Return Nothing
        Return New Line(r1.Value, r2.Value)
    End Function
End Module
End Namespace
