' Builds one scrolling obstacle from AutoCAD entities, moves it left, draws it as transient
' graphics and tests a box against its gap. The constructor stores the gap, style and label, then
' CreateVisuals builds all entities once around local x = 0: a barrier below the gap, one above it
' and a label. Update changes only PositionX. Draw shifts the entities by the distance moved since
' its last call and adds or updates them as transients. Cleanup erases and disposes them, so it
' must follow the last Draw. One Random shared by all instances supplies colours and random
' placement.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Y runs from -200 to 200 with the open gap between its two edges. X is local to the obstacle
''' until Draw moves the entities to PositionX. Each style in CreateVisuals fills that space
''' differently, while CheckCollision uses only the gap numbers and PositionX.
''' </summary>
Public Class Obstacle
    ''' <summary>
    ''' World X of the obstacle's centre line. Update lowers it, Draw moves the entities to it, and
    ''' CheckCollision measures a band 12 units either side of it.
    ''' </summary>
    Public Property PositionX As Double
    ''' <summary>
    ''' Public flag that starts False; no method in this class reads or sets it.
    ''' </summary>
    Public Passed As Boolean = False

    ''' <summary>
    ''' Gap definition in world Y. CreateVisuals and CheckCollision both derive the edges as centre
    ''' ± size/2, so gapCenter 10 with gapSize 40 puts them at -10 and 30.
    ''' </summary>
    Private _gapCenter As Double, _gapSize As Double
    ''' <summary>
    ''' Style number read by CreateVisuals. Values 1 to 36 have their own shapes, and any other
    ''' value gets the two plain plates.
    ''' </summary>
    Private _type As Integer
    Private _text As String
    ''' <summary>
    ''' Every entity this obstacle owns, in creation order. Draw moves and registers these same
    ''' objects, and Cleanup erases and disposes them, so they cannot be used after Cleanup.
    ''' </summary>
    Private _entities As List(Of Entity)
    ''' <summary>
    ''' Viewport-number list handed unchanged to every AddTransient, UpdateTransient and
    ''' EraseTransient call. Nothing adds to it, and Cleanup clears it.
    ''' </summary>
    Private _markers As New Autodesk.AutoCAD.Geometry.IntegerCollection()

    ' --- Movement State for 3D Transient Updates ---
    Private _renderedX As Double = 0.0
    ''' <summary>
    ''' _renderedX is the X where the entities actually sit; it starts at 0 because CreateVisuals
    ''' builds around x = 0. This flag tells Draw whether to call AddTransient (first draw) or
    ''' UpdateTransient (every later draw).
    ''' </summary>
    Private _addedToTransient As Boolean = False

    ''' <summary>
    ''' Shared, so all obstacles draw from one sequence. Instances made in quick succession do not
    ''' repeat each other's colours, and the number of random calls one style makes shifts the
    ''' values that later obstacles get.
    ''' </summary>
    Private Shared _random As New Random()

    ''' <summary>
    ''' Picks one entry of a fixed list of AutoCAD colour indices, evenly at random, so parts
    ''' coloured with it differ on each new obstacle.
    ''' </summary>
    Private Function GetRandomBrightColor() As Integer
        Dim brightColors As Integer() = {
            1, 2, 3, 4, 5, 6, 10, 30, 40, 50, 60, 70, 80, 90, 100,
            110, 120, 130, 140, 150, 160, 170, 180, 190, 200, 210, 220
        }
        ' Next(Length) returns 0 to Length - 1, here 0 to 26 for the 27 entries, so the index
        ' never runs off the array.
        Return brightColors(_random.Next(brightColors.Length))
    End Function

    ''' <summary>
    ''' x is the starting world X, gapCenter and gapSize set the open band in Y, type picks the
    ''' style in CreateVisuals, and text becomes the label. All geometry is fixed here; later calls
    ''' only move it.
    ''' </summary>
    Public Sub New(x As Double, gapCenter As Double, gapSize As Double, type As Integer, text As String)
        PositionX = x
        _gapCenter = gapCenter
        _gapSize = gapSize
        _type = type
        _text = text
        ' The list must exist before CreateVisuals, which appends to it. The fields above must
        ' already hold the gap, style and text, because CreateVisuals reads them.
        _entities = New List(Of Entity)()
        CreateVisuals()
    End Sub

    ''' <summary>
    ''' Builds every entity of the obstacle at local x = 0, between y = -200 and 200, leaving the
    ''' band from gapY1 to gapY2 as the opening. Nothing is added to a database or drawn here; Draw
    ''' places and shows the entities later. Random draws happen in creation order, so adding or
    ''' removing an entity in a style changes the colours and positions that follow it.
    ''' </summary>
    Private Sub CreateVisuals()
        Dim corridorWidth As Double = 25
        ' With gapCenter 10 and gapSize 40, gapY1 = -10 and gapY2 = 30. A negative gapSize would
        ' swap the two edges and turn the opening inside out.
        Dim gapY1 As Double = _gapCenter - _gapSize / 2
        Dim gapY2 As Double = _gapCenter + _gapSize / 2

        ' 1. Add Text Label at a far height so it NEVER overlaps physical barriers
        Dim t As New MText()
        t.Contents = _text
        t.TextHeight = 1.5
        t.Attachment = AttachmentPoint.BottomCenter
        ' BottomCenter attachment makes Location the bottom middle of the text, so the label
        ' starts 35 units above the upper gap edge and grows upward; with gapY2 = 30 that is y =
        ' 65. Its x of 0 is the same local origin as the barriers, so Draw carries the label along
        ' with them.
        t.Location = New Point3d(0, gapY2 + 35, 0)
        t.ColorIndex = 2
        ' A 40-unit width makes MText wrap longer labels onto extra lines, which stack upward from
        ' the bottom attachment point.
        t.Width = 40
        _entities.Add(t)

        ' Far ends of the two barriers. Unless noted, each style builds the lower barrier between
        ' bottom and gapY1 and the upper one between gapY2 and top.
        Dim top As Double = 200
        Dim bottom As Double = -200

        ' For the loops below, i = 0 builds the lower barrier from bottom up to gapY1, and i = 1
        ' builds the upper one from top down to gapY2. The sign of dir differs by style. In 1, 3
        ' and 7, dir points from the inner edge into the gap. In 4, 6, 8 to 29 and 36, it points
        ' from the inner edge into the barrier. Copying an offset between styles without checking
        ' dir flips the part across the gap edge. Any _type outside 1 to 36 falls to Case Else.
        Select Case _type
            ' Each half gets an arc inside the barrier, a zigzag whose teeth stand 8 units into
            ' the gap, and a 28-wide rectangle from the far end to the gap edge. With gapSize 40,
            ' the teeth of the two halves leave 24 units clear.
            Case 1 ' Alpha: Quadruple Layered Rolling Waves
                Dim waveH As Double = 4
                Dim outerExtentX As Double = 28
                Dim outerExtentY As Double = 8

                For i As Integer = 0 To 1 ' 0 = Bottom, 1 = Top
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, -1, 1)

                    ' 1. Primary Wave
                    Dim center As New Point3d(0, If(isTop, inner + 15, inner - 15), 0)
                    ' The centre is 15 units back from the gap edge and the radius is 20. Arcs run
                    ' counterclockwise from start to end angle, so the top half's π/5 to 4π/5 is
                    ' an upper cap and the bottom half's 6π/5 to 9π/5 a lower cap. Both lie away
                    ' from the gap, their nearest point 15 + 20·sin(π/5), about 26.8 units back.
                    Dim primaryWave As Entity = New Arc(center, 20.0, If(isTop, Math.PI / 5, 6 * Math.PI / 5), If(isTop, 4 * Math.PI / 5, 9 * Math.PI / 5))
                    primaryWave.ColorIndex = GetRandomBrightColor()
                    _entities.Add(primaryWave)

                    ' 2. Zigzag Layer Wave along the inner edge
                    Dim layerWave As New Polyline()
                    Dim sPeaks As Integer = 7
                    Dim startX As Double = -outerExtentX / 2
                    Dim baseY As Double = inner
                    layerWave.AddVertexAt(0, New Point2d(startX, baseY), 0, 0, 0)
                    For j As Integer = 0 To sPeaks - 1
                        ' Seven teeth across 28 units give a 4-unit pitch from startX = -14. Peaks
                        ' fall at -12, -8, …, 12 and valleys at -10, -6, …, 14, so the polyline
                        ' ends on the right edge with 15 vertices.
                        Dim peakX As Double = startX + (j + 0.5) * (outerExtentX / sPeaks)
                        Dim valleyX As Double = startX + (j + 1) * (outerExtentX / sPeaks)
                        ' Inserting at NumberOfVertices appends. Since dir points into the gap
                        ' here, each peak sits 8 units inside the opening while the valleys stay
                        ' on the edge.
                        layerWave.AddVertexAt(layerWave.NumberOfVertices, New Point2d(peakX, baseY + dir * outerExtentY), 0, 0, 0)
                        layerWave.AddVertexAt(layerWave.NumberOfVertices, New Point2d(valleyX, baseY), 0, 0, 0)
                    Next
                    DirectCast(layerWave, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(layerWave)

                    ' 3. Rectangle Outer
                    Dim outerR As New Polyline()
                    ' Closed rectangle from the far end to the gap edge, 28 units wide. The same
                    ' vertex order serves both halves because only outer and inner swap.
                    outerR.AddVertexAt(0, New Point2d(-outerExtentX / 2, outer), 0, 0, 0)
                    outerR.AddVertexAt(1, New Point2d(outerExtentX / 2, outer), 0, 0, 0)
                    outerR.AddVertexAt(2, New Point2d(outerExtentX / 2, inner), 0, 0, 0)
                    outerR.AddVertexAt(3, New Point2d(-outerExtentX / 2, inner), 0, 0, 0)
                    outerR.Closed = True
                    DirectCast(outerR, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(outerR)
                Next
            ' Each half gets two 3-unit posts beside a 22-unit opening, nine random circles
            ' between them, and a tapered beam along the gap edge.
            Case 2 ' Beta: Neon Plasma Stalactite Gates
                Dim gWidth As Double = 22
                Dim prismThick As Double = 3

                For i As Integer = 0 To 1 ' 0 = Bottom, 1 = Top
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)

                    ' 1. Left and Right Prism Gateposts
                    Dim leftP As New Polyline()
                    ' The left post spans x -14 to -11 and the right one 11 to 14, both running
                    ' from the far end to the gap edge.
                    leftP.AddVertexAt(0, New Point2d(-gWidth / 2 - prismThick, outer), 0, 0, 0)
                    leftP.AddVertexAt(1, New Point2d(-gWidth / 2, outer), 0, 0, 0)
                    leftP.AddVertexAt(2, New Point2d(-gWidth / 2, inner), 0, 0, 0)
                    leftP.AddVertexAt(3, New Point2d(-gWidth / 2 - prismThick, inner), 0, 0, 0)
                    leftP.Closed = True
                    DirectCast(leftP, Entity).ColorIndex = 4 ' Cyan
                    _entities.Add(leftP)

                    Dim rightP As New Polyline()
                    rightP.AddVertexAt(0, New Point2d(gWidth / 2, outer), 0, 0, 0)
                    rightP.AddVertexAt(1, New Point2d(gWidth / 2 + prismThick, outer), 0, 0, 0)
                    rightP.AddVertexAt(2, New Point2d(gWidth / 2 + prismThick, inner), 0, 0, 0)
                    rightP.AddVertexAt(3, New Point2d(gWidth / 2, inner), 0, 0, 0)
                    rightP.Closed = True
                    DirectCast(rightP, Entity).ColorIndex = 4 ' Cyan
                    _entities.Add(rightP)

                    ' 2. Plasma Sparks inside the Gates
                    Dim yMinG As Double = Math.Min(outer, inner) + 5
                    ' Sparks stay 5 units inside both ends of the half. The draw below is yMinG +
                    ' r·(yMaxG - yMinG), which stays between the two limits even when a gap edge
                    ' within 10 units of the far end makes yMaxG less than yMinG.
                    Dim yMaxG As Double = Math.Max(outer, inner) - 5
                    For k As Integer = 0 To 8
                        ' NextDouble is in [0, 1), so sx runs over [-9, 9) and stays between the
                        ' posts, and the radius sW runs from 1 up to 3.5.
                        Dim sx As Double = (_random.NextDouble() - 0.5) * (gWidth - 4)
                        Dim sy As Double = yMinG + _random.NextDouble() * (yMaxG - yMinG)
                        Dim sW As Double = 1.0 + _random.NextDouble() * 2.5
                        Dim spark As New Circle(New Point3d(sx, sy, 0), Vector3d.ZAxis, sW)
                        ' Next(2) returns 0 or 1, giving an even choice between the two colours.
                        ' Each spark uses four random draws in all.
                        DirectCast(spark, Entity).ColorIndex = If(_random.Next(2) = 0, 5, 140) ' Blue/Teal Plasma
                        _entities.Add(spark)
                    Next

                    ' 3. Master Gate Header Beam
                    Dim hBeam As New Polyline()
                    ' The 0.3 on vertex 0 is its start width and the following 0 its end width.
                    ' The single segment therefore tapers from 0.3 to nothing as it runs from x =
                    ' -16 to 16 along the gap edge.
                    hBeam.AddVertexAt(0, New Point2d(-gWidth / 2 - prismThick - 2, inner), 0.3, 0, 0)
                    hBeam.AddVertexAt(1, New Point2d(gWidth / 2 + prismThick + 2, inner), 0, 0, 0)
                    DirectCast(hBeam, Entity).ColorIndex = 6 ' Neon Magenta
                    _entities.Add(hBeam)
                Next
            ' Each half gets a frame that overhangs the gap, a jagged spline along the edge, four
            ' short lines with half-circles midway back in the barrier, and a zigzag crack. Here
            ' dir points into the gap, so the frame ends 10 units and the crack 18 units inside
            ' the opening.
            Case 3 ' Gamma: Tapering Interlocking Obsidian Teeth Barrier
                Dim toothH As Double = 30
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, -1, 1)

                    ' 1. Main Root Frame
                    Dim mainFrame As New Polyline()
                    mainFrame.AddVertexAt(0, New Point2d(-toothH / 2, outer), 0, 0, 0)
                    mainFrame.AddVertexAt(1, New Point2d(toothH / 2, outer), 0, 0, 0)
                    ' With gapY1 = -10 the lower frame's inner side is at y = 0, and with gapY2 =
                    ' 30 the upper one's is at y = 20. With gapSize 40, only 20 units stay clear
                    ' between the two frames.
                    mainFrame.AddVertexAt(2, New Point2d(toothH / 2, inner + dir * 10), 0, 0, 0)
                    mainFrame.AddVertexAt(3, New Point2d(-toothH / 2, inner + dir * 10), 0, 0, 0)
                    mainFrame.Closed = True
                    DirectCast(mainFrame, Entity).ColorIndex = 251 ' Sleek Dark Grey
                    _entities.Add(mainFrame)

                    ' 2. Jagged Obsidian Fangs
                    Dim jaw As New Point3dCollection()
                    Dim yStart As Double = inner
                    jaw.Add(New Point3d(-toothH / 2, yStart, 0))
                    jaw.Add(New Point3d(-toothH / 3, yStart + dir * 8, 0))
                    jaw.Add(New Point3d(-toothH / 6, yStart + dir * 4, 0))
                    jaw.Add(New Point3d(0, yStart + dir * 10, 0))
                    jaw.Add(New Point3d(toothH / 6, yStart + dir * 5, 0))
                    jaw.Add(New Point3d(toothH / 3, yStart + dir * 9, 0))
                    jaw.Add(New Point3d(toothH / 2, yStart, 0))
                    ' The seven fit points start and end on the gap edge at x = ±15 and rise 4 to
                    ' 10 units into the gap between them. A fit tolerance of 0 makes the curve
                    ' pass through each point.
                    Dim genSpline As Spline = New Spline(jaw, 3, 0.0)
                    DirectCast(genSpline, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(genSpline)

                    ' 3. Glowing Neon Fangs (Interlocking Teeth)
                    Dim numFangs As Integer = 4
                    ' Midway between the far end and the gap edge. With bottom -200 and gapY1 -10,
                    ' that is y = -105.
                    Dim teethY As Double = (outer + inner) / 2
                    For fangIndex As Integer = 0 To numFangs - 1
                        ' Fang x values are -10, -2.5, 5 and 12.5. Each fang gets a 10-unit
                        ' vertical line centred on teethY and a radius-3 arc from 0 to π centred 3
                        ' units to its right. The arc is an upper half-circle from xPos to xPos +
                        ' 6 and is not flipped for the top half.
                        Dim xPos As Double = -toothH / 3 + fangIndex * (toothH / 4)
                        ' Short vertical fang line
                        Dim fangLine As New Line(New Point3d(xPos, teethY - 5, 0), New Point3d(xPos, teethY + 5, 0))
                        DirectCast(fangLine, Entity).ColorIndex = 2 ' Bright Yellow
                        _entities.Add(fangLine)

                        ' Connect Fang bases smoothly using tiny glowing curves
                        Dim midArc As New Arc(New Point3d(xPos + 3, teethY, 0), 3.0, 0.0, Math.PI)
                        DirectCast(midArc, Entity).ColorIndex = 3 ' Green
                        _entities.Add(midArc)
                    Next

                    ' 4. Lightning Crack
                    Dim crack As New Polyline()
                    ' Open four-vertex polyline reaching from 5 to 18 units into the gap. With
                    ' gapSize 40, the two cracks end at gapY1 + 18 and gapY2 - 18, 4 units apart.
                    crack.AddVertexAt(0, New Point2d(0, inner + dir * 5), 0, 0, 0)
                    crack.AddVertexAt(1, New Point2d(-3, inner + dir * 10), 0, 0, 0)
                    crack.AddVertexAt(2, New Point2d(1, inner + dir * 12), 0, 0, 0)
                    crack.AddVertexAt(3, New Point2d(-2, inner + dir * 18), 0, 0, 0)
                    DirectCast(crack, Entity).ColorIndex = 2 ' Yellow
                    _entities.Add(crack)
                Next
            ' Each half gets a 26-wide backdrop to the gap edge, two circles 20 units back in the
            ' barrier, and four rods with arc tips. dir points into the barrier here.
            Case 4 ' Delta: Floating Dual Neon Towers with Glowing Spheres
                Dim zoneW As Double = 26
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    ' With gapY1 = -10 the lower circles centre at y = -30, and with gapY2 = 30
                    ' the upper ones centre at y = 50.
                    Dim floatSphereY As Double = inner + dir * 20

                    ' 1. Huge Opaque Fill Backdrop
                    Dim bg As New Polyline()
                    bg.AddVertexAt(0, New Point2d(-zoneW / 2, outer), 0, 0, 0)
                    bg.AddVertexAt(1, New Point2d(zoneW / 2, outer), 0, 0, 0)
                    bg.AddVertexAt(2, New Point2d(zoneW / 2, inner), 0, 0, 0)
                    bg.AddVertexAt(3, New Point2d(-zoneW / 2, inner), 0, 0, 0)
                    bg.Closed = True
                    DirectCast(bg, Entity).ColorIndex = 8 ' Opaque Grey
                    _entities.Add(bg)

                    ' 2. Heavy Neon Ringed Floating Sphere
                    Dim shieldSphereOuter As New Circle(New Point3d(0, floatSphereY, 0), Vector3d.ZAxis, 8.0)
                    DirectCast(shieldSphereOuter, Entity).ColorIndex = 1 ' Bright Red Ring
                    _entities.Add(shieldSphereOuter)

                    Dim shieldSphereInner As New Circle(New Point3d(0, floatSphereY, 0), Vector3d.ZAxis, 4.0)
                    DirectCast(shieldSphereInner, Entity).ColorIndex = 7 ' White Core
                    _entities.Add(shieldSphereInner)

                    ' 3. Opaque Floating Lightning Rods radiating outward
                    Dim maxRad As Double = Math.Min(12.0, Math.Abs(inner - floatSphereY) - 5)
                    ' maxRad above is Min(12, 20 - 5) = 12, because floatSphereY is always 20 from
                    ' inner. The angles are π/8 plus quarter turns (22.5°, 112.5°, 202.5°,
                    ' 292.5°), so the rods form a tilted cross of length 12.
                    For r As Integer = 0 To 3
                        Dim angle As Double = r * (Math.PI / 2) + Math.PI / 8
                        Dim px As Double = Math.Cos(angle) * maxRad
                        Dim py As Double = floatSphereY + Math.Sin(angle) * maxRad

                        Dim rod As New Line(New Point3d(0, floatSphereY, 0), New Point3d(px, py, 0))
                        DirectCast(rod, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(rod)

                        ' Stylized rounded spherical rod tips
                        If maxRad > 5 Then
                            ' maxRad is 12 here, so each rod gets a tip. The tip is a radius-3 arc
                            ' centred 80 percent along the rod (9.6 from the centre), spanning the
                            ' rod's angle ±0.5 rad.
                            Dim tipArc As New Arc(New Point3d(px * 0.8, floatSphereY + (py - floatSphereY) * 0.8, 0), 3.0, angle - 0.5, angle + 0.5)
                            DirectCast(tipArc, Entity).ColorIndex = 5 ' Blue
                            _entities.Add(tipArc)
                        End If
                    Next
                Next
            ' Each half gets a 28-wide frame, four horizontal rows split by a random 6-unit
            ' opening, and three short vertical lines. Positions come from the lower and upper Y
            ' of the half rather than from outer and inner, so the layout has the same orientation
            ' in world Y for both halves.
            Case 5 ' Epsilon: Breathing Pulsing Dynamic Blade Plates
                Dim plateW As Double = 28
                Dim blockHeight As Double = 2
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)

                    ' 1. Opaque Ground Frame
                    Dim baseP As New Polyline()
                    baseP.AddVertexAt(0, New Point2d(-plateW / 2, outer), 0, 0, 0)
                    baseP.AddVertexAt(1, New Point2d(plateW / 2, outer), 0, 0, 0)
                    baseP.AddVertexAt(2, New Point2d(plateW / 2, inner), 0, 0, 0)
                    baseP.AddVertexAt(3, New Point2d(-plateW / 2, inner), 0, 0, 0)
                    baseP.Closed = True
                    DirectCast(baseP, Entity).ColorIndex = 150
                    _entities.Add(baseP)

                    ' 2. Dynamic Electro Locks & Staggered Walls
                    Dim minB As Double = Math.Min(outer, inner)
                    Dim maxB As Double = Math.Max(outer, inner)
                    ' The half is cut into fifths. With bottom -200 and gapY1 -10, the span is 190
                    ' and step_val 38, so the rows sit at -162, -124, -86 and -48.
                    Dim step_val As Double = (maxB - minB) / 5

                    For s As Integer = 1 To 4
                        Dim yPos As Double = minB + s * step_val
                        ' NextDouble in [0, 1) gives rndOffset in [-10, 10). The left test
                        ' therefore fails only when NextDouble returns exactly 0, and the right
                        ' test always passes. The left line runs from x = -12 to rndOffset - 3 and
                        ' the right from rndOffset + 3 to 12, leaving a 6-unit opening.
                        Dim rndOffset As Double = (_random.NextDouble() - 0.5) * (plateW - 8)

                        ' Left side plate segments
                        If rndOffset > -plateW / 2 + 4 Then
                            Dim leftBlock As New Line(New Point3d(-plateW / 2 + 2, yPos, 0), New Point3d(rndOffset - 3, yPos, 0))
                            DirectCast(leftBlock, Entity).ColorIndex = GetRandomBrightColor()
                            _entities.Add(leftBlock)
                        End If

                        ' Right side plate segments
                        If rndOffset < plateW / 2 - 4 Then
                            Dim rightBlock As New Line(New Point3d(rndOffset + 3, yPos, 0), New Point3d(plateW / 2 - 2, yPos, 0))
                            DirectCast(rightBlock, Entity).ColorIndex = GetRandomBrightColor()
                            _entities.Add(rightBlock)
                        End If
                    Next

                    ' 3. Laser-Locked Vertical Alignment Rods
                    For l As Integer = 0 To 2
                        ' x = -28/3, 0 and 28/3. The lines span minB + step_val/2 to minB +
                        ' 1.5·step_val. In the lower half they sit near the far end (-181 to -143
                        ' in the example above); in the upper half they sit near the gap edge.
                        Dim xLoc As Double = -plateW / 3 + l * (plateW / 3)
                        Dim laser As New Line(New Point3d(xLoc, minB + step_val * 0.5, 0), New Point3d(xLoc, minB + step_val * 1.5, 0))
                        DirectCast(laser, Entity).ColorIndex = GetRandomBrightColor() ' Glowing Laser Lock
                        _entities.Add(laser)
                    Next
                Next
            ' Each half gets a grey block, five random-length spikes and four small circles. Each
            ' spike takes two random draws and each circle two.
            Case 6 ' Zeta: Opaque Cuboid Bulkheads with Hanging Spikes
                Dim bridgeW As Double = 30
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)

                    ' 1. Cuboid Steel Anchor ending 15 units short of the gap
                    Dim zoneA As New Polyline()
                    zoneA.AddVertexAt(0, New Point2d(-bridgeW / 2, outer), 0, 0, 0)
                    zoneA.AddVertexAt(1, New Point2d(bridgeW / 2, outer), 0, 0, 0)
                    ' dir points into the barrier here, so the block's inner edge lies 15 units
                    ' back from the gap edge, inside the barrier.
                    zoneA.AddVertexAt(2, New Point2d(bridgeW / 2, inner + dir * 15), 0, 0, 0)
                    zoneA.AddVertexAt(3, New Point2d(-bridgeW / 2, inner + dir * 15), 0, 0, 0)
                    zoneA.Closed = True
                    DirectCast(zoneA, Entity).ColorIndex = 8
                    _entities.Add(zoneA)

                    ' 2. Random length spikes pointing toward the gap
                    Dim spikeCount As Integer = 5
                    For sp As Integer = 0 To spikeCount - 1
                        ' Spikes are centred in five equal 6-unit slots across the 30-unit width,
                        ' at x = -12, -6, 0, 6 and 12. Widths of 4 to 7 let neighbours overlap by
                        ' up to 1 unit.
                        Dim spikeX As Double = -bridgeW / 2 + (sp + 0.5) * (bridgeW / spikeCount)
                        Dim spikeLen As Double = 8 + _random.NextDouble() * 12
                        Dim spikeW As Double = 4 + _random.NextDouble() * 3
                        Dim spike As New Polyline()
                        Dim spikeBase As Double = inner + dir * 15
                        ' The tip lies spikeLen on from the base, toward the gap. spikeLen 12
                        ' leaves it 3 units short of the gap edge, and any spikeLen over 15 carries
                        ' it past the gap edge into the gap.
                        Dim spikeTip As Double = inner + dir * (15 - spikeLen)
                        spike.AddVertexAt(0, New Point2d(spikeX - spikeW / 2, spikeBase), 0, 0, 0)
                        spike.AddVertexAt(1, New Point2d(spikeX + spikeW / 2, spikeBase), 0, 0, 0)
                        spike.AddVertexAt(2, New Point2d(spikeX, spikeTip), 0, 0, 0)
                        spike.Closed = True
                        DirectCast(spike, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(spike)
                    Next

                    ' 3. Small blue droplets near the gap
                    For p As Integer = 0 To 3
                        Dim dropX As Double = (_random.NextDouble() - 0.5) * bridgeW
                        ' Droplets land 2 to 12 units back from the gap edge, across ±15 in X.
                        Dim dropY As Double = inner + dir * (_random.NextDouble() * 10 + 2)
                        Dim drop As New Circle(New Point3d(dropX, dropY, 0), Vector3d.ZAxis, 1.0)
                        DirectCast(drop, Entity).ColorIndex = 5 ' Blue
                        _entities.Add(drop)
                    Next
                Next
            ' Each half gets a frame overhanging the gap by 8 units, three wavy splines along the
            ' edge and seven small circles near it. dir points into the gap here.
            Case 7 ' Eta: Plasma Nebula Vortex Swirling Shield
                Dim barrierW As Double = 30
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, -1, 1)

                    ' 1. Opaque Steel Barricade Frame
                    Dim shroud As New Polyline()
                    shroud.AddVertexAt(0, New Point2d(-barrierW / 2, outer), 0, 0, 0)
                    shroud.AddVertexAt(1, New Point2d(barrierW / 2, outer), 0, 0, 0)
                    shroud.AddVertexAt(2, New Point2d(barrierW / 2, inner + dir * 8), 0, 0, 0)
                    shroud.AddVertexAt(3, New Point2d(-barrierW / 2, inner + dir * 8), 0, 0, 0)
                    shroud.Closed = True
                    DirectCast(shroud, Entity).ColorIndex = 5 ' Steel Blue
                    _entities.Add(shroud)

                    ' 2. Glowing Swirling Vortex (Wide flowing Neon Arcs)
                    For d As Integer = 0 To 2
                        Dim vortexPts As New Point3dCollection()
                        ' Layers d = 0, 1 and 2 sit 0, 3 and 6 units into the gap, with amplitudes
                        ' 3, 2.2 and 1.4.
                        Dim yOffset As Double = inner + dir * (d * 3)
                        Dim amplitude As Double = (3 - d * 0.8)
                        For x As Integer = 0 To 8
                            Dim xPos As Double = -barrierW / 2 + x * (barrierW / 8)
                            ' Nine points at 3.75-unit steps run from x = -15 to 15. Sin(x·π/2)
                            ' cycles 0, 1, 0, -1, so the curve swings one amplitude to each side
                            ' of yOffset. Layer 0 therefore dips 3 units back into the barrier,
                            ' and layer 2 reaches 7.4 units into the gap.
                            Dim yPos As Double = yOffset + Math.Sin(x * Math.PI / 2) * amplitude * dir
                            vortexPts.Add(New Point3d(xPos, yPos, 0))
                        Next
                        Dim layerSpline As New Spline(vortexPts, 3, 0.0)
                        DirectCast(layerSpline, Entity).ColorIndex = If(d = 0, 140, If(d = 1, 150, 160)) ' Teal/Cyan Swirl
                        _entities.Add(layerSpline)
                    Next

                    ' 3. Random Glowing Plasma Pods
                    For p As Integer = 0 To 6
                        Dim px As Double = (_random.NextDouble() - 0.5) * (barrierW - 4)
                        ' Centres lie 1 to 7 units into the gap across x in [-13, 13), with radius
                        ' 0.8 to 2.3.
                        Dim py As Double = inner + dir * (_random.NextDouble() * 6 + 1)
                        Dim pRad As Double = 0.8 + _random.NextDouble() * 1.5
                        Dim bubble As New Circle(New Point3d(px, py, 0), Vector3d.ZAxis, pRad)
                        DirectCast(bubble, Entity).ColorIndex = 7 ' High Intensity White glow
                        _entities.Add(bubble)
                    Next
                Next
            ' Each half gets a 26-wide backdrop, two nested hexagons joined by six lines, and a
            ' small circle at their shared centre, 20 units back in the barrier. dir points into
            ' the barrier.
            Case 8 ' Theta: Neon Star & Hexagonal Lock-on Rings
                Dim hexCornerW As Double = 26
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    ' With gapY1 = -10 the lower centre is y = -30, and with gapY2 = 30 the upper
                    ' one is y = 50.
                    Dim lockY As Double = inner + dir * 20

                    ' 1. Opaque Dark Basalt Backdrop
                    Dim cage As New Polyline()
                    cage.AddVertexAt(0, New Point2d(-hexCornerW / 2, outer), 0, 0, 0)
                    cage.AddVertexAt(1, New Point2d(hexCornerW / 2, outer), 0, 0, 0)
                    cage.AddVertexAt(2, New Point2d(hexCornerW / 2, inner), 0, 0, 0)
                    cage.AddVertexAt(3, New Point2d(-hexCornerW / 2, inner), 0, 0, 0)
                    cage.Closed = True
                    DirectCast(cage, Entity).ColorIndex = 251
                    _entities.Add(cage)

                    ' 2. Geometrical Hexagon Star (composite lines)
                    Dim hexR As Double = 12
                    Dim hexSpike1 As New Polyline()
                    For v As Integer = 0 To 5
                        ' The outer hexagon has radius 12, with vertices at 30° plus multiples of
                        ' 60°. Its half-width is 12·cos 30° ≈ 10.4, inside the 13-unit half-width
                        ' of the backdrop, and it comes no closer than 8 units to the gap edge.
                        Dim angle As Double = v * Math.PI / 3 + Math.PI / 6
                        Dim px As Double = Math.Cos(angle) * hexR
                        Dim py As Double = lockY + Math.Sin(angle) * hexR
                        hexSpike1.AddVertexAt(v, New Point2d(px, py), 0, 0, 0)
                    Next
                    hexSpike1.Closed = True
                    DirectCast(hexSpike1, Entity).ColorIndex = 6 ' Magenta
                    _entities.Add(hexSpike1)

                    Dim hexSpike2 As New Polyline()
                    For v As Integer = 0 To 5
                        Dim angle As Double = v * Math.PI / 3
                        Dim px As Double = Math.Cos(angle) * (hexR * 0.5)
                        Dim py As Double = lockY + Math.Sin(angle) * (hexR * 0.5)
                        hexSpike2.AddVertexAt(v, New Point2d(px, py), 0, 0, 0)
                    Next
                    hexSpike2.Closed = True
                    DirectCast(hexSpike2, Entity).ColorIndex = 4 ' Cyan
                    _entities.Add(hexSpike2)

                    ' Connecting Edges of the Hex Vortex
                    For v As Integer = 0 To 5
                        ' Each line joins outer vertex v (angle v·60° + 30°, radius 12) to inner
                        ' vertex v (angle v·60°, radius 6), so all six links lean the same way
                        ' round.
                        Dim a1 As Double = v * Math.PI / 3 + Math.PI / 6
                        Dim a2 As Double = v * Math.PI / 3
                        Dim x1 As Double = Math.Cos(a1) * hexR
                        Dim y1 As Double = lockY + Math.Sin(a1) * hexR
                        Dim x2 As Double = Math.Cos(a2) * (hexR * 0.5)
                        Dim y2 As Double = lockY + Math.Sin(a2) * (hexR * 0.5)
                        Dim conn As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
                        DirectCast(conn, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(conn)
                    Next

                    ' 3. Lock Nucleus
                    Dim lockNucleus As New Circle(New Point3d(0, lockY, 0), Vector3d.ZAxis, 2.0)
                    DirectCast(lockNucleus, Entity).ColorIndex = 2 ' Yellow
                    _entities.Add(lockNucleus)
                Next
            ' Each half gets a 28-wide plinth and, 20 units back in the barrier, a radius-4 hub
            ' with eight spokes of length 14 and three rings. dir points into the barrier, so the
            ' wheel stays 6 units back from the gap edge.
            Case 9 ' Iota: Opaque Plinth with Spoked Power Wheel
                Dim cylW As Double = 28
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim auraY As Double = inner + dir * 20

                    ' 1. Opaque Granite Foundation Ground Plinth
                    Dim pl As New Polyline()
                    pl.AddVertexAt(0, New Point2d(-cylW / 2, outer), 0, 0, 0)
                    pl.AddVertexAt(1, New Point2d(cylW / 2, outer), 0, 0, 0)
                    pl.AddVertexAt(2, New Point2d(cylW / 2, inner), 0, 0, 0)
                    pl.AddVertexAt(3, New Point2d(-cylW / 2, inner), 0, 0, 0)
                    pl.Closed = True
                    DirectCast(pl, Entity).ColorIndex = 250
                    _entities.Add(pl)

                    ' 2. Power Hub
                    Dim shieldTube As New Circle(New Point3d(0, auraY, 0), Vector3d.ZAxis, 4.0)
                    DirectCast(shieldTube, Entity).ColorIndex = 1 ' Bright Red
                    _entities.Add(shieldTube)

                    ' 3. White Spokes
                    Dim spokeLen As Double = 14
                    Dim spokeCount As Integer = 8
                    For sp As Integer = 0 To spokeCount - 1
                        ' (sp·2)·π/8 equals sp·45°, which spaces the eight spokes evenly round the
                        ' hub. A length of 14 matches the plinth's half-width, so the horizontal
                        ' spokes end on its sides.
                        Dim spokeAngle As Double = (sp * 2) * Math.PI / spokeCount
                        Dim sx As Double = Math.Cos(spokeAngle) * spokeLen
                        Dim sy As Double = auraY + Math.Sin(spokeAngle) * spokeLen
                        Dim spoke As New Line(New Point3d(0, auraY, 0), New Point3d(sx, sy, 0))
                        DirectCast(spoke, Entity).ColorIndex = 7 ' White
                        _entities.Add(spoke)
                    Next

                    ' 4. Concentric Rings
                    For rg As Integer = 1 To 3
                        ' Radii are 14/3, 28/3 and 14; the outermost ring passes through the spoke
                        ' tips.
                        Dim ringR As Double = rg * spokeLen / 3
                        Dim ring As New Circle(New Point3d(0, auraY, 0), Vector3d.ZAxis, ringR)
                        DirectCast(ring, Entity).ColorIndex = 253
                        _entities.Add(ring)
                    Next

                    ' 5. Small Detail Knobs
                    Dim knobX As Double = 3
                    Dim knobY As Double = auraY + 2
                    Dim knob1 As New Circle(New Point3d(knobX, knobY, 0), Vector3d.ZAxis, 1.5)
                    DirectCast(knob1, Entity).ColorIndex = 250
                    _entities.Add(knob1)
                    Dim knob2 As New Circle(New Point3d(knobX + 1.5, knobY, 0), Vector3d.ZAxis, 0.8)
                    DirectCast(knob2, Entity).ColorIndex = 250
                    _entities.Add(knob2)
                Next
            ' Each half gets a 28-wide container, two opposed triangles and three circles 20 units
            ' back in the barrier, plus a zigzag near the edge. dir points into the barrier.
            Case 10 ' Kappa: Opaque Overlapping Neon Radar Scanner Fields
                Dim zoneW As Double = 28
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim scanY As Double = inner + dir * 20

                    ' 1. Heavy Opaque Shell Container
                    Dim bank As New Polyline()
                    bank.AddVertexAt(0, New Point2d(-zoneW / 2, outer), 0, 0, 0)
                    bank.AddVertexAt(1, New Point2d(zoneW / 2, outer), 0, 0, 0)
                    bank.AddVertexAt(2, New Point2d(zoneW / 2, inner), 0, 0, 0)
                    bank.AddVertexAt(3, New Point2d(-zoneW / 2, inner), 0, 0, 0)
                    bank.Closed = True
                    DirectCast(bank, Entity).ColorIndex = 250
                    _entities.Add(bank)

                    ' 2. Rotary Radar Cutter Blades
                    Dim scanR As Double = 22
                    Dim b1 As New Polyline()
                    ' In the large triangle, the apex is scanR/2 = 11 units deeper into the
                    ' barrier. The base is 22 wide and lies scanR/3 ≈ 7.33 units toward the gap,
                    ' about 12.7 units back from the gap edge.
                    b1.AddVertexAt(0, New Point2d(0, scanY + dir * scanR / 2), 0, 0, 0)
                    b1.AddVertexAt(1, New Point2d(-scanR / 2, scanY - dir * scanR / 3), 0, 0, 0)
                    b1.AddVertexAt(2, New Point2d(scanR / 2, scanY - dir * scanR / 3), 0, 0, 0)
                    b1.Closed = True
                    DirectCast(b1, Entity).ColorIndex = 1 ' Red Blade
                    _entities.Add(b1)

                    Dim b2 As New Polyline()
                    Dim pivotD As Double = scanR * 0.5
                    ' pivotD = 11. The small triangle points the other way: its apex is about 3.67
                    ' units toward the gap, and its base is 11 wide and 2.75 units deeper in.
                    b2.AddVertexAt(0, New Point2d(0, scanY - dir * pivotD / 3), 0, 0, 0)
                    b2.AddVertexAt(1, New Point2d(-pivotD / 2, scanY + dir * pivotD / 4), 0, 0, 0)
                    b2.AddVertexAt(2, New Point2d(pivotD / 2, scanY + dir * pivotD / 4), 0, 0, 0)
                    b2.Closed = True
                    DirectCast(b2, Entity).ColorIndex = 2 ' Yellow Blade
                    _entities.Add(b2)

                    ' 3. Radar Scanning Zigzag Cable
                    Dim meshL As New Polyline()
                    Dim baseY As Double = inner + dir * 5
                    Dim step_val As Double = 3.0
                    Dim steps As Integer = 5
                    For st As Integer = 0 To steps
                        ' Six vertices alternate x between -11 and -7 while stepping 3 units
                        ' deeper at a time, from 5 units back to 20 (5, 8, …, 20). This makes an
                        ' open zigzag on the left side.
                        Dim xPos As Double = -zoneW / 2 + 3 + If(st Mod 2 = 0, 0, 4)
                        Dim yPos As Double = baseY + st * step_val * dir
                        meshL.AddVertexAt(st, New Point2d(xPos, yPos), 0, 0, 0)
                    Next
                    DirectCast(meshL, Entity).ColorIndex = 3 ' Neon Green
                    _entities.Add(meshL)

                    ' 4. Three radar node anchors at the blade corners
                    ' Left Node
                    Dim leftNode As New Circle(New Point3d(-scanR / 2, scanY - dir * scanR / 3, 0), Vector3d.ZAxis, 2.0)
                    DirectCast(leftNode, Entity).ColorIndex = 5 ' Blue
                    _entities.Add(leftNode)
                    ' Right Node
                    Dim rightNode As New Circle(New Point3d(scanR / 2, scanY - dir * scanR / 3, 0), Vector3d.ZAxis, 2.0)
                    DirectCast(rightNode, Entity).ColorIndex = 6 ' Magenta
                    _entities.Add(rightNode)
                    ' Top Hanger
                    Dim hNode As New Circle(New Point3d(0, scanY + dir * scanR / 2, 0), Vector3d.ZAxis, 2.0)
                    DirectCast(hNode, Entity).ColorIndex = 4 ' Cyan
                    _entities.Add(hNode)
                Next
            ' Each half gets a frame of corridorWidth, then an I-shaped bracket centred 25 units
            ' back in the barrier. The bracket has two 24-wide plates and a 4-wide web, with four
            ' circles on one plate.
            Case 11 ' Lambda: Clamp Bracket with Yellow Studs
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    ' With gapY1 = -10 the lower bracket centres at y = -35, and with gapY2 = 30
                    ' the upper one at y = 55.
                    Dim clampY As Double = inner + dir * 25

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    ' Upper flange
                    Dim flangeA As New Polyline()
                    ' Flange Y offsets are added in world Y rather than scaled by dir. The bracket
                    ' is symmetric about clampY, so both halves have the same shape.
                    flangeA.AddVertexAt(0, New Point2d(-12, clampY + 8), 0, 0, 0)
                    flangeA.AddVertexAt(1, New Point2d(12, clampY + 8), 0, 0, 0)
                    flangeA.AddVertexAt(2, New Point2d(12, clampY + 5), 0, 0, 0)
                    flangeA.AddVertexAt(3, New Point2d(-12, clampY + 5), 0, 0, 0)
                    flangeA.Closed = True
                    DirectCast(flangeA, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(flangeA)

                    ' Web
                    Dim web As New Polyline()
                    web.AddVertexAt(0, New Point2d(-2, clampY + 5), 0, 0, 0)
                    web.AddVertexAt(1, New Point2d(2, clampY + 5), 0, 0, 0)
                    web.AddVertexAt(2, New Point2d(2, clampY - 5), 0, 0, 0)
                    web.AddVertexAt(3, New Point2d(-2, clampY - 5), 0, 0, 0)
                    web.Closed = True
                    DirectCast(web, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(web)

                    ' Lower flange
                    Dim flangeB As New Polyline()
                    flangeB.AddVertexAt(0, New Point2d(-12, clampY - 5), 0, 0, 0)
                    flangeB.AddVertexAt(1, New Point2d(12, clampY - 5), 0, 0, 0)
                    flangeB.AddVertexAt(2, New Point2d(12, clampY - 8), 0, 0, 0)
                    flangeB.AddVertexAt(3, New Point2d(-12, clampY - 8), 0, 0, 0)
                    flangeB.Closed = True
                    DirectCast(flangeB, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(flangeB)

                    ' Studs
                    For sd As Integer = 0 To 3
                        ' Studs at x = -9, -3, 3 and 9 sit at clampY + 6.5, inside the plate that
                        ' spans +5 to +8. This holds in both halves, because the offset ignores
                        ' dir.
                        Dim studX As Double = -9 + sd * 6
                        Dim stud As New Circle(New Point3d(studX, clampY + 6.5, 0), Vector3d.ZAxis, 1.2)
                        DirectCast(stud, Entity).ColorIndex = 2 ' Yellow
                        _entities.Add(stud)
                    Next
                Next
            ' Each half gets a 20-wide column, four vertical lines from 5 to 40 units back, and
            ' five 2-unit plates across them. dir points into the barrier.
            Case 12 ' Mu: Narrow Column with Rails and Rungs
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)

                    Dim column As New Polyline()
                    column.AddVertexAt(0, New Point2d(-10, outer), 0, 0, 0)
                    column.AddVertexAt(1, New Point2d(10, outer), 0, 0, 0)
                    column.AddVertexAt(2, New Point2d(10, inner), 0, 0, 0)
                    column.AddVertexAt(3, New Point2d(-10, inner), 0, 0, 0)
                    column.Closed = True
                    DirectCast(column, Entity).ColorIndex = 8
                    _entities.Add(column)

                    ' Vertical rails
                    For rl As Integer = 0 To 3
                        ' Rail x values are -7, -2.4, 2.2 and 6.8.
                        Dim railX As Double = -7 + rl * 4.6
                        Dim rail As New Line(New Point3d(railX, inner + dir * 5, 0), New Point3d(railX, inner + dir * 40, 0))
                        DirectCast(rail, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(rail)
                    Next

                    ' Rungs
                    For rn As Integer = 0 To 4
                        ' The plates start 8, 15, 22, 29 and 36 units back, each extends 2 units
                        ' further in, and each is 16 wide.
                        Dim rungY As Double = inner + dir * (8 + rn * 7)
                        Dim rung As New Polyline()
                        rung.AddVertexAt(0, New Point2d(-8, rungY), 0, 0, 0)
                        rung.AddVertexAt(1, New Point2d(8, rungY), 0, 0, 0)
                        rung.AddVertexAt(2, New Point2d(8, rungY + dir * 2), 0, 0, 0)
                        rung.AddVertexAt(3, New Point2d(-8, rungY + dir * 2), 0, 0, 0)
                        rung.Closed = True
                        DirectCast(rung, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(rung)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a 28 by 10 panel centred 20 units back, and
            ' six circles along the panel's middle.
            Case 13 ' Nu: Light Panel with Six Lamps
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim panelY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim panel As New Polyline()
                    ' The panel spans x = ±14, which is 1.5 units past each side of the 25-wide
                    ' frame.
                    panel.AddVertexAt(0, New Point2d(-14, panelY - 5), 0, 0, 0)
                    panel.AddVertexAt(1, New Point2d(14, panelY - 5), 0, 0, 0)
                    panel.AddVertexAt(2, New Point2d(14, panelY + 5), 0, 0, 0)
                    panel.AddVertexAt(3, New Point2d(-14, panelY + 5), 0, 0, 0)
                    panel.Closed = True
                    DirectCast(panel, Entity).ColorIndex = 8
                    _entities.Add(panel)

                    For lp As Integer = 0 To 5
                        ' Lamp x values are -12, -7.2, -2.4, 2.4, 7.2 and 12, each with radius
                        ' 1.5, so the end lamps reach x = ±13.5.
                        Dim lampX As Double = -12 + lp * 4.8
                        Dim lamp As New Circle(New Point3d(lampX, panelY, 0), Vector3d.ZAxis, 1.5)
                        DirectCast(lamp, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(lamp)
                    Next
                Next
            ' Each half gets a frame of corridorWidth and five rows of bricks starting 5 units
            ' back. Each brick is 5 tall with 1-unit joints between rows, and odd rows shift right
            ' by 5 so the joints stagger.
            Case 14 ' Xi: Staggered Brick Wall
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    For row As Integer = 0 To 4
                        ' Rows start 5, 11, 17, 23 and 29 units back, and each brick grows dir·5
                        ' further into the barrier.
                        Dim rowY As Double = inner + dir * (5 + row * 6)
                        Dim offsetX As Double = If(row Mod 2 = 0, 0, 5)
                        For col As Integer = 0 To 2
                            ' Even rows have brickX = -12, -2 and 8; the last would end at 17, and
                            ' Min clips it to 12. Odd rows have -7, 3 and 13; 13 fails brickX < 12
                            ' and is skipped, while 3 + 9 = 12 ends flush. Even rows therefore
                            ' hold three bricks and odd rows two.
                            Dim brickX As Double = -12 + offsetX + col * 10
                            If brickX < 12 Then
                                Dim brick As New Polyline()
                                brick.AddVertexAt(0, New Point2d(brickX, rowY), 0, 0, 0)
                                brick.AddVertexAt(1, New Point2d(Math.Min(brickX + 9, 12), rowY), 0, 0, 0)
                                brick.AddVertexAt(2, New Point2d(Math.Min(brickX + 9, 12), rowY + dir * 5), 0, 0, 0)
                                brick.AddVertexAt(3, New Point2d(brickX, rowY + dir * 5), 0, 0, 0)
                                brick.Closed = True
                                DirectCast(brick, Entity).ColorIndex = GetRandomBrightColor()
                                _entities.Add(brick)
                            End If
                        Next
                    Next
                Next
            ' Each half gets a frame of corridorWidth and, 20 units back, a radius-3 hub, six
            ' spokes from radius 3 to 12 at 60° steps, and a radius-12 rim. The rim stays 8 units
            ' from the gap edge.
            Case 15 ' Omicron: Spoked Wheel
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim wheelY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim hub As New Circle(New Point3d(0, wheelY, 0), Vector3d.ZAxis, 3.0)
                    DirectCast(hub, Entity).ColorIndex = 7 ' White
                    _entities.Add(hub)

                    For sp As Integer = 0 To 5
                        Dim angle As Double = sp * Math.PI / 3
                        Dim x1 As Double = Math.Cos(angle) * 3
                        Dim y1 As Double = wheelY + Math.Sin(angle) * 3
                        Dim x2 As Double = Math.Cos(angle) * 12
                        Dim y2 As Double = wheelY + Math.Sin(angle) * 12
                        Dim spoke As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
                        DirectCast(spoke, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(spoke)
                    Next

                    Dim rim As New Circle(New Point3d(0, wheelY, 0), Vector3d.ZAxis, 12.0)
                    DirectCast(rim, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(rim)
                Next
            ' Each half gets a frame of corridorWidth, two overlapping radius-10 arcs centred at x
            ' = ±6, and two posts, all placed 20 units back.
            Case 16 ' Pi: Twin Arches on Posts
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim archY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    ' Arcs run counterclockwise. For the top half, 0.3 to π - 0.3 is the upper
                    ' part; for the bottom half, π + 0.3 to 2π - 0.3 is the lower part. In both
                    ' halves the arches therefore bulge away from the gap.
                    Dim leftArch As New Arc(New Point3d(-6, archY, 0), 10.0, If(dir > 0, 0.3, Math.PI + 0.3), If(dir > 0, Math.PI - 0.3, 2 * Math.PI - 0.3))
                    DirectCast(leftArch, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(leftArch)

                    Dim rightArch As New Arc(New Point3d(6, archY, 0), 10.0, If(dir > 0, 0.3, Math.PI + 0.3), If(dir > 0, Math.PI - 0.3, 2 * Math.PI - 0.3))
                    DirectCast(rightArch, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(rightArch)

                    ' The posts at x = ±12 run the 20 units from archY to the gap edge.
                    Dim leftPost As New Line(New Point3d(-12, archY, 0), New Point3d(-12, inner, 0))
                    DirectCast(leftPost, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(leftPost)

                    Dim rightPost As New Line(New Point3d(12, archY, 0), New Point3d(12, inner, 0))
                    DirectCast(rightPost, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(rightPost)
                Next
            ' Each half gets a frame of corridorWidth and a 20 by 16 box centred 18 units back and
            ' split by a cross. The box's near side is 10 units from the gap edge.
            Case 17 ' Rho: Crossed Window Block
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim boxY As Double = inner + dir * 18

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim box As New Polyline()
                    box.AddVertexAt(0, New Point2d(-10, boxY - 8), 0, 0, 0)
                    box.AddVertexAt(1, New Point2d(10, boxY - 8), 0, 0, 0)
                    box.AddVertexAt(2, New Point2d(10, boxY + 8), 0, 0, 0)
                    box.AddVertexAt(3, New Point2d(-10, boxY + 8), 0, 0, 0)
                    box.Closed = True
                    DirectCast(box, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(box)

                    Dim crossH As New Line(New Point3d(-10, boxY, 0), New Point3d(10, boxY, 0))
                    DirectCast(crossH, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(crossH)

                    Dim crossV As New Line(New Point3d(0, boxY - 8, 0), New Point3d(0, boxY + 8, 0))
                    DirectCast(crossV, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(crossV)
                Next
            ' Each half gets a frame of corridorWidth, a bar 23 units back, and six lines from 15
            ' to 23 units back at x = -10, -6, …, 10.
            Case 18 ' Sigma: Comb Fence
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim fenceY As Double = inner + dir * 15

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim fenceBar As New Line(New Point3d(-12, fenceY + dir * 8, 0), New Point3d(12, fenceY + dir * 8, 0))
                    DirectCast(fenceBar, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(fenceBar)

                    For pk As Integer = 0 To 5
                        Dim picketX As Double = -10 + pk * 4
                        Dim picket As New Line(New Point3d(picketX, fenceY, 0), New Point3d(picketX, fenceY + dir * 8, 0))
                        DirectCast(picket, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(picket)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a 16 by 10 plate centred 20 units back, and
            ' five 6-unit lines on it at x = -6, -3, 0, 3 and 6.
            Case 19 ' Tau: Barcode Plate
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim plateY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim plate As New Polyline()
                    plate.AddVertexAt(0, New Point2d(-8, plateY - 5), 0, 0, 0)
                    plate.AddVertexAt(1, New Point2d(8, plateY - 5), 0, 0, 0)
                    plate.AddVertexAt(2, New Point2d(8, plateY + 5), 0, 0, 0)
                    plate.AddVertexAt(3, New Point2d(-8, plateY + 5), 0, 0, 0)
                    plate.Closed = True
                    DirectCast(plate, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(plate)

                    For br As Integer = 0 To 4
                        Dim barX As Double = -6 + br * 3
                        Dim stripe As New Line(New Point3d(barX, plateY - 3, 0), New Point3d(barX, plateY + 3, 0))
                        DirectCast(stripe, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(stripe)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, two radius-4 circles at x = ±5 (2 units
            ' apart) centred 18 units back, and a small triangle.
            Case 20 ' Upsilon: Twin Eyes with Red Marker
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim eyeY As Double = inner + dir * 18

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim leftEye As New Circle(New Point3d(-5, eyeY, 0), Vector3d.ZAxis, 4.0)
                    DirectCast(leftEye, Entity).ColorIndex = 5 ' Blue
                    _entities.Add(leftEye)

                    Dim rightEye As New Circle(New Point3d(5, eyeY, 0), Vector3d.ZAxis, 4.0)
                    DirectCast(rightEye, Entity).ColorIndex = 4 ' Cyan
                    _entities.Add(rightEye)

                    Dim marker As New Polyline()
                    ' The triangle spans eyeY + 6 to eyeY + 10 in world Y in both halves. In the
                    ' lower half that lies 12 to 8 units back, on the gap side of the circles; in
                    ' the upper half it lies 24 to 28 units back.
                    marker.AddVertexAt(0, New Point2d(-2, eyeY + 6), 0, 0, 0)
                    marker.AddVertexAt(1, New Point2d(2, eyeY + 6), 0, 0, 0)
                    marker.AddVertexAt(2, New Point2d(0, eyeY + 10), 0, 0, 0)
                    marker.Closed = True
                    DirectCast(marker, Entity).ColorIndex = 1 ' Red
                    _entities.Add(marker)
                Next
            ' Each half gets a frame of corridorWidth and a triangle with a centre post, based 20
            ' units back.
            Case 21 ' Phi: Triangle Truss
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim trussY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    ' The base runs at trussY - 6 from x = -12 to 12, and the apex sits at (0,
                    ' trussY + 8). These offsets ignore dir, so the triangle points up in both
                    ' halves.
                    Dim leftSide As New Line(New Point3d(-12, trussY - 6, 0), New Point3d(0, trussY + 8, 0))
                    DirectCast(leftSide, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(leftSide)

                    Dim rightSide As New Line(New Point3d(12, trussY - 6, 0), New Point3d(0, trussY + 8, 0))
                    DirectCast(rightSide, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(rightSide)

                    Dim baseLine As New Line(New Point3d(-12, trussY - 6, 0), New Point3d(12, trussY - 6, 0))
                    DirectCast(baseLine, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(baseLine)

                    Dim kingPost As New Line(New Point3d(0, trussY - 6, 0), New Point3d(0, trussY + 8, 0))
                    DirectCast(kingPost, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(kingPost)
                Next
            ' Each half gets a frame of corridorWidth, a 28 by 4 bar from 15 to 19 units back, and
            ' seven short lines at x = -12, -8, …, 12.
            Case 22 ' Chi: Toothed Rack
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim rackY As Double = inner + dir * 15

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim rack As New Polyline()
                    rack.AddVertexAt(0, New Point2d(-14, rackY), 0, 0, 0)
                    rack.AddVertexAt(1, New Point2d(14, rackY), 0, 0, 0)
                    rack.AddVertexAt(2, New Point2d(14, rackY + dir * 4), 0, 0, 0)
                    rack.AddVertexAt(3, New Point2d(-14, rackY + dir * 4), 0, 0, 0)
                    rack.Closed = True
                    DirectCast(rack, Entity).ColorIndex = 8
                    _entities.Add(rack)

                    For tk As Integer = 0 To 6
                        Dim toothX As Double = -12 + tk * 4
                        ' -dir points toward the gap, so each tooth runs from 15 units back to 12
                        ' units back.
                        Dim tooth As New Line(New Point3d(toothX, rackY, 0), New Point3d(toothX, rackY - dir * 3, 0))
                        DirectCast(tooth, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(tooth)
                    Next
                Next
            ' Each half gets a frame of corridorWidth and three 8 by 16 boxes centred 18 units
            ' back.
            Case 23 ' Psi: Three Crates
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim crateY As Double = inner + dir * 18

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    For cr As Integer = 0 To 2
                        ' The boxes span x = -10 to -2, 0 to 8 and 10 to 18; the last one extends
                        ' beyond the frame's right side at 12.5.
                        Dim crateX As Double = -10 + cr * 10
                        Dim crate As New Polyline()
                        crate.AddVertexAt(0, New Point2d(crateX, crateY - 8), 0, 0, 0)
                        crate.AddVertexAt(1, New Point2d(crateX + 8, crateY - 8), 0, 0, 0)
                        crate.AddVertexAt(2, New Point2d(crateX + 8, crateY + 8), 0, 0, 0)
                        crate.AddVertexAt(3, New Point2d(crateX, crateY + 8), 0, 0, 0)
                        crate.Closed = True
                        DirectCast(crate, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(crate)
                    Next
                Next
            ' Each half gets a frame of corridorWidth and a radius-10 circle 22 units back, with
            ' six small circles at radius 7, 60° apart.
            Case 24 ' Omega: Ring of Dots
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim ringY As Double = inner + dir * 22

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim ring As New Circle(New Point3d(0, ringY, 0), Vector3d.ZAxis, 10.0)
                    DirectCast(ring, Entity).ColorIndex = 8
                    _entities.Add(ring)

                    For dt As Integer = 0 To 5
                        Dim angle As Double = dt * Math.PI / 3
                        ' Dot centres sit at (7·cos a, ringY + 7·sin a) for a = 0°, 60°, …, 300°.
                        ' With radius 1.5, the dots stay between radii 5.5 and 8.5, inside the
                        ' ring.
                        Dim dot As New Circle(New Point3d(Math.Cos(angle) * 7, ringY + Math.Sin(angle) * 7, 0), Vector3d.ZAxis, 1.5)
                        DirectCast(dot, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(dot)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a 24 by 8 bar centred 15 units back (its
            ' near side 11 units from the gap edge), and four circles at x = -9, -3, 3 and 9.
            Case 25 ' Bar with Four Studs
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim barY As Double = inner + dir * 15

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim bar As New Polyline()
                    bar.AddVertexAt(0, New Point2d(-12, barY - 4), 0, 0, 0)
                    bar.AddVertexAt(1, New Point2d(12, barY - 4), 0, 0, 0)
                    bar.AddVertexAt(2, New Point2d(12, barY + 4), 0, 0, 0)
                    bar.AddVertexAt(3, New Point2d(-12, barY + 4), 0, 0, 0)
                    bar.Closed = True
                    DirectCast(bar, Entity).ColorIndex = 8
                    _entities.Add(bar)

                    For sd As Integer = 0 To 3
                        Dim stud As New Circle(New Point3d(-9 + sd * 6, barY, 0), Vector3d.ZAxis, 1.2)
                        DirectCast(stud, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(stud)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a 28 by 6 bar centred 15 units back, and
            ' three radius-1 circles at x = -10, 0 and 10.
            Case 26 ' Slim Bar with Three Rivets
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim barY As Double = inner + dir * 15

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim bar As New Polyline()
                    bar.AddVertexAt(0, New Point2d(-14, barY - 3), 0, 0, 0)
                    bar.AddVertexAt(1, New Point2d(14, barY - 3), 0, 0, 0)
                    bar.AddVertexAt(2, New Point2d(14, barY + 3), 0, 0, 0)
                    bar.AddVertexAt(3, New Point2d(-14, barY + 3), 0, 0, 0)
                    bar.Closed = True
                    DirectCast(bar, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(bar)

                    For rv As Integer = 0 To 2
                        Dim rivet As New Circle(New Point3d(-10 + rv * 10, barY, 0), Vector3d.ZAxis, 1.0)
                        DirectCast(rivet, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(rivet)
                    Next
                Next
            ' Each half gets a frame of corridorWidth and four parallel 24-unit lines.
            Case 27 ' Stacked Laser Lines
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim laserY As Double = inner + dir * 12

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    For ln As Integer = 0 To 3
                        Dim lineY As Double = laserY + ln * dir * 4
                        Dim laser As New Line(New Point3d(-12, lineY, 0), New Point3d(12, lineY, 0))
                        DirectCast(laser, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(laser)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a triangle based 18 units back, and a line
            ' from the triangle's base to the gap edge.
            Case 28 ' Arrow Head on a Stem
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim arrowY As Double = inner + dir * 18

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim head As New Polyline()
                    head.AddVertexAt(0, New Point2d(-12, arrowY), 0, 0, 0)
                    head.AddVertexAt(1, New Point2d(12, arrowY), 0, 0, 0)
                    ' The apex is dir·10 further in, 28 units back, so the triangle points away
                    ' from the gap.
                    head.AddVertexAt(2, New Point2d(0, arrowY + dir * 10), 0, 0, 0)
                    head.Closed = True
                    DirectCast(head, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(head)

                    Dim stem As New Line(New Point3d(0, arrowY, 0), New Point3d(0, inner, 0))
                    DirectCast(stem, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(stem)
                Next
            ' Each half gets a frame of corridorWidth, two side lines at x = ±10 from the gap edge
            ' to 30 units back, three crossbars at 5, 15 and 25 units back, and one diagonal.
            Case 29 ' Ladder with Diagonal Brace
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim ladderY As Double = inner + dir * 20

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    Dim leftRail As New Line(New Point3d(-10, inner, 0), New Point3d(-10, ladderY + dir * 10, 0))
                    DirectCast(leftRail, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(leftRail)

                    Dim rightRail As New Line(New Point3d(10, inner, 0), New Point3d(10, ladderY + dir * 10, 0))
                    DirectCast(rightRail, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(rightRail)

                    For rn As Integer = 0 To 2
                        Dim rungY As Double = inner + dir * (5 + rn * 10)
                        Dim rung As New Line(New Point3d(-10, rungY, 0), New Point3d(10, rungY, 0))
                        DirectCast(rung, Entity).ColorIndex = GetRandomBrightColor()
                        _entities.Add(rung)
                    Next

                    ' The diagonal runs from (-10, 5 back) to (10, 25 back), joining opposite ends
                    ' of the first and last crossbars.
                    Dim brace As New Line(New Point3d(-10, inner + dir * 5, 0), New Point3d(10, ladderY + dir * 5, 0))
                    DirectCast(brace, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(brace)
                Next
            ' Builds the two halves directly, without the loop. Each gets an 18-wide pipe stopping
            ' 5 units short of its gap edge, a rounded cap ending on the edge, and two small
            ' circles.
            Case 30 ' Green Pipes with Rounded Caps
                Dim pipeW As Double = 18

                Dim lowerPipe As New Polyline()
                lowerPipe.AddVertexAt(0, New Point2d(-pipeW / 2, bottom), 0, 0, 0)
                lowerPipe.AddVertexAt(1, New Point2d(pipeW / 2, bottom), 0, 0, 0)
                lowerPipe.AddVertexAt(2, New Point2d(pipeW / 2, gapY1 - 5), 0, 0, 0)
                lowerPipe.AddVertexAt(3, New Point2d(-pipeW / 2, gapY1 - 5), 0, 0, 0)
                lowerPipe.Closed = True
                DirectCast(lowerPipe, Entity).ColorIndex = 3 ' Green
                _entities.Add(lowerPipe)

                Dim lowerCap As New Polyline()
                lowerCap.AddVertexAt(0, New Point2d(-pipeW / 2 - 4, gapY1 - 10), 0, 0, 0)
                ' A bulge of 1 turns a segment into a half-circle, counterclockwise for positive
                ' values. Vertex 1's segment runs up x = 13 and vertex 3's runs down x = -13, so
                ' both bow outward by 5. That makes the cap 36 wide across gapY1 - 10 to gapY1.
                lowerCap.AddVertexAt(1, New Point2d(pipeW / 2 + 4, gapY1 - 10), 1, 0, 0)
                lowerCap.AddVertexAt(2, New Point2d(pipeW / 2 + 4, gapY1), 0, 0, 0)
                lowerCap.AddVertexAt(3, New Point2d(-pipeW / 2 - 4, gapY1), 1, 0, 0)
                lowerCap.Closed = True
                DirectCast(lowerCap, Entity).ColorIndex = 3
                _entities.Add(lowerCap)

                ' The small circles at x = ±11 and y = gapY1 - 5 sit inside the cap outline,
                ' halfway up it.
                Dim lowerBoltL As New Circle(New Point3d(-pipeW / 2 - 2, gapY1 - 5, 0), Vector3d.ZAxis, 0.8)
                DirectCast(lowerBoltL, Entity).ColorIndex = 4 ' Cyan
                _entities.Add(lowerBoltL)

                Dim lowerBoltR As New Circle(New Point3d(pipeW / 2 + 2, gapY1 - 5, 0), Vector3d.ZAxis, 0.8)
                DirectCast(lowerBoltR, Entity).ColorIndex = 4
                _entities.Add(lowerBoltR)

                Dim upperPipe As New Polyline()
                upperPipe.AddVertexAt(0, New Point2d(-pipeW / 2, top), 0, 0, 0)
                upperPipe.AddVertexAt(1, New Point2d(pipeW / 2, top), 0, 0, 0)
                upperPipe.AddVertexAt(2, New Point2d(pipeW / 2, gapY2 + 5), 0, 0, 0)
                upperPipe.AddVertexAt(3, New Point2d(-pipeW / 2, gapY2 + 5), 0, 0, 0)
                upperPipe.Closed = True
                DirectCast(upperPipe, Entity).ColorIndex = 3
                _entities.Add(upperPipe)

                Dim upperCap As New Polyline()
                ' The upper cap covers gapY2 to gapY2 + 10. Its vertices run the other way round,
                ' so its vertical sides take bulge -1 to curve outward.
                upperCap.AddVertexAt(0, New Point2d(-pipeW / 2 - 4, gapY2 + 10), 0, 0, 0)
                upperCap.AddVertexAt(1, New Point2d(pipeW / 2 + 4, gapY2 + 10), -1, 0, 0)
                upperCap.AddVertexAt(2, New Point2d(pipeW / 2 + 4, gapY2), 0, 0, 0)
                upperCap.AddVertexAt(3, New Point2d(-pipeW / 2 - 4, gapY2), -1, 0, 0)
                upperCap.Closed = True
                DirectCast(upperCap, Entity).ColorIndex = 3
                _entities.Add(upperCap)

                Dim upperBoltL As New Circle(New Point3d(-pipeW / 2 - 2, gapY2 + 5, 0), Vector3d.ZAxis, 0.8)
                DirectCast(upperBoltL, Entity).ColorIndex = 4
                _entities.Add(upperBoltL)

                Dim upperBoltR As New Circle(New Point3d(pipeW / 2 + 2, gapY2 + 5, 0), Vector3d.ZAxis, 0.8)
                DirectCast(upperBoltR, Entity).ColorIndex = 4
                _entities.Add(upperBoltR)
            ' Each beam gets an I-shaped outline, with 24-wide flanges 5 thick at both ends and a
            ' 16-wide web between them. Radius-1.5 bolts are placed every 15 units along the web
            ' centre.
            Case 31 ' Steel I-Beams with Bolt Rows
                Dim webW As Double = 16
                Dim flangeW As Double = 24

                Dim lowerBeam As New Polyline()
                lowerBeam.AddVertexAt(0, New Point2d(-flangeW / 2, bottom), 0, 0, 0)
                lowerBeam.AddVertexAt(1, New Point2d(flangeW / 2, bottom), 0, 0, 0)
                lowerBeam.AddVertexAt(2, New Point2d(flangeW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(3, New Point2d(webW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(4, New Point2d(webW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(5, New Point2d(flangeW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(6, New Point2d(flangeW / 2, gapY1 + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(7, New Point2d(-flangeW / 2, gapY1 + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(8, New Point2d(-flangeW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(9, New Point2d(-webW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(10, New Point2d(-webW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(11, New Point2d(-flangeW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.Closed = True
                DirectCast(lowerBeam, Entity).ColorIndex = 5 ' Blue
                _entities.Add(lowerBeam)

                ' With a negative Step, the loop runs while boltY ≥ bottom + 10. With gapY1 = -10
                ' that gives -20, -35, …, -185, twelve bolts. If gapY1 - 10 is already below
                ' bottom + 10, the loop runs no times.
                For boltY As Double = gapY1 - 10 To bottom + 10 Step -15
                    Dim bolt As New Circle(New Point3d(0, boltY, 0), Vector3d.ZAxis, 1.5)
                    DirectCast(bolt, Entity).ColorIndex = 9
                    _entities.Add(bolt)
                Next

                Dim upperBeam As New Polyline()
                upperBeam.AddVertexAt(0, New Point2d(-flangeW / 2, top), 0, 0, 0)
                upperBeam.AddVertexAt(1, New Point2d(flangeW / 2, top), 0, 0, 0)
                upperBeam.AddVertexAt(2, New Point2d(flangeW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(3, New Point2d(webW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(4, New Point2d(webW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(5, New Point2d(flangeW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(6, New Point2d(flangeW / 2, gapY2 - 5), 0, 0, 0)
                upperBeam.AddVertexAt(7, New Point2d(-flangeW / 2, gapY2 - 5), 0, 0, 0)
                upperBeam.AddVertexAt(8, New Point2d(-flangeW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(9, New Point2d(-webW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(10, New Point2d(-webW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(11, New Point2d(-flangeW / 2, top - 5), 0, 0, 0)
                upperBeam.Closed = True
                DirectCast(upperBeam, Entity).ColorIndex = 150
                _entities.Add(upperBeam)

                ' With gapY2 = 30 this gives 40, 55, …, 190, eleven bolts, the last exactly on the
                ' limit.
                For boltY As Double = gapY2 + 10 To top - 10 Step 15
                    Dim bolt As New Circle(New Point3d(0, boltY, 0), Vector3d.ZAxis, 1.5)
                    DirectCast(bolt, Entity).ColorIndex = 9
                    _entities.Add(bolt)
                Next
            ' Each pipe stops 5 units short of its gap edge and carries a radius-11 half-disc
            ' whose curved side reaches 6 units into the gap.
            Case 32 ' Green Pipes with Domed Ends
                Dim pipeW As Double = 18

                Dim lowerPipe As New Polyline()
                lowerPipe.AddVertexAt(0, New Point2d(-pipeW / 2, bottom), 0, 0, 0)
                lowerPipe.AddVertexAt(1, New Point2d(pipeW / 2, bottom), 0, 0, 0)
                lowerPipe.AddVertexAt(2, New Point2d(pipeW / 2, gapY1 - 5), 0, 0, 0)
                lowerPipe.AddVertexAt(3, New Point2d(-pipeW / 2, gapY1 - 5), 0, 0, 0)
                lowerPipe.Closed = True
                DirectCast(lowerPipe, Entity).ColorIndex = 3 ' Green
                _entities.Add(lowerPipe)

                Dim lowerDome As New Polyline()
                lowerDome.AddVertexAt(0, New Point2d(-pipeW / 2 - 2, gapY1 - 5), 0, 0, 0)
                ' The segment from vertex 1 to vertex 2 runs right to left with bulge 1. That
                ' makes a counterclockwise half-circle about (0, gapY1 - 5) whose top is at gapY1
                ' + 6. Vertex 2 repeats vertex 0, so closing adds no length and the shape is a
                ' half-disc.
                lowerDome.AddVertexAt(1, New Point2d(pipeW / 2 + 2, gapY1 - 5), 1, 0, 0)
                lowerDome.AddVertexAt(2, New Point2d(-pipeW / 2 - 2, gapY1 - 5), 0, 0, 0)
                lowerDome.Closed = True
                DirectCast(lowerDome, Entity).ColorIndex = 4 ' Cyan
                _entities.Add(lowerDome)

                Dim upperPipe As New Polyline()
                upperPipe.AddVertexAt(0, New Point2d(-pipeW / 2, top), 0, 0, 0)
                upperPipe.AddVertexAt(1, New Point2d(pipeW / 2, top), 0, 0, 0)
                upperPipe.AddVertexAt(2, New Point2d(pipeW / 2, gapY2 + 5), 0, 0, 0)
                upperPipe.AddVertexAt(3, New Point2d(-pipeW / 2, gapY2 + 5), 0, 0, 0)
                upperPipe.Closed = True
                DirectCast(upperPipe, Entity).ColorIndex = 3
                _entities.Add(upperPipe)

                Dim upperDome As New Polyline()
                ' With two vertices, the bulge on vertex 0 turns the left-to-right segment into a
                ' counterclockwise half-circle whose lowest point is gapY2 - 6. Closed then adds
                ' the straight return.
                upperDome.AddVertexAt(0, New Point2d(-pipeW / 2 - 2, gapY2 + 5), 1, 0, 0)
                upperDome.AddVertexAt(1, New Point2d(pipeW / 2 + 2, gapY2 + 5), 0, 0, 0)
                upperDome.Closed = True
                DirectCast(upperDome, Entity).ColorIndex = 4
                _entities.Add(upperDome)
            ' The same two beams as style 31, without bolts.
            Case 33 ' Plain Steel I-Beams
                Dim webW As Double = 16
                Dim flangeW As Double = 24

                Dim lowerBeam As New Polyline()
                lowerBeam.AddVertexAt(0, New Point2d(-flangeW / 2, bottom), 0, 0, 0)
                lowerBeam.AddVertexAt(1, New Point2d(flangeW / 2, bottom), 0, 0, 0)
                lowerBeam.AddVertexAt(2, New Point2d(flangeW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(3, New Point2d(webW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(4, New Point2d(webW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(5, New Point2d(flangeW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(6, New Point2d(flangeW / 2, gapY1 + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(7, New Point2d(-flangeW / 2, gapY1 + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(8, New Point2d(-flangeW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(9, New Point2d(-webW / 2, gapY1), 0, 0, 0)
                lowerBeam.AddVertexAt(10, New Point2d(-webW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.AddVertexAt(11, New Point2d(-flangeW / 2, bottom + 5), 0, 0, 0)
                lowerBeam.Closed = True
                DirectCast(lowerBeam, Entity).ColorIndex = 5 ' Blue
                _entities.Add(lowerBeam)

                Dim upperBeam As New Polyline()
                upperBeam.AddVertexAt(0, New Point2d(-flangeW / 2, top), 0, 0, 0)
                upperBeam.AddVertexAt(1, New Point2d(flangeW / 2, top), 0, 0, 0)
                upperBeam.AddVertexAt(2, New Point2d(flangeW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(3, New Point2d(webW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(4, New Point2d(webW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(5, New Point2d(flangeW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(6, New Point2d(flangeW / 2, gapY2 - 5), 0, 0, 0)
                upperBeam.AddVertexAt(7, New Point2d(-flangeW / 2, gapY2 - 5), 0, 0, 0)
                upperBeam.AddVertexAt(8, New Point2d(-flangeW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(9, New Point2d(-webW / 2, gapY2), 0, 0, 0)
                upperBeam.AddVertexAt(10, New Point2d(-webW / 2, top - 5), 0, 0, 0)
                upperBeam.AddVertexAt(11, New Point2d(-flangeW / 2, top - 5), 0, 0, 0)
                upperBeam.Closed = True
                DirectCast(upperBeam, Entity).ColorIndex = 150
                _entities.Add(upperBeam)
            ' Each half gets two line posts at x = ±9 and 1-unit planks every 12 units, running
            ' from each gap edge toward the far end; this style has no frame.
            Case 34 ' Scaffold Towers
                Dim towerW As Double = 18
                For sd As Integer = 0 To 1
                    Dim postX As Double = If(sd = 0, -towerW / 2, towerW / 2)
                    Dim lowerPost As New Line(New Point3d(postX, bottom, 0), New Point3d(postX, gapY1, 0))
                    DirectCast(lowerPost, Entity).ColorIndex = 250
                    _entities.Add(lowerPost)
                    Dim upperPost As New Line(New Point3d(postX, gapY2, 0), New Point3d(postX, top, 0))
                    DirectCast(upperPost, Entity).ColorIndex = 250
                    _entities.Add(upperPost)
                Next

                ' The planks start on the gap edge and step away from it. With gapY1 = -10 that
                ' gives -10, -22, …, -190, sixteen planks, each hanging 1 unit below its Y.
                For plankY As Double = gapY1 To bottom Step -12
                    Dim plank As New Polyline()
                    plank.AddVertexAt(0, New Point2d(-towerW / 2 - 1, plankY), 0, 0, 0)
                    plank.AddVertexAt(1, New Point2d(towerW / 2 + 1, plankY), 0, 0, 0)
                    plank.AddVertexAt(2, New Point2d(towerW / 2 + 1, plankY - 1), 0, 0, 0)
                    plank.AddVertexAt(3, New Point2d(-towerW / 2 - 1, plankY - 1), 0, 0, 0)
                    plank.Closed = True
                    DirectCast(plank, Entity).ColorIndex = 8
                    _entities.Add(plank)
                Next

                ' With gapY2 = 30 this gives 30, 42, …, 198, fifteen planks, each sitting 1 unit
                ' above its Y, so the last one reaches 199.
                For plankY As Double = gapY2 To top Step 12
                    Dim plank As New Polyline()
                    plank.AddVertexAt(0, New Point2d(-towerW / 2 - 1, plankY), 0, 0, 0)
                    plank.AddVertexAt(1, New Point2d(towerW / 2 + 1, plankY), 0, 0, 0)
                    plank.AddVertexAt(2, New Point2d(towerW / 2 + 1, plankY + 1), 0, 0, 0)
                    plank.AddVertexAt(3, New Point2d(-towerW / 2 - 1, plankY + 1), 0, 0, 0)
                    plank.Closed = True
                    DirectCast(plank, Entity).ColorIndex = 8
                    _entities.Add(plank)
                Next
            ' Each half gets a 26-wide shell filled with crossed 26-unit cells, each cell with an
            ' 8-unit square at its centre.
            Case 35 ' Cross-Braced Timber Frame
                Dim frameW As Double = 26
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)

                    Dim shell As New Polyline()
                    shell.AddVertexAt(0, New Point2d(-frameW / 2, outer), 0, 0, 0)
                    shell.AddVertexAt(1, New Point2d(frameW / 2, outer), 0, 0, 0)
                    shell.AddVertexAt(2, New Point2d(frameW / 2, inner), 0, 0, 0)
                    shell.AddVertexAt(3, New Point2d(-frameW / 2, inner), 0, 0, 0)
                    shell.Closed = True
                    DirectCast(shell, Entity).ColorIndex = 30
                    _entities.Add(shell)

                    Dim minY As Double = Math.Min(outer, inner)
                    Dim maxY As Double = Math.Max(outer, inner)
                    ' Cells start at the lower Y and stop before one would pass the upper Y. With
                    ' bottom -200 and gapY1 -10, cells start at -200, -174, …, -44 (seven),
                    ' leaving -18 to -10 uncrossed. With gapY2 30 and top 200, six cells run from
                    ' 30 to 186, leaving 186 to 200. A half less than 26 units tall gets no cells.
                    For braceY As Double = minY To maxY Step 26
                        If braceY + 26 > Math.Max(outer, inner) Then
                            Exit For
                        End If
                        Dim braceA As New Line(New Point3d(-frameW / 2, braceY, 0), New Point3d(frameW / 2, braceY + 26, 0))
                        DirectCast(braceA, Entity).ColorIndex = 251
                        _entities.Add(braceA)
                        Dim braceB As New Line(New Point3d(frameW / 2, braceY, 0), New Point3d(-frameW / 2, braceY + 26, 0))
                        DirectCast(braceB, Entity).ColorIndex = 251
                        _entities.Add(braceB)

                        Dim knot As New Polyline()
                        Dim knotY As Double = braceY + 13
                        knot.AddVertexAt(0, New Point2d(-4, knotY - 4), 0, 0, 0)
                        knot.AddVertexAt(1, New Point2d(4, knotY - 4), 0, 0, 0)
                        knot.AddVertexAt(2, New Point2d(4, knotY + 4), 0, 0, 0)
                        knot.AddVertexAt(3, New Point2d(-4, knotY + 4), 0, 0, 0)
                        knot.Closed = True
                        DirectCast(knot, Entity).ColorIndex = 1 ' Red
                        _entities.Add(knot)
                    Next
                Next
            ' Each half gets a frame of corridorWidth, a mast from the gap edge to 32 units back,
            ' a 20-unit arm 22 units back, a diagonal tie and an open hook.
            Case 36 ' Crane Jib with Hook
                For i As Integer = 0 To 1
                    Dim isTop As Boolean = (i = 1)
                    Dim outer As Double = If(isTop, top, bottom)
                    Dim inner As Double = If(isTop, gapY2, gapY1)
                    Dim dir As Integer = If(isTop, 1, -1)
                    Dim jibY As Double = inner + dir * 22

                    Dim frame As New Polyline()
                    frame.AddVertexAt(0, New Point2d(-corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(1, New Point2d(corridorWidth / 2, outer), 0, 0, 0)
                    frame.AddVertexAt(2, New Point2d(corridorWidth / 2, inner), 0, 0, 0)
                    frame.AddVertexAt(3, New Point2d(-corridorWidth / 2, inner), 0, 0, 0)
                    frame.Closed = True
                    DirectCast(frame, Entity).ColorIndex = 8
                    _entities.Add(frame)

                    ' The mast top at (0, jibY + dir·10) is where the tie starts. The tie ends at
                    ' the arm's right end (8, jibY), which is also the hook's first vertex.
                    Dim mast As New Line(New Point3d(0, inner, 0), New Point3d(0, jibY + dir * 10, 0))
                    DirectCast(mast, Entity).ColorIndex = 2 ' Yellow
                    _entities.Add(mast)

                    Dim jib As New Line(New Point3d(-12, jibY, 0), New Point3d(8, jibY, 0))
                    DirectCast(jib, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(jib)

                    Dim tie As New Line(New Point3d(0, jibY + dir * 10, 0), New Point3d(8, jibY, 0))
                    DirectCast(tie, Entity).ColorIndex = GetRandomBrightColor()
                    _entities.Add(tie)

                    Dim hook As New Polyline()
                    ' The hook drops 6 units toward the gap, then turns 2 units left, ending 14
                    ' units back from the gap edge; it is left open.
                    hook.AddVertexAt(0, New Point2d(8, jibY), 0, 0, 0)
                    hook.AddVertexAt(1, New Point2d(8, jibY - dir * 6), 0, 0, 0)
                    hook.AddVertexAt(2, New Point2d(6, jibY - dir * 8), 0, 0, 0)
                    DirectCast(hook, Entity).ColorIndex = 1 ' Red
                    _entities.Add(hook)
                Next
            ' Any style number outside 1 to 36 gets two plain 25-wide plates, each filling its
            ' barrier from the far end to the gap edge.
            Case Else ' Fallback Standard Colliding Plates
                Dim pTop As New Polyline()
                ' pTop spans bottom to gapY1, which is the lower barrier; pBot spans gapY2 to top.
                pTop.AddVertexAt(0, New Point2d(-corridorWidth / 2, bottom), 0, 0, 0)
                pTop.AddVertexAt(1, New Point2d(corridorWidth / 2, bottom), 0, 0, 0)
                pTop.AddVertexAt(2, New Point2d(corridorWidth / 2, gapY1), 0, 0, 0)
                pTop.AddVertexAt(3, New Point2d(-corridorWidth / 2, gapY1), 0, 0, 0)
                pTop.Closed = True
                DirectCast(pTop, Entity).ColorIndex = 9
                _entities.Add(pTop)

                Dim pBot As New Polyline()
                pBot.AddVertexAt(0, New Point2d(-corridorWidth / 2, gapY2), 0, 0, 0)
                pBot.AddVertexAt(1, New Point2d(corridorWidth / 2, gapY2), 0, 0, 0)
                pBot.AddVertexAt(2, New Point2d(corridorWidth / 2, top), 0, 0, 0)
                pBot.AddVertexAt(3, New Point2d(-corridorWidth / 2, top), 0, 0, 0)
                pBot.Closed = True
                DirectCast(pBot, Entity).ColorIndex = 9
                _entities.Add(pBot)
        End Select
    End Sub

    ''' <summary>
    ''' Moves only the number: PositionX drops by speed·dt, for example by 1.5 units for speed 30
    ''' and dt 0.05. The entities stay where they are until the next Draw. A negative speed or dt
    ''' moves the obstacle right.
    ''' </summary>
    Public Sub Update(dt As Double, speed As Double)
        PositionX -= speed * dt
    End Sub

    ''' <summary>
    ''' Moves all entities from _renderedX to PositionX, then shows them. TransformBy changes the
    ''' entities themselves, so the offset must be the difference from where they sit now. For an
    ''' obstacle made at x = 100 and updated to 98.5, the first Draw shifts by 98.5 and a later one
    ''' at 97 shifts by -1.5. Updates between draws add up into one larger shift. Draw must not run
    ''' after Cleanup, which disposes the entities.
    ''' </summary>
    Public Sub Draw(tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager)
        ' Displacement matrix to shift from _renderedX to PositionX
        Dim mat As Matrix3d = Matrix3d.Displacement(New Vector3d(PositionX - _renderedX, 0, 0))
        For Each ent In _entities
            ent.TransformBy(mat)
            ' The first Draw registers each entity in DirectShortTerm mode; later draws only
            ' refresh each registered entity after its move.
            If Not _addedToTransient Then
                tm.AddTransient(ent, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectShortTerm, 128, _markers)
            Else
                tm.UpdateTransient(ent, _markers)
            End If
        Next
        ' Both fields are set after the loop. The first call has added every entity before the
        ' flag turns True, and matching _renderedX to the new position makes the next call shift
        ' only by further movement.
        _addedToTransient = True
        _renderedX = PositionX
    End Sub

    ''' <summary>
    ''' Ends the obstacle's display. It erases each transient, disposes that entity, and then
    ''' empties the viewport list. The entities cannot be used afterwards, so Cleanup comes once,
    ''' after the last Draw.
    ''' </summary>
    Public Sub Cleanup(tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager)
        For Each ent In _entities
            tm.EraseTransient(ent, _markers)
            ent.Dispose()
        Next
        _markers.Clear()
    End Sub

    ''' <summary>
    ''' Box test in world coordinates that uses only PositionX and the gap numbers, not the entity
    ''' shapes; parts standing in the gap or beyond ±12 play no part. Returns True when the box
    ''' overlaps the obstacle's X band and reaches outside the narrowed gap.
    ''' </summary>
    Public Function CheckCollision(playerBounds As Extents3d) As Boolean
        ' The comparisons are strict, so a box whose edge only touches x = PositionX ± 12 does not
        ' overlap. At PositionX 50 the band is 38 to 62: a box from 30 to 38 is clear, while one
        ' from 30 to 39 is inside it.
        If playerBounds.MaxPoint.X > PositionX - 12 AndAlso playerBounds.MinPoint.X < PositionX + 12 Then
            Dim gapY1 As Double = _gapCenter - _gapSize / 2 + 2
            Dim gapY2 As Double = _gapCenter + _gapSize / 2 - 2
            ' The allowed band is the gap shrunk by 2 units at each side. With gapCenter 10 and
            ' gapSize 40 it is -8 to 28, so a box from -9 to 20 collides although it lies inside
            ' the drawn gap. A gapSize of 4 or less leaves no band, so any box with height
            ' collides.
            If playerBounds.MinPoint.Y < gapY1 OrElse playerBounds.MaxPoint.Y > gapY2 Then Return True
        End If
        Return False
    End Function
End Class
