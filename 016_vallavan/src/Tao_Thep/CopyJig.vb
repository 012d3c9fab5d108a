' A drag jig that previews a set of entities following the cursor: Sampler reads a point with the
' supplied options into dragPoint, and WorldDraw draws every entity displaced by that point's
' vector from the origin. An entity at (1,0,0) is drawn at dragPoint plus (1,0,0).
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Tao_Thep
Public Class CopyJig
    Inherits DrawJig
    Public dragPoint As Point3d
    Dim entities As DBObjectCollection
    Dim options As JigPromptPointOptions
    Sub New(ents As DBObjectCollection, _options As JigPromptPointOptions)
        entities = ents
        options = _options
    End Sub
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Dim geo As WorldGeometry = draw.Geometry
        Dim m As Matrix3d = Matrix3d.Displacement(dragPoint.GetAsVector())
        geo.PushModelTransform(m)
        For Each ent As Entity In entities
            geo.Draw(ent)
        Next

        geo.PopModelTransform()
        Return True
    End Function

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim result As PromptPointResult = prompts.AcquirePoint(options)
        ' Any result other than OK cancels the drag and leaves dragPoint at its last sampled
        ' value.
        If result.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        dragPoint = result.Value
        Return SamplerStatus.OK
    End Function
End Class
End Namespace
