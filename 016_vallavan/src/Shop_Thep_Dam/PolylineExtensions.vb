' Provides Polyline helpers for cutting out part of a curve and for joining two polylines that
' meet end to end. JoinPolyline uses IsConnectTo to find the shared end, then ReverseByPoint to
' orient both curves before it appends the second curve's vertices to the first. IsConnectTo
' compares points with IsEqualTo.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Object
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports System.Linq
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Internal
Imports System.Xml.XPath

Namespace Shop_Thep_Dam
Module PolylineExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetSubcurve(ByVal pline As Polyline, ByVal from As Double, ByVal [to] As Double, Optional ByVal sailech As Double = 0.1) As Polyline
        Dim subcurve As New Polyline()

        ' The range must be increasing and lie inside [0, Length], otherwise an ArgumentException
        ' is thrown before any splitting.
        If from >= [to] OrElse from < 0 OrElse [to] > pline.Length Then
            Throw New ArgumentException("Các giá trị 'from' và 'to' không hợp lệ.")
        End If

        Dim startPoint As Point3d = pline.GetPointAtDist(from)
        Dim endPoint As Point3d = pline.GetPointAtDist([to])

        Dim splitCurves = pline.GetSplitCurves(New Point3dCollection() From {startPoint, endPoint}).Cast(Of Polyline)
        ' For a 10-long polyline with from=2 and to=5, the split gives pieces 0–2, 2–5 and 5–10,
        ' and only 2–5 has ends within sailech of both points. First throws if no piece matches.
        subcurve = splitCurves.Where(Function(pl) (pl.StartPoint.DistanceTo(startPoint) < sailech OrElse pl.EndPoint.DistanceTo(startPoint) < sailech) AndAlso (pl.StartPoint.DistanceTo(endPoint) < sailech OrElse pl.EndPoint.DistanceTo(endPoint) < sailech)).First()

        Return subcurve
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsConnectTo(ByVal pline1 As Polyline, pline2 As Polyline, Optional ByVal lech As Double = 3.0) As Point3d?
        Dim p1Start As Point3d = pline1.StartPoint
        Dim p1End As Point3d = pline1.EndPoint
        Dim p2Start As Point3d = pline2.StartPoint
        Dim p2End As Point3d = pline2.EndPoint

        ' The start of pline1 is tested first, and the returned point is pline1's own end, not
        ' pline2's, even when they are up to lech apart.
        If IsEqualTo(p1Start, p2Start, lech) OrElse IsEqualTo(p1Start, p2End, lech) Then
            Return p1Start
        ElseIf IsEqualTo(p1End, p2Start, lech) OrElse IsEqualTo(p1End, p2End, lech) Then
            Return p1End
        Else
            Return Nothing
        End If
    End Function

    Public Function IsEqualTo(ByVal point1 As Point3d, point2 As Point3d, ByVal tolerance As Double) As Boolean
        Return point1.DistanceTo(point2) <= tolerance
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ReverseByPoint(ByVal pline As Polyline, pt As Point3d, Optional ByVal start As Boolean = True)
        Dim distance1 = pt.DistanceTo(pline.StartPoint)
        Dim distance2 = pt.DistanceTo(pline.EndPoint)

        ' Equal distances never reverse; start=True leaves pt nearest the start, False leaves it
        ' nearest the end.
        If start Then
            If distance2 < distance1 Then
                pline.ReverseCurve()
            End If
        ElseIf distance2 > distance1 Then
            pline.ReverseCurve()
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub JoinPolyline(ByVal pline1 As Polyline, pline2 As Polyline)
        Dim connectPoint = IsConnectTo(pline1, pline2)
        If connectPoint.HasValue Then
            ' pline1 is made to end at the junction and pline2 to begin there; both are changed in
            ' place.
            ReverseByPoint(pline1, connectPoint.Value, False)
            ReverseByPoint(pline2, connectPoint.Value)
            ' The bulge of pline2's first segment moves onto pline1's last vertex, so the joining
            ' arc is kept.
            pline1.SetBulgeAt(pline1.NumberOfVertices - 1, pline2.GetBulgeAt(0))
            ' Index 0 is skipped because it duplicates pline1's end vertex; added vertices get
            ' zero widths.
            For i = 1 To pline2.NumberOfVertices - 1
                pline1.AddVertexAt(pline1.NumberOfVertices, pline2.GetPoint2dAt(i), pline2.GetBulgeAt(i), 0, 0)
            Next
        End If
    End Sub
End Module
End Namespace
