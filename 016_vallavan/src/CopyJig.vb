' Previews a set of entities following the cursor while the user picks a point. Sampler stores
' each acquired point in dragPoint, and WorldDraw then redraws every entity displaced by that
' point.
Imports Autodesk.AutoCAD
Public Class CopyJig
    Inherits Autodesk.AutoCAD.EditorInput.DrawJig
    Public dragPoint As Geometry.Point3d
    Private entities As DatabaseServices.DBObjectCollection
    Private options As EditorInput.JigPromptPointOptions
    Sub New(ents As DatabaseServices.DBObjectCollection, _options As EditorInput.JigPromptPointOptions)
        entities = ents
        options = _options
    End Sub
    Protected Overrides Function WorldDraw(draw As GraphicsInterface.WorldDraw) As Boolean
        With draw.Geometry
            ' The shift is measured from the origin, so a point at (5,2,0) moves every entity 5 in
            ' X and 2 in Y. The push must stay paired with the pop below.
            .PushModelTransform(Geometry.Matrix3d.Displacement(dragPoint.GetAsVector()))
            For Each ent As DatabaseServices.Entity In entities
                .Draw(ent)
            Next
            .PopModelTransform()
        End With
        Return True
    End Function
    Protected Overrides Function Sampler(prompts As EditorInput.JigPrompts) As EditorInput.SamplerStatus
        Dim res As EditorInput.PromptPointResult = prompts.AcquirePoint(options)
        ' Any status other than OK, such as a cancelled prompt, ends the drag.
        If res.Status <> EditorInput.PromptStatus.OK Then
            Return EditorInput.SamplerStatus.Cancel
        End If
        dragPoint = res.Value
        Return EditorInput.SamplerStatus.OK
    End Function
End Class
