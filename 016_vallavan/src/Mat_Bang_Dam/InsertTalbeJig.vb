' Previews a set of database objects that follow the cursor: Sampler stores each acquired point in
' DragPoint, and WorldDraw then redraws every object in jigdbs moved from the origin by that
' point's X and Y.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Namespace Mat_Bang_Dam
Public Class InsertTalbeJig : Inherits DrawJig
    Public DragPoint As Point3d
    Private moptions As JigPromptPointOptions
    Public JigTable As Table
    Public jigdbs As DBObjectCollection
    Dim rand As New Random
    Public Sub New(options As JigPromptPointOptions, ByVal dbs As DBObjectCollection)
        MyBase.New()
        Dim ThisEditor As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        moptions = options
        jigdbs = dbs
    End Sub
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Dim ThisEditor As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim geo = draw.Geometry
        If geo IsNot Nothing Then
            ' Shifts drawing by only the drag point's X and Y, so an object at (1,2,0) with the
            ' cursor at (10,5,3) shows at (11,7,0).
            geo.PushModelTransform(Matrix3d.Displacement(New Vector3d(Me.DragPoint.X, Me.DragPoint.Y, 0)))
            For Each db As DBObject In Me.jigdbs
                Dim ent As Entity = TryCast(db, Entity)
                geo.Draw(ent.Drawable)
            Next
            ' Removes the shift so later drawing in this pass is not offset.
            geo.PopModelTransform()
        End If
        Return True
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim pointResult As PromptPointResult = prompts.AcquirePoint(Me.moptions)
        ' Any status other than OK, such as an escaped prompt, cancels the whole jig.
        If pointResult.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        Else
            Me.DragPoint = pointResult.Value
            Return SamplerStatus.OK
        End If
    End Function
End Class
End Namespace
