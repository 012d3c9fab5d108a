' Builds and adjusts rotated dimensions in the working drawing. SplitDimension sorts a run of
' points and creates one RotatedDimension in the DIM_MB100 style for each consecutive pair. It
' sends short end segments to PlaceNear, which chooses the Start or End of the dimension line and
' calls Place. Place and the DimLinePoint helpers share one construction: a Line between the
' extension-line origins, slid by Move onto DimLinePoint, so that its ends are the ends of the
' dimension line. The dimensions are only collected here and are not appended to any database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib

Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface
Module AddDims
    Enum DimLocation
        Middle = 0
        Start = 1
        [End] = 2
        Leader = 3
    End Enum
    Enum DimDirectional
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
    End Enum

    Public Function SplitDimension(pts As List(Of Point3d), Optional tol As Double = 1) As DBObjectCollection
        Dim ents As New DBObjectCollection
        Dim adr = pts
        ' Sorting by distance to a point 1e10 below and to the left of the first input orders the
        ' points along the run. For example, (1000,0), (0,0), (500,0) become 0, 500, 1000. An
        ' empty list fails here, and a single point yields an empty collection.
        adr = adr.OrderBy(Function(x) x.DistanceTo(New Point3d(adr(0).X - 10000000000, adr(0).Y - 10000000000, 0))).ToList

        Dim an = adr(0).GetAngleTo(adr(adr.Count - 1))
        ' When the first and last X agree within 0.1, the run is treated as vertical and the
        ' dimension line sits 750 along angle 0 from the first point; otherwise it is offset 800
        ' perpendicular to the run.
        Dim mid = If(Maths.Eq(adr(0).X, adr.Last.X, 0.1), Coords.Polar(adr(0), 0, 750), Coords.PolarDown(adr(0), an + PI / 2, 800))

        Dim style_id As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "DIM_MB100", Tbls.TBType.DimStyle)

        For i As Integer = 0 To adr.Count - 1 - 1
            Dim d As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension(an, adr(i), adr(i + 1), mid, "", style_id)

            ' Segments no longer than tol, such as those between duplicate points, are dropped, so
            ' the result can hold fewer than Count - 1 dimensions.
            If d.Measurement > tol Then
                ents.Add(d)
            End If
            ' A segment under 300 has its text pushed to its outer end: the first segment toward
            ' adr(0), and the last one only when there are at least four points.
            If i = 0 AndAlso d.Measurement < 300 Then
                AddDims.PlaceNear(d, adr(0))
            End If
            If i = adr.Count - 2 AndAlso adr.Count > 3 AndAlso d.Measurement < 300 Then
                AddDims.PlaceNear(d, adr.Last)
            End If
        Next

        Return ents
    End Function

    Sub PlaceNear(dm As Autodesk.AutoCAD.DatabaseServices.RotatedDimension, pt As Autodesk.AutoCAD.Geometry.Point3d)
        Dim di As Point3d = AddDims.DimLinePoint1(dm)
        Dim df As Point3d = AddDims.DimLinePoint2(dm)
        Dim pn = Coords.Near(pt, di, df)
        ' If the end of the dimension line nearest pt lies within 0.1 of its start, the text goes
        ' to Start (1); otherwise it goes to End (2).
        AddDims.Place(dm, If(Maths.Eq(pn.DistanceTo(di), 0, 0.1), 1, 2))
    End Sub

    Sub Move(ent As Curve, pt As Point3d)
        ' With extend set to True, GetClosestPointTo gives the foot on the infinite curve, so for
        ' a Line this slides it sideways until it passes through pt.
        ent.TransformBy(Matrix3d.Displacement(ent.GetClosestPointTo(pt, True).GetVectorTo(pt)))
    End Sub

    Function DimLinePoint1(dm As RotatedDimension) As Point3d
        Dim xl1 = dm.XLine1Point
        ' XLine2Point is replaced by whichever of the two points one Measurement from XLine1Point
        ' along Rotation Coords.Near returns, so the line follows the dimension direction instead
        ' of running diagonally between the origins.
        Dim xl2 = Coords.Near(dm.XLine2Point, Coords.Polar(dm.XLine1Point, dm.Rotation, dm.Measurement), Coords.Polar(dm.XLine1Point, dm.Rotation, -dm.Measurement))
        Dim l = New Line(xl1, xl2)
        Move(l, dm.DimLinePoint)
        Return l.StartPoint
    End Function

    Function DimLinePoint2(dm As RotatedDimension) As Point3d
        Dim xl1 = dm.XLine1Point
        Dim xl2 = Coords.Near(dm.XLine2Point, Coords.Polar(dm.XLine1Point, dm.Rotation, dm.Measurement), Coords.Polar(dm.XLine1Point, dm.Rotation, -dm.Measurement))
        Dim l = New Line(xl1, xl2)
        Move(l, dm.DimLinePoint)
        Return l.EndPoint
    End Function

    ''' <summary>
    ''' An aligned dimension measures directly between its origins, so no substitution is made.
    ''' </summary>
    Function DimLinePoint1(dm As AlignedDimension) As Point3d
        Dim xl1 = dm.XLine1Point
        Dim xl2 = dm.XLine2Point
        Dim l = New Line(xl1, xl2)
        Move(l, dm.DimLinePoint)
        Return l.StartPoint
    End Function

    Function DimLinePoint2(dm As AlignedDimension) As Point3d
        Dim xl1 = dm.XLine1Point
        Dim xl2 = dm.XLine2Point
        Dim l = New Line(xl1, xl2)
        Move(l, dm.DimLinePoint)
        Return l.EndPoint
    End Function

    ''' <summary>
    ''' pt is loosely typed: a Point3d gives an explicit position, a number gives an offset length
    ''' for Start or End, and for Leader it is read as an offset vector.
    ''' </summary>
    Sub Place(dm As RotatedDimension, loc As DimLocation, Optional pt As Object = Nothing)
        ' Any exception is swallowed, and the dimension keeps whatever settings were applied
        ' before the failure.
        Try
            Dim xl1 = dm.XLine1Point
            Dim xl2 = Coords.Near(dm.XLine2Point, Coords.Polar(dm.XLine1Point, dm.Rotation, dm.Measurement), Coords.Polar(dm.XLine1Point, dm.Rotation, -dm.Measurement))
            Dim l = New Line(xl1, xl2)
            Move(l, dm.DimLinePoint)
            Dim p As Point3d = l.StartPoint
            If loc = DimLocation.Middle Then
                dm.Dimtmove = 0
                If pt IsNot Nothing Then
                    dm.TextPosition = pt
                Else
                    dm.Dimtmove = 2
                    dm.Dimatfit = 2
                End If
            ElseIf loc = DimLocation.Start OrElse loc = DimLocation.End Then
                Dim mes = xl1.DistanceTo(xl2)
                dm.Dimtmove = 0
                If Not pt Is Nothing AndAlso TypeOf pt Is Point3d Then
                    p = pt
                    ' The text is nudged from p toward the farther extension origin by min(1,
                    ' 0.1·mes), for example 0.5 when mes = 5, or by a unit step when mes is about
                    ' zero.
                    dm.TextPosition = p + If(mes > 0.001, Math.Min(1, 0.1 * mes) * Coords.Near(p, xl1, xl2).GetVectorTo(Coords.Far(p, xl1, xl2)).GetNormal, Coords.Near(p, xl1, xl2).GetVectorTo(Coords.Far(p, xl1, xl2)).GetNormal)
                Else
                    p = If(loc = DimLocation.End, l.EndPoint, l.StartPoint)
                    Dim m As Double = Maths.CDouble(pt, 0)
                    ' For m ≤ 0 the shift has that same small length but points from the farther
                    ' origin toward the nearer one, placing the text just past the chosen end; a
                    ' positive m, such as 300, shifts exactly 300.
                    Dim by = If(m <= 0, If(mes > 0.001, Math.Min(1, 0.1 * mes) * Coords.Far(p, xl1, xl2).GetVectorTo(Coords.Near(p, xl1, xl2)).GetNormal, Coords.Far(p, xl1, xl2).GetVectorTo(Coords.Near(p, xl1, xl2)).GetNormal), Coords.Far(p, xl1, xl2).GetVectorTo(Coords.Near(p, xl1, xl2)).GetNormal * m)
                    dm.TextPosition = p + by
                End If
            ElseIf loc = DimLocation.Leader AndAlso pt IsNot Nothing Then
                dm.Dimtmove = 1
                ' The text goes to the dimension line's midpoint plus pt as a vector; a pt that is
                ' not a Point3d fails the CType and is absorbed by the Catch.
                dm.TextPosition = Coords.MidPointTo(l.StartPoint, l.EndPoint, 0.5) + CType(pt, Point3d).GetAsVector
            End If
        Catch
        End Try
    End Sub
    Sub Reset(dm As RotatedDimension)
        dm.UsingDefaultTextPosition = True
    End Sub

    ''' <summary>
    ''' Only Start and End are handled; any other location leaves the dimension unchanged.
    ''' </summary>
    Sub Place(dm As RotatedDimension, loc As DimLocation, x As Double, y As Double)
        Try
            Dim xl1 = dm.XLine1Point
            Dim xl2 = Coords.Near(dm.XLine2Point, Coords.Polar(dm.XLine1Point, dm.Rotation, dm.Measurement), Coords.Polar(dm.XLine1Point, dm.Rotation, -dm.Measurement))
            Dim l = New Line(xl1, xl2)
            Move(l, dm.DimLinePoint)
            xl1 = l.StartPoint
            xl2 = l.EndPoint
            Dim mes = xl1.DistanceTo(xl2)
            If loc = DimLocation.Start OrElse loc = DimLocation.End Then
                dm.Dimtmove = 1
                Dim p As Point3d = If(loc = DimLocation.End, l.EndPoint, l.StartPoint)
                ' v points outward from the chosen end along the dimension line, so a positive x
                ' moves the text beyond that end.
                Dim v As Vector3d = If(loc = DimLocation.End, xl1.GetVectorTo(xl2), xl2.GetVectorTo(xl1)).GetNormal
                Dim s As Point3d = p + v * x + v.RotateBy(PI / 2, Vector3d.ZAxis) * Maths.Abs(y)
                Dim f As Point3d = p + v * x + v.RotateBy(3 * PI / 2, Vector3d.ZAxis) * Maths.Abs(y)
                ' Of the two points |y| to either side, y > 0 takes the one nearer the midpoint of
                ' the measured origins and y ≤ 0 takes the farther one. For example, End with x =
                ' 200 and y = -150 places the text 200 past the end and 150 on the side away from
                ' the measured points.
                dm.TextPosition = If(y > 0, Coords.Near(Coords.MidPointTo(dm.XLine1Point, dm.XLine2Point, 0.5), s, f), Coords.Far(Coords.MidPointTo(dm.XLine1Point, dm.XLine2Point, 0.5), s, f))
            End If
        Catch
        End Try
    End Sub
End Module
