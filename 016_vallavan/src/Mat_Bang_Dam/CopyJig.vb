' Shows a set of entities following the cursor while the user drags in AutoCAD: Sampler stores
' each acquired point in dragPoint, and WorldDraw redraws the entities moved by that point, which
' the caller reads afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Namespace Mat_Bang_Dam

Public Class CopyJig
    Inherits DrawJig
    Public dragPoint As Point3d
    Private entities As DBObjectCollection
    Private options As JigPromptPointOptions

    Public Sub New(ByVal ents As DBObjectCollection, ByVal _options As JigPromptPointOptions)
        entities = ents
        options = _options
    End Sub

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Dim geom As WorldGeometry = draw.Geometry
        ' The displacement is dragPoint measured from the world origin, so a cursor at (5,3,0)
        ' draws every entity 5 units right and 3 up from its stored position.
        geom.PushModelTransform(Matrix3d.Displacement(dragPoint.GetAsVector()))

        For Each e As Entity In entities
            geom.Draw(e)
        Next
        geom.PopModelTransform()
        Return True
    End Function

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim res As PromptPointResult = prompts.AcquirePoint(options)

        If res.Status = PromptStatus.OK Then
            dragPoint = res.Value
            Return SamplerStatus.OK
        End If

        ' Return a "Cancel" otherwise

        Return SamplerStatus.Cancel
    End Function
End Class

End Namespace
