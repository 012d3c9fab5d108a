' Planar helpers over AutoCAD extents and point lists. Inside runs an even-odd crossing test on X
' and Y only, and InsideP applies it to an extents rectangle built from the named-corner helpers.
' The corner and middle helpers derive points from Extents3d with Z forced to 0, except TopRight.
' FromVertexs and FromExtents build lightweight polylines, and the extents overloads all reach the
' rectangle builder.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Cot
Public Class Curves

    ''' <summary>
    ''' Even-odd rule: each edge from j (previous vertex, starting at the last, so the ring closes
    ''' implicitly) to i that straddles testPoint.Y and crosses it left of testPoint.X flips the
    ''' result. The half-open Y test keeps horizontal edges out, so the division never sees a zero.
    ''' An empty polygon gives False. E.g. square (0,0),(0,10),(10,10),(10,0) with (5,5): only the
    ''' left edge crosses at X 0 &lt; 5, so True.
    ''' </summary>
    Public Shared Function Inside(testPoint As Point3d, polygon As Point3dCollection) As Boolean
        Inside = False
        Dim j = polygon.Count - 1

        For i = 0 To polygon.Count - 1
            If (polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y) OrElse (polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >= testPoint.Y) Then
                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then
                    Inside = Not Inside
                End If
            End If

            j = i
        Next
    End Function

    ''' <summary>
    ''' The extents become a four-corner polygon in the order max, top-left, min, bottom-right.
    ''' </summary>
    Public Shared Function InsideP(pt As Point3d, ext2 As Extents3d) As Boolean
        InsideP = Inside(pt, New Point3dCollection() From {ext2.MaxPoint, TopLeft(ext2), ext2.MinPoint, BottomRight(ext2)})
    End Function

    Public Shared Function MiddleCenter(ext As Extents3d) As Point3d
        MiddleCenter = New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function

    Public Shared Function MiddleLeft(ext As Extents3d) As Point3d
        MiddleLeft = New Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function

    Public Shared Function MiddleRight(ext As Extents3d) As Point3d
        MiddleRight = New Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function

    Public Shared Function TopLeft(ext As Extents3d) As Point3d
        TopLeft = New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
    End Function

    Public Shared Function TopCenter(ext As Extents3d) As Point3d
        TopCenter = New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0)
    End Function

    Public Shared Function BottomCenter(ext As Extents3d) As Point3d
        BottomCenter = New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Unlike the other helpers, this returns MaxPoint unchanged, including its Z.
    ''' </summary>
    Public Shared Function TopRight(ext As Extents3d) As Point3d
        TopRight = ext.MaxPoint
    End Function

    Public Shared Function BottomRight(ext As Extents3d) As Point3d
        BottomRight = New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Returns Nothing for fewer than two points; the count is passed as the polyline's initial
    ''' vertex capacity, and the index expression inserts vertices at 0,1,2… in order.
    ''' </summary>
    Public Shared Function FromVertexs(pts As Point3dCollection) As Polyline
        Dim pline As Polyline = Nothing
        If pts.Count > 1 Then
            pline = New Polyline(pts.Count)
            Dim index As Integer = 0
            For Each pt As Point3d In pts
                pline.AddVertexAt(Math.Min(Threading.Interlocked.Increment(index), index - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next
        End If
        Return pline
    End Function

    ''' <summary>
    ''' Same as the collection overload but takes the points directly and gives no capacity.
    ''' </summary>
    Public Shared Function FromVertexs(ParamArray pts() As Point3d) As Polyline
        Dim pline As Polyline = Nothing
        If pts.Length > 1 Then
            pline = New Polyline
            Dim index As Integer = 0
            For Each pt In pts
                pline.AddVertexAt(Math.Min(Threading.Interlocked.Increment(index), index - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next
        End If
        Return pline
    End Function

    ''' <summary>
    ''' ToPolyline and FromExtents(ext) both return the five-vertex rectangle from the two-point
    ''' FromExtents.
    ''' </summary>
    Public Shared Function ToPolyline(ext As Extents3d) As Polyline
        Return FromExtents(ext.MinPoint, ext.MaxPoint)
    End Function

    Public Shared Function FromExtents(ext As Extents3d) As Polyline
        Return FromExtents(ext.MinPoint, ext.MaxPoint)
    End Function

    ''' <summary>
    ''' Vertices run min → top-left → max → bottom-right → min; closed by repeating the start, with
    ''' Z dropped.
    ''' </summary>
    Public Shared Function FromExtents(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
        Return FromVertexs(MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0), MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0), MinPoint)
    End Function

End Class
End Namespace
