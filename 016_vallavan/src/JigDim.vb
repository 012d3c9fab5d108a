' Interactive AutoCAD drag previews for placing block references and a dimension line. In each
' jig, Sampler stores the cursor in dragPoint, and WorldDraw then repositions, rotates or mirrors
' the block from that point, or builds temporary lines, and draws the result. The block object is
' changed in place on every frame, so its state after the drag is whatever the last frame left.
' The two first-point jigs snap a block onto a wall curve within 2000 units and align it with the
' curve. JigPlaceDim either previews a dimension line beside a segment or turns a block about a
' fixed base point. JigSecondPoint only turns a placed block toward the cursor.
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
''' <summary>
''' Snaps a block onto a wall curve while dragging and aligns it with the curve. Mid or Right then
''' shift the block so the snapped point sits at its middle or its far end instead of at its
''' insertion point.
''' </summary>
Public Class JigFirstPoint
    Inherits DrawJig
    Public Mid As Boolean = False, Left As Boolean = False, Right As Boolean = False, Pline As Curve = Nothing
    Public dragPoint As Point3d
    Dim moptions As JigPromptPointOptions
    Dim Seg As ItemSegment = Nothing
    Dim br As BlockReference = Nothing
    ''' <summary>
    ''' result holds the snapped point when the cursor is within 2000 units of a wall, and the raw
    ''' cursor point otherwise. center is recomputed only while snapped with Seg set.
    ''' </summary>
    Public result As Point3d = Nothing, center As Point3d = Nothing
    Dim ctdbs As New List(Of WallInfor)
    ''' <summary>
    ''' True when the prompt options began without a base point. It gates turning the rubber-band
    ''' base point back off once the cursor leaves every wall.
    ''' </summary>
    Dim UpdateBasepoint = False
    Public Sub New(_br As BlockReference, _Seg As ItemSegment, clids As List(Of WallInfor), options As JigPromptPointOptions, Optional _mid As Boolean = False, Optional _left As Boolean = False, Optional _right As Boolean = False)
        Mid = _mid
        Left = _left
        Right = _right
        Seg = _Seg
        br = _br
        moptions = options
        UpdateBasepoint = Not moptions.UseBasePoint
        ctdbs = clids
    End Sub
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim geo = draw.Geometry
            If geo IsNot Nothing AndAlso br IsNot Nothing Then
                br.Position = dragPoint
                result = dragPoint
                If ctdbs.Count > 0 Then

                    ' Orders the walls by their TimGiaoCat.MinDist value to the cursor and takes
                    ' the first one. The list was already checked non-empty, so a wall is always
                    ' found.
                    Dim nearestWall = ctdbs _
                   .OrderBy(Function(x) TimGiaoCat.MinDist(x.Curve, dragPoint, False)) _
                   .FirstOrDefault
                    Pline = nearestWall.Curve
                    ' Snapping happens only when the curve's closest point lies within 2000 units
                    ' of the cursor.
                    If dragPoint.DistanceTo(Pline.GetClosestPointTo(dragPoint, False)) < 2000 Then

                        result = Pline.GetClosestPointTo(dragPoint, False)
                        If UpdateBasepoint Then
                        End If
                        ' Rotation is zeroed first so the probe points below are offsets in world
                        ' axes rather than in the previous frame's orientation.
                        br.Rotation = 0
                        br.Position = result
                        If Seg IsNot Nothing Then center = Coords.Polar(br.Position, 0, Seg.B * 0.5)
                        Dim pt1 = New Point3d(0.45 * 1000, 0.45 * 1000, 0).TransformBy(br.BlockTransform)
                        Dim pt2 = New Point3d(0.45 * 1000, -0.45 * 1000, 0).TransformBy(br.BlockTransform)
                        ' The block follows the curve direction, plus π when the cursor is nearer
                        ' the lower probe. With unit scale and a snapped point of (0,0), the
                        ' probes are (450,450) and (450,-450). A cursor at (100,-300) is about 381
                        ' from the second probe and 828 from the first, so the block is turned by
                        ' π toward that side.
                        br.Rotation = Curves.AngleAtPoint(Pline, result) + If(pt2.DistanceTo(dragPoint) < pt1.DistanceTo(dragPoint), Math.PI, 0)

                        If Seg IsNot Nothing Then
                            If Mid Then
                                ' Moves the block back along its own X axis by half of Seg.B for
                                ' Mid, or all of it for Right. With neither flag set, the snapped
                                ' point remains the insertion point.
                                br.TransformBy(Matrix3d.Displacement(New Vector3d(-0.5 * Seg.B, 0, 0).TransformBy(br.BlockTransform)))
                            ElseIf Right Then
                                br.TransformBy(Matrix3d.Displacement(New Vector3d(-1 * Seg.B, 0, 0).TransformBy(br.BlockTransform)))
                            End If

                        End If
                    Else
                        If UpdateBasepoint Then
                            moptions.UseBasePoint = False
                        End If

                    End If

                End If
                geo.Draw(br)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try
        Return True
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus

        ' A non-OK status, such as Esc, ends the drag with Cancel. Otherwise OK is returned on
        ' every sample, even for an unchanged point, so WorldDraw runs each time.
        Dim xPSR = prompts.AcquirePoint(moptions)
        If xPSR.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        dragPoint = xPSR.Value


        Return SamplerStatus.OK
    End Function

End Class
''' <summary>
''' Uses the same wall snapping as JigFirstPoint, but with no segment offsets. center uses a fixed
''' width of 450, and Mirror flips the block through that center before its orientation is chosen.
''' WorldDraw draws only through the block path.
''' </summary>
Public Class JigFirstPointBlock
    Inherits DrawJig
    Public Rotate As Double = 0, Mirror As Boolean = False, Mid As Boolean = False, Left As Boolean = False, Right As Boolean = False, Pline As Curve = Nothing
    Public dragPoint As Point3d
    Dim moptions As JigPromptPointOptions
    Dim br As BlockReference = Nothing, width As Double = 450
    Dim Ents As List(Of Entity)
    Public result As Point3d = Nothing, center As Point3d = Nothing
    Dim ctdbs As New List(Of WallInfor)
    Public Sub New(_ents As List(Of Entity), clids As List(Of WallInfor), options As JigPromptPointOptions)
        Ents = _ents
        moptions = options
        ctdbs = clids
    End Sub
    Public Sub New(_br As BlockReference, clids As List(Of WallInfor), options As JigPromptPointOptions)
        br = _br
        moptions = options
        ctdbs = clids
    End Sub


    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim geo = draw.Geometry
            If geo Is Nothing Then Return True

            If Ents IsNot Nothing Then

            End If
            If br IsNot Nothing Then
                br.Position = dragPoint
                result = dragPoint
                If ctdbs.Count > 0 Then
                    Dim nearestWall = ctdbs _
                    .OrderBy(Function(x) TimGiaoCat.MinDist(x.Curve, dragPoint, False)) _
                    .FirstOrDefault
                    Pline = nearestWall.Curve
                    ' Outside the 2000-unit band the block simply stays at the cursor with its
                    ' last rotation, and the base point option is left untouched.
                    If dragPoint.DistanceTo(Pline.GetClosestPointTo(dragPoint, False)) < 2000 Then

                        result = Pline.GetClosestPointTo(dragPoint, False)
                        br.Rotation = 0
                        br.Position = result
                        center = Coords.Polar(br.Position, 0, width * 0.5)
                        ' Matrix3d.Mirroring with a point reflects through that point, which is a
                        ' half-turn about center. It is applied before the probes are measured.
                        If Mirror Then br.TransformBy(Matrix3d.Mirroring(center))
                        Dim pt1 = New Point3d(0.45 * 1000, 0.45 * 1000, 0).TransformBy(br.BlockTransform)
                        Dim pt2 = New Point3d(0.45 * 1000, -0.45 * 1000, 0).TransformBy(br.BlockTransform)
                        br.Rotation = Curves.AngleAtPoint(Pline, result) + If(pt2.DistanceTo(dragPoint) < pt1.DistanceTo(dragPoint), Math.PI, 0)

                    End If

                End If
                geo.Draw(br)

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try
        Return True
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus

        Dim xPSR = prompts.AcquirePoint(moptions)
        If xPSR.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        dragPoint = xPSR.Value


        Return SamplerStatus.OK
    End Function

End Class
''' <summary>
''' A drag jig with two modes chosen by constructor. Built from two points, it previews a dimension
''' line parallel to the segment at the cursor's offset. Built from a block, it pins the block at a
''' base point and turns or mirrors it toward the cursor.
''' </summary>
Public Class JigPlaceDim
    Inherits DrawJig
    Public Mid As Boolean = False, Left As Boolean = False, Right As Boolean = False
    Public Startpt As Point3d
    Public Endpt As Point3d
    Public dragPoint As Point3d
    Dim moptions As JigPromptPointOptions
    Dim br As BlockReference = Nothing
    Dim C0 As Curve = Nothing
    Dim V0, V90, V09 As Vector3d
    Dim seg As ItemSegment
    ''' <summary>
    ''' Runs the point-pair mode in the active document's editor. pt is written only when the drag
    ''' ends with OK. The raw status is returned, and an empty Enter is accepted as a response.
    ''' </summary>
    Public Shared Function GetDimPoint(start As Point3d, endpt As Point3d, ByRef pt As Point3d) As PromptStatus
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor
        Dim option1 As New JigPromptPointOptions(vbLf & "Xác định vị trí dim")
        option1.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        Dim myJig As New JigPlaceDim(start, endpt, option1)
        Dim rs = ed.Drag(myJig)
        If rs.Status = PromptStatus.OK Then
            pt = myJig.dragPoint
        End If
        Return rs.Status
    End Function
    Public Sub New(start As Point3d, endp As Point3d, options As JigPromptPointOptions)
        moptions = options
        Startpt = start
        Endpt = endp
        C0 = New Line(start, endp)
        ' V0 is the unit direction from start to end. V90 and V09 are its left and right normals
        ' in the XY plane.
        V0 = start.GetVectorTo(endp).GetNormal
        V90 = V0.RotateBy(Math.PI / 2, Vector3d.ZAxis)
        V09 = V0.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
    End Sub


    Public Sub New(_br As BlockReference, options As JigPromptPointOptions, c0 As ItemSegment, Optional _mid As Boolean = False, Optional _left As Boolean = False, Optional _right As Boolean = False)
        br = _br
        moptions = options
        seg = c0
        Mid = _mid
        Left = _left
        Right = _right
        Dim st = br.Position
        If Mid Then
            ' The base point is pushed forward along the block's X axis by half of seg.B for Mid,
            ' or by seg.B for Right. WorldDraw subtracts the same amount along the block's current
            ' axis.
            st = st.TransformBy(Matrix3d.Displacement(New Vector3d(0.5 * seg.B, 0, 0).TransformBy(br.BlockTransform)))
        ElseIf Right Then
            st = st.TransformBy(Matrix3d.Displacement(New Vector3d(seg.B, 0, 0).TransformBy(br.BlockTransform)))
        End If
        moptions.BasePoint = st
        moptions.UseBasePoint = True

    End Sub
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim geo = draw.Geometry
            If geo IsNot Nothing AndAlso br Is Nothing Then
                ' The projection uses the infinite extension of C0, so d is the perpendicular
                ' offset even when the cursor lies beyond the segment's ends.
                Dim pt = dragPoint.GetClosestPointTo(C0, True)
                Dim d As Double = dragPoint.Dist2d(pt)
                If d > 0.001 Then
                    ' The side is chosen by comparing the cursor with points one unit to either
                    ' side of the start. For (0,0)→(10,0) and a cursor at (5,3), d is 3. The
                    ' distances to (0,1) and (0,-1) are about 5.39 and 6.40, so V90 is used and
                    ' the dimension line runs from (0,3) to (10,3).
                    Dim v As Vector3d = If(dragPoint.Dist2d(C0.StartPoint + V90) <
                          dragPoint.Dist2d(C0.StartPoint + V09), V90, V09)
                    Dim p1 As Point3d = C0.StartPoint + v * d
                    Dim p2 As Point3d = C0.EndPoint + v * d
                    Dim C1 As Line = New Line(p1, p2)
                    C1.ColorIndex = 8
                    geo.Draw(C1)
                    ' One Line is reused for the dimension line and both extension lines, and each
                    ' Draw call renders its state at that moment.
                    C1.StartPoint = C0.StartPoint
                    C1.EndPoint = p1
                    geo.Draw(C1)
                    C1.StartPoint = C0.EndPoint
                    C1.EndPoint = p2
                    geo.Draw(C1)
                End If
            End If
            If geo IsNot Nothing AndAlso br IsNot Nothing Then

                ' Only Position is reset each frame. Rotation and ScaleFactors carry over from the
                ' previous frame, so the tests below act on the block as last drawn.
                br.Position = moptions.BasePoint
                Dim pt1 = New Point3d(-0.9 * 1000, 0, 0).TransformBy(br.BlockTransform)
                Dim pt2 = New Point3d(0.9 * 1000, 0, 0).TransformBy(br.BlockTransform)

                ' The probes sit 900 units to either side of the insertion point along the block's
                ' X axis. A cursor nearer the negative side adds π to the rotation.
                If pt1.DistanceTo(dragPoint) < pt2.DistanceTo(dragPoint) Then
                    br.Rotation += Math.PI
                End If

                Dim ptTopleft = New Point3d(0.45 * 1000, 0.45 * 1000, 0).TransformBy(br.BlockTransform)
                Dim ptBotright = New Point3d(0.45 * 1000, -0.45 * 1000, 0).TransformBy(br.BlockTransform)

                ' A cursor nearer the lower probe negates the X scale, which mirrors the block
                ' across its own Y axis.
                If ptBotright.DistanceTo(dragPoint) < ptTopleft.DistanceTo(dragPoint) Then
                    br.ScaleFactors = New Scale3d(-1 * br.ScaleFactors.X, 1, 1)
                End If


                If Mid Then
                    br.TransformBy(Matrix3d.Displacement(New Vector3d(-0.5 * seg.B, 0, 0).TransformBy(br.BlockTransform)))
                ElseIf Right Then
                    br.TransformBy(Matrix3d.Displacement(New Vector3d(-seg.B, 0, 0).TransformBy(br.BlockTransform)))
                End If

                geo.Draw(br)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try
        Return True
    End Function

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim xPSR = prompts.AcquirePoint(moptions)
        If xPSR.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        dragPoint = xPSR.Value
        Return SamplerStatus.OK
    End Function

End Class
''' <summary>
''' Keeps a placed block fixed and turns it about its insertion point to face the cursor.
''' </summary>
Public Class JigSecondPoint
    Inherits DrawJig
    Public dragPoint As Point3d
    Dim moptions As JigPromptPointOptions
    Dim br As BlockReference = Nothing
    Public result As Point3d = Nothing
    Public Property Rotate As Double = 0
    Public Property Mirror As Boolean = False
    Public Sub New(_br As BlockReference, options As JigPromptPointOptions)
        br = _br
        moptions = options
    End Sub


    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim geo = draw.Geometry
            If geo IsNot Nothing AndAlso br IsNot Nothing Then
                ' Skips drawing while the cursor is within 0.001 of the insertion point, where the
                ' angle is undefined.
                If br.Position.DistanceTo(dragPoint) > 0.001 Then
                    br.Rotation = Coords.Angle2d(br.Position, dragPoint)
                    geo.Draw(br)
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try
        Return True
    End Function

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim xPSR = prompts.AcquirePoint(moptions)
        If xPSR.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        dragPoint = xPSR.Value
        Return SamplerStatus.OK
    End Function


End Class
