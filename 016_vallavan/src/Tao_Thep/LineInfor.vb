' Takes a snapshot of a curve for later geometry work: a clone, its id, bounds, centre,
' coordinates, layer, and the straight segments found by exploding it. AddCurve explodes each
' curve first and wraps every piece, so a polyline gives one LineInfor per segment.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep
Public Class LineInfor
    Public ObjectId As ObjectId
    Public Extents3d As Extents3d
    Public Layer As String = ""
    Public PTS As List(Of Point3d)
    Public LNS As New List(Of Ln3d)
    Public Center As Point3d
    Public Curve As Curve = Nothing
    Public Sub New(ByVal db As Curve)
        Curve = TryCast(db.Clone, Curve)
        ObjectId = db.ObjectId
        Extents3d = db.Bounds
        Center = Extents3d.Center
        PTS = db.Coordinates.ToList
        Layer = db.Layer
        Dim ln As Line = Nothing
        ' Only pieces that are Line objects become Ln3d segments, and arcs are dropped; every
        ' exploded piece is disposed because none is added to a database here.
        For Each o In db.Explode
            ln = TryCast(o, Line)
            If ln IsNot Nothing Then
                LNS.Add(New Ln3d(ln.StartPoint, ln.EndPoint))
            End If
            o.Dispose()
        Next
    End Sub
End Class
Friend Module LineInforExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddCurve(ByVal lns As List(Of LineInfor), ByVal cv As Curve)
        ' Each piece is disposed after wrapping, which is fine because the constructor keeps its
        ' own clone.
        For Each ln As Curve In cv.Explode
            Dim ln1 = (New LineInfor(ln))
            lns.Add(ln1)
            ln.Dispose()
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddCurve(ByVal lns As List(Of LineInfor), cvs As List(Of Entity))
        Dim cv As Curve = Nothing
        For Each o In cvs
            ' Entities that are not curves are ignored.
            If TypeOf o Is Curve Then
                cv = o
                lns.AddCurve(cv)
            End If
        Next
    End Sub
End Module
End Namespace
