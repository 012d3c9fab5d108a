' Decides whether a closed curve is a rectangle by exploding it into segments, and stores its long
' and short side lengths scaled by 0.001 along with a flag saying whether it passed. Separately,
' GetPolyline turns a box given by MinX, MinY, MaxX, MaxY and a rotation Angle into a closed
' four-vertex polyline. The constructor never fills those box properties, so a caller must set
' them before calling GetPolyline.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

#Disable Warning IDE1006 ' Naming Styles
Namespace Tao_Thep
Public Class Rectangle
#Enable Warning IDE1006 ' Naming Styles
    Public Dai As Double = 0
    Public Rong As Double = 0
    Public Curve As Curve = Nothing
    Public Coordinates As Geometry.Point3dCollection

    Sub New()

    End Sub

    Sub New(cv As Curve, Optional princ As Boolean = False)
        Me.Curve = cv
        If cv Is Nothing Then Exit Sub
        Coordinates = Mat_Bang_Dam.Curves.Coordinates(cv)
        ' Segments no longer than 10 are dropped and the rest are sorted shortest first, so
        ' indices 0–1 hold the short sides and 2–3 the long ones.
        Dim lstLine = Mat_Bang_Dam.DBObjectCollections.ToList(Of Autodesk.AutoCAD.DatabaseServices.Curve)(Ents.Explode(cv), Function(x) Curves.Length(x) > 10).OrderBy(Function(x) Curves.Length(x)).ToList

        If princ Then
            EDs.Princ(vbCrLf & "new Rectangle: " & lstLine.Count.ToString() &
                      String.Join(", ", lstLine.Select(Function(x) Curves.Length(x))), "")
        End If

        ' The shape is accepted only with exactly four segments, the two short sides equal within
        ' 0.1, the two long sides equal within 0.1, and the curve area within 0.1 of short × long.
        ' For example, a 6000 by 3000 shape gives sides 3000, 3000, 6000, 6000 and area
        ' 18,000,000, so Dai becomes 6 and Rong 3. Otherwise HasValue stays False and Dai and Rong
        ' stay 0.
        If lstLine.Count = 4 AndAlso
        Maths.Eq(Curves.Length(lstLine(0)), Curves.Length(lstLine(1)), 0.1) AndAlso
        Maths.Eq(Curves.Length(lstLine(2)), Curves.Length(lstLine(3)), 0.1) AndAlso
        Maths.Eq(cv.Area, Curves.Length(lstLine(0)) * Curves.Length(lstLine(2)), 0.1) Then
            HasValue = True
            Me.Dai = Math.Round(lstLine.Max(Function(x) Curves.Length(x)) * 0.001, 5)
            Me.Rong = Math.Round(lstLine.Min(Function(x) Curves.Length(x)) * 0.001, 5)
        End If
    End Sub

    Public Property MinX As Double
    Public Property MinY As Double
    Public Property MaxX As Double
    Public Property MaxY As Double
    Public Property Angle As Double
    Public Property Area As Double
    Public HasValue As Boolean = False
    Function GetPolyline() As Polyline
        Dim pts(3) As Geometry.Point3d
        ' Each corner is rotated about the origin by Angle using (x cos − y sin, x sin + y cos);
        ' with Angle π/2 the point (1,0) maps to (0,1).
        pts(0) = New Geometry.Point3d(MinX * Math.Cos(Angle) - MinY * Math.Sin(Angle), MinX * Math.Sin(Angle) + MinY * Math.Cos(Angle), 0)
        pts(1) = New Geometry.Point3d(MaxX * Math.Cos(Angle) - MinY * Math.Sin(Angle), MaxX * Math.Sin(Angle) + MinY * Math.Cos(Angle), 0)
        pts(2) = New Geometry.Point3d(MaxX * Math.Cos(Angle) - MaxY * Math.Sin(Angle), MaxX * Math.Sin(Angle) + MaxY * Math.Cos(Angle), 0)
        pts(3) = New Geometry.Point3d(MinX * Math.Cos(Angle) - MaxY * Math.Sin(Angle), MinX * Math.Sin(Angle) + MaxY * Math.Cos(Angle), 0)
        Dim pline As Polyline = Curves.FromVertexs(pts)
        pline.Closed = True
        Return pline
    End Function

End Class


Public Class Point2dSimple
    Public Property X As Double
    Public Property Y As Double
    Sub New(x As Double, y As Double)
        Me.X = x
        Me.Y = y
    End Sub
End Class
#Disable Warning IDE1006 ' Naming Styles
End Namespace
#Enable Warning IDE1006 ' Naming Styles
