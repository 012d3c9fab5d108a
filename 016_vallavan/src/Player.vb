Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class Player

    Public Property PositionX As Double = 0
    ' PositionY is the figure's origin: its shoes reach 10 below it and its sign 13 above
    Public Property PositionY As Double = 0
    Public Property VelocityY As Double = 0

    Public Sub New()
        PositionX = 0
        PositionY = 0

        ' All parts are built around the origin, matching _renderedX and _renderedY starting at 0,
        ' so the first Draw moves them by the full position.
        _geometry = New List(Of Entity)
        ' Build the figure from AutoCAD entities: a polyline body,
        ' a circle head with two eyes and a mouth, a sign above
        ' the head, arms, legs and shoes
        ' BODY
        Dim body As New Polyline()
        body.AddVertexAt(0, New Point2d(-2.5, -4), 0, 0, 0)
        body.AddVertexAt(1, New Point2d(2.5, -4), 0, 0, 0)
        body.AddVertexAt(2, New Point2d(2.5, 2), 0, 0, 0)
        body.AddVertexAt(3, New Point2d(-2.5, 2), 0, 0, 0)
        body.Closed = True
        body.ColorIndex = 4
        _geometry.Add(body)
        ' HEAD
        Dim head = New Circle(New Point3d(0, 5, 0), Vector3d.ZAxis, 3.5)
        head.ColorIndex = 30
        _geometry.Add(head)
        ' EYES
        Dim circle1 As New Circle(New Point3d(-1.2, 5.5, 0), Vector3d.ZAxis, 0.75)
        circle1.ColorIndex = 7
        _geometry.Add(circle1)
        Dim circle2 As New Circle(New Point3d(1.2, 5.5, 0), Vector3d.ZAxis, 0.75)
        circle2.ColorIndex = 7
        _geometry.Add(circle2)
        Dim line As New Line(New Point3d(-0.45, 5.5, 0), New Point3d(0.45, 5.5, 0))
        line.ColorIndex = 7
        _geometry.Add(line)
        ' MOUTH
        Dim mouth As New Arc(New Point3d(0, 5, 0), 2.2, Math.PI / 4 * 5, Math.PI / 4 * 7)
        mouth.ColorIndex = 7
        _geometry.Add(mouth)

        Dim shape As New Polyline()
        shape.AddVertexAt(0, New Point2d(-4.5, 8), 0, 0, 0)
        shape.AddVertexAt(1, New Point2d(4.5, 8), 0, 0, 0)
        shape.AddVertexAt(2, New Point2d(4.5, 9), 0, 0, 0)
        shape.AddVertexAt(3, New Point2d(-4.5, 9), 0, 0, 0)
        shape.Closed = True
        shape.ColorIndex = 7
        _geometry.Add(shape)

        Dim shape2 As New Polyline()
        ' A bulge of -1 makes a clockwise half circle of radius 4, rising above the sign's top
        ' edge.
        shape2.AddVertexAt(0, New Point2d(-4, 9), -1, 0, 0)
        shape2.AddVertexAt(1, New Point2d(4, 9), 0, 0, 0)
        shape2.Closed = True
        shape2.ColorIndex = 7
        _geometry.Add(shape2)

        Dim mtext As New MText()
        mtext.Contents = "vallaVan"
        mtext.TextHeight = 1.8
        mtext.Attachment = AttachmentPoint.MiddleCenter
        mtext.Location = New Point3d(0, 10.2, 0)
        mtext.ColorIndex = 2
        _geometry.Add(mtext)

        ' Let's also add a couple of "fins" for good measure
        Dim fin1 As New Polyline()
        fin1.AddVertexAt(0, New Point2d(-2.5, 1), 0, 0, 0)
        fin1.AddVertexAt(1, New Point2d(-7, 3), 0, 0, 0)
        fin1.AddVertexAt(2, New Point2d(-7, 2), 0, 0, 0)
        fin1.AddVertexAt(3, New Point2d(-2.5, 0), 0, 0, 0)
        fin1.Closed = True
        fin1.ColorIndex = 30
        _geometry.Add(fin1)

        Dim fin2 As New Polyline()
        fin2.AddVertexAt(0, New Point2d(2.5, 1), 0, 0, 0)
        fin2.AddVertexAt(1, New Point2d(7, -1), 0, 0, 0)
        fin2.AddVertexAt(2, New Point2d(7, 0), 0, 0, 0)
        fin2.AddVertexAt(3, New Point2d(2.5, 2), 0, 0, 0)
        fin2.Closed = True
        fin2.ColorIndex = 30
        _geometry.Add(fin2)

        ' Now let's give him some feet
        Dim foot1 As New Polyline()
        foot1.AddVertexAt(0, New Point2d(-2, -4), 0, 0, 0)
        foot1.AddVertexAt(1, New Point2d(-1, -4), 0, 0, 0)
        foot1.AddVertexAt(2, New Point2d(-1, -9), 0, 0, 0)
        foot1.AddVertexAt(3, New Point2d(-2, -9), 0, 0, 0)
        foot1.Closed = True
        foot1.ColorIndex = 5
        _geometry.Add(foot1)

        Dim foot2 As New Polyline()
        foot2.AddVertexAt(0, New Point2d(1, -4), 0, 0, 0)
        foot2.AddVertexAt(1, New Point2d(2, -4), 0, 0, 0)
        foot2.AddVertexAt(2, New Point2d(2, -9), 0, 0, 0)
        foot2.AddVertexAt(3, New Point2d(1, -9), 0, 0, 0)
        foot2.Closed = True
        foot2.ColorIndex = 5
        _geometry.Add(foot2)

        ' And some shoes
        Dim shoe1 As New Polyline()
        shoe1.AddVertexAt(0, New Point2d(-2.2, -9), 0, 0, 0)
        shoe1.AddVertexAt(1, New Point2d(-0.8, -9), 0, 0, 0)
        shoe1.AddVertexAt(2, New Point2d(-0.8, -10), 0, 0, 0)
        shoe1.AddVertexAt(3, New Point2d(-2.2, -10), 0, 0, 0)
        shoe1.Closed = True
        shoe1.ColorIndex = 8
        _geometry.Add(shoe1)

        Dim shoe2 As New Polyline()
        shoe2.AddVertexAt(0, New Point2d(0.8, -9), 0, 0, 0)
        shoe2.AddVertexAt(1, New Point2d(2.2, -9), 0, 0, 0)
        shoe2.AddVertexAt(2, New Point2d(2.2, -10), 0, 0, 0)
        shoe2.AddVertexAt(3, New Point2d(0.8, -10), 0, 0, 0)
        shoe2.Closed = True
        shoe2.ColorIndex = 8
        _geometry.Add(shoe2)
    End Sub

    Private _lastJumpTime As Long = 0

    Public Function CanJump() As Boolean
        ' We can only jump after a certain time, to prevent
        ' "bunny hop"-type artificial height gains
        Return (Now.Ticks - _lastJumpTime > 2000000)
    End Function

    Public Sub Jump()
        ' We'll gain an upward velocity
        VelocityY = 120
        ' We'll also record the current time, so we can prevent rebounds
        ' and see whether we can jump or not
        _lastJumpTime = Now.Ticks
    End Sub

    Public Sub Update(dt As Double, gravity As Double)
        ' Update the velocity and then the position based on
        ' the time-step and gravity
        VelocityY += gravity * dt
        PositionY += VelocityY * dt
    End Sub

    Private _geometry As New List(Of Entity)

    ' A last thing to do is officially the rendering of the figure

    Private _renderedX As Double = 0
    Private _renderedY As Double = 0
    Private _markers As New IntegerCollection()

    Public Sub Draw(tm As TransientManager, ids As IntegerCollection)
        ' We'll make the move from the rendered to the current position,
        ' transform the underlying geometry and handle both firsttime
        ' and subsequent "draw requests", allowing for the graphics 
        ' system to manage our transient graphics
        Dim vec As Vector3d = New Vector3d(
            PositionX - _renderedX,
            PositionY - _renderedY,
            0
          )
        Dim xf As Matrix3d = Matrix3d.Displacement(vec)
        For Each ent As Entity In _geometry
            ent.TransformBy(xf)
            ' Only the first time will we be adding the
            ' geometry
            If ids.Contains(CInt(ent.GetHashCode())) Then
                ' We need to ask the transient manager to
                ' update the graphics
                tm.UpdateTransient(ent, _markers)
            Else
                tm.AddTransient(
                    ent,
                    TransientDrawingMode.DirectShortTerm,
                    128,
                    _markers
                  )
                ' We also need to record it to make sure
                ' we no longer add the geometry itself
                ids.Add(CInt(ent.GetHashCode()))
            End If
        Next
        ' These must track what was drawn, or the next displacement is wrong.
        _renderedX = PositionX
        _renderedY = PositionY
    End Sub

    ' Make sure to clean up the graphics once the game is done

    Public Sub Cleanup(tm As TransientManager)
        For Each ent As Entity In _geometry
            ' The transient is erased before the entity is disposed; the disposed entities cannot
            ' be drawn again after Cleanup.
            tm.EraseTransient(ent, _markers)
            ent.Dispose()
        Next
        _markers.Clear()
    End Sub

    Public ReadOnly Property Bounds() As Extents3d
        Get
            ' Derive the player's bounds from a fixed box
            ' around the current position
            Dim ext As New Extents3d(
                New Point3d(PositionX - 7, PositionY - 10, 0),
                New Point3d(PositionX + 7, PositionY + 13, 0)
              )
            Return ext
        End Get
    End Property
End Class
