' Drags a block reference so that it turns and mirrors toward the cursor while one anchor point on
' it stays fixed. The constructor fixes that anchor as the prompt's base point. Sampler stores
' each cursor position in dragPoint, and WorldDraw then reorients and redraws the same
' BlockReference from that point, so the reference passed in is changed in place for the whole
' drag.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Public Class JigThirdPoint : Inherits DrawJig
    Public Mid As Boolean = False, Left As Boolean = False, Right As Boolean = False
    Public dragPoint As Point3d

    Dim moptions As JigPromptPointOptions, br As BlockReference = Nothing
    Dim seg As Mat_Bang_Dam.ItemSegment
    ''' <summary>
    ''' Left, Mid or Right picks the anchor: the insertion point itself, or a point half of seg.B or
    ''' all of seg.B along the block's transformed X axis, with Mid taking precedence over Right.
    ''' Example: seg.B = 2000 with Mid puts the base point 1000 units along that axis from the
    ''' position.
    ''' </summary>
    Public Sub New(_br As BlockReference, options As JigPromptPointOptions, c0 As Mat_Bang_Dam.ItemSegment, Optional _mid As Boolean = False, Optional _left As Boolean = False, Optional _right As Boolean = False)
        br = _br
        moptions = options
        seg = c0
        Mid = _mid
        Left = _left
        Right = _right

        Dim pt1 = br.Position
        If Mid Then pt1 = pt1.TransformBy(Matrix3d.Displacement(New Vector3d(0.5 * seg.B, 0, 0).TransformBy(br.BlockTransform))) Else If Right Then pt1 = pt1.TransformBy(Matrix3d.Displacement(New Vector3d(seg.B, 0, 0).TransformBy(br.BlockTransform)))
        moptions.BasePoint = pt1
        moptions.UseBasePoint = True
    End Sub

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim g = draw.Geometry
            If g IsNot Nothing Then
                If br IsNot Nothing Then
                    ' Each redraw restarts from the anchor, which undoes the offset applied at the
                    ' end of the previous redraw before the new orientation is tested.
                    br.Position = moptions.BasePoint
                    Dim pt1 = New Point3d(-900, 0, 0).TransformBy(br.BlockTransform)
                    Dim pt2 = New Point3d(900, 0, 0).TransformBy(br.BlockTransform)
                    ' Probe points 900 units either side along local X are compared, and the block
                    ' turns a half-turn whenever the cursor lies nearer the local negative-X
                    ' probe.
                    If pt1.DistanceTo(dragPoint) < pt2.DistanceTo(dragPoint) Then br.Rotation += Math.PI
                    Dim pt31 = New Point3d(450, 450, 0).TransformBy(br.BlockTransform)
                    Dim pt32 = New Point3d(450, -450, 0).TransformBy(br.BlockTransform)
                    ' Probes at local (450, 450) and (450, -450) decide the side across local X,
                    ' and the X scale is negated to mirror the block when the cursor is nearer the
                    ' negative-Y probe.
                    If pt32.DistanceTo(dragPoint) < pt31.DistanceTo(dragPoint) Then br.ScaleFactors = New Scale3d(-1 * br.ScaleFactors.X, 1, 1)
                    ' Shifts the block back by the same anchor offset, measured in its new
                    ' orientation, so the anchor point lands on the base point again.
                    If Mid Then br.TransformBy(Matrix3d.Displacement(New Vector3d(-0.5 * seg.B, 0, 0).TransformBy(br.BlockTransform))) Else If Right Then br.TransformBy(Matrix3d.Displacement(New Vector3d(-1 * seg.B, 0, 0).TransformBy(br.BlockTransform)))
                    g.Draw(br)

                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try

        Return True
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim promptPointresult As PromptPointResult
        promptPointresult = prompts.AcquirePoint(moptions)
        ' Any non-OK status, including a null response, ends the drag as cancelled.
        If promptPointresult.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        Else
            dragPoint = promptPointresult.Value
            Return SamplerStatus.OK
        End If
    End Function
End Class
