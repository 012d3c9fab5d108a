' Wraps a straight segment between two 3D points and offers sampling, 2D intersection and distance
' tests that delegate to Intersect2dExtension, plus writing the segment into the current space as
' a Line entity. The extension module writes a whole list of segments in one transaction.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Class Ln3d
    Public Property Length As Double
    Public Property StartPoint As Point3d
    Public Property EndPoint As Point3d

    Public Sub New(p1 As Point3d, p2 As Point3d)
        StartPoint = p1
        EndPoint = p2
        ' Length is worked out only here; assigning StartPoint or EndPoint later does not change
        ' it.
        Length = StartPoint.DistanceTo(EndPoint)
    End Sub
    Function GetSamplePoints(n As Integer) As List(Of Point3d)
        Dim lsPoints As New List(Of Point3d)
        ' A zero-length segment or n below 2 gives just the two endpoints, which may coincide.
        If Maths.Eq(StartPoint.DistanceTo(EndPoint), 0, 0.000000001) OrElse n < 2 Then
            lsPoints = New List(Of Point3d) From {StartPoint, EndPoint}
        Else
            ' Khoang cach giua cac diem chia
            Dim a1 = Length / n
            ' Vector chuan giua cac diem
            Dim vlen = StartPoint.GetVectorTo(EndPoint).GetNormal * a1

            Dim cnt = 0
            Dim ptlen = StartPoint

            ' Them vao diem dau tien
            lsPoints.Add(ptlen)
            ' The extra 0.1 step of slack absorbs floating drift so the last step still lands on
            ' the end. With Length 10 and n 4 the step is 2.5 and the loop yields points at 0,
            ' 2.5, 5, 7.5 and 10, stopping before 12.5.
            Do While (ptlen + vlen).DistanceTo(StartPoint) < Length + 0.1 * a1
                ptlen += vlen
                lsPoints.Add(ptlen)
                cnt += 1
            Loop
            ' Chi them vao diem cuoi neu khac
            If lsPoints.Last.DistanceTo(EndPoint) > 0.1 * a1 Then
                lsPoints.Add(EndPoint)
            End If
        End If
        Return lsPoints
    End Function
    Function CrossP(thatl3d As Ln3d, tp As Intersect) As Boolean
        Return Intersect2dExtension.CrossP(StartPoint, EndPoint, thatl3d.StartPoint, thatl3d.EndPoint, tp, False)
    End Function
    Function Dist2d(pt As Point3d) As Double
        ' Stays Double.MaxValue when the projection fails, for example on a zero-length segment,
        ' so callers comparing minima ignore that case.
        Dim resFinal As Double = Double.MaxValue
        Dim res As Double = 0
        Dim b = Intersect2dExtension.Dist2d(pt, StartPoint, EndPoint, res)
        If b Then
            resFinal = Math.Min(resFinal, res)
        End If
        Return resFinal
    End Function
    Overrides Function ToString() As String
        Return StartPoint.ToString & " " & EndPoint.ToString
    End Function
    Function ToDatabase() As ObjectId
        Dim idr = ObjectId.Null
        Dim db = HostApplicationServices.WorkingDatabase
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ent = New Line(StartPoint, EndPoint)
            idr = btr.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            tr.Commit()
        End Using
        Return idr
    End Function
End Class

Module Ln3dExtensions
    <Extension()>
    Function ToDatabase(lns As List(Of Ln3d)) As ObjectIdCollection
        Dim ids = New ObjectIdCollection
        Dim db = HostApplicationServices.WorkingDatabase
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each item In lns
                Dim ent = New Line(item.StartPoint, item.EndPoint)
                ids.Add(btr.AppendEntity(ent))
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
        Return ids
    End Function
End Module
End Namespace
