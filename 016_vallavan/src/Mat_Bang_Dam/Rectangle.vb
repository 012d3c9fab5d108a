' Describes an AutoCAD curve as a rectangle. The constructor explodes the curve and keeps the
' pieces longer than 10. When exactly four pieces remain, forming two equal pairs whose product
' matches the curve's area, it sets HasValue and stores scaled side lengths in Dai and Rong.
' GetBound uses the same exploding step to align a copy of the curve and wrap its bounding box in
' a new Rectangle.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Class Rectangle
    Public Dai As Double = 0
    Public Rong As Double = 0
    Public Region As Region = Nothing
    Public Curve As Curve = Nothing
    Public Coordinates As Point3dCollection
    Public HasValue As Boolean = False
    Public Sub New()
        'do nothing
    End Sub
    Public Sub New(cv As Curve)
        Curve = cv
        If Not IsNothing(cv) Then
            Coordinates = Curves.Coordinates(cv)
            Dim cvs = DBObjectCollections.ToList(Curves.Explode(cv)) _
                .ToList(Of Curve)(Function(x) Curves.Length(x) > 10) _
                .OrderBy(Function(x) Curves.Length(x)).ToList
            ' Pieces are sorted by ascending length, so cvs(0) and cvs(1) are the short pair and
            ' cvs(2) and cvs(3) the long pair. For a 500 by 2000 outline, the area of 1000000
            ' equals 500*2000, so the check passes.
            If cvs.Count = 4 Then 'neu la  hinh chu nhat
                If Maths.Eq(Curves.Length(cvs(0)), Curves.Length(cvs(1)), 0.1) AndAlso
            Maths.Eq(Curves.Length(cvs(2)), Curves.Length(cvs(3)), 0.1) AndAlso
            Maths.Eq(cv.Area, Curves.Length(cvs(0)) * Curves.Length(cvs(2)), 0.1) Then
                    HasValue = True
                    ' Lengths are scaled by 0.001 and rounded to five decimals, so the 2000 by 500
                    ' outline gives Dai = 2 and Rong = 0.5.
                    Dai = Math.Round(cvs.Max(Function(x) Curves.Length(x)) * 0.001, 5)
                    Rong = Math.Round(cvs.Min(Function(x) Curves.Length(x)) * 0.001, 5)
                End If
            End If
        End If
        Region = cv.ToRegion
    End Sub
    Public Property IsCount As Boolean
    Public Property ObjectId As ObjectId
    Friend Function GetBxH() As String
        ' The format "0.##" keeps at most two decimals, so Dai 2 and Rong 0.5 give "2*0.5".
        Return Dai.ToString("0.##") & "*" & Rong.ToString("0.##")
    End Function
    Friend Function GetBound() As Rectangle
        If Not IsNothing(Curve) Then
            Dim cvs = DBObjectCollections.ToList(Curves.Explode(Curve)) _
                .ToList(Of Curve)(Function(x) Curves.Length(x) > 10) _
                .OrderBy(Function(x) -Curves.Length(x)).ToList
            If cvs.Count > 0 Then
                Dim cv = cvs.First
                Dim newCv = CType(Curve.Clone, Curve)
                ' Moves the midpoint of the longest piece to the origin and turns its direction
                ' onto the X axis. The bounds are then taken in that frame, so the returned
                ' Rectangle sits at the origin rather than at the curve's drawing position.
                newCv.TransformBy(Matrix3d.AlignCoordinateSystem(Curves.MidPoint(cv), cv.StartPoint.GetVectorTo(cv.EndPoint).GetNormal, cv.StartPoint.GetVectorTo(cv.EndPoint).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis))
                Dim plines As Polyline = newCv.Bounds.Value.ToPolyline()
                Return New Rectangle(plines)
            End If
        End If
        Return Nothing
    End Function
End Class
End Namespace
