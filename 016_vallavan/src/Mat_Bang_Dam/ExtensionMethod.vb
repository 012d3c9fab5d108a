' Extension helpers for AutoCAD drawing work: finding a centre line across a four-sided outline,
' cloning and resolving objects by ObjectId, measuring an entity's extents, parsing numbers, and
' moving or scaling groups of entities. Each database helper opens its own transaction, does its
' read or edit, and commits before returning. So any entity handed back comes from a transaction
' that has already ended. The measuring helpers take their two corner points from
' MatCatDam.FindMinMaxPointObject. The generic list helpers accept List(Of T) and quietly skip
' items that are not Entity.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports ACSM = Autodesk.AutoCAD.ApplicationServices
Imports Newtonsoft.Json


Namespace Mat_Bang_Dam
Public Module ExtensionMethod
    ''' <summary>
    ''' Explodes the curve and uses the segments parallel to a reference line as the long sides; the
    ''' remaining segments are the short ends. The reference is ln, or else the longest segment if
    ''' that is a Line. The method returns Nothing if the curve has three or fewer segments, if the
    ''' reference is not a Line, or if the short ends do not number exactly two. For a 100 by 20
    ''' rectangle, the two 100-long sides match, the 20-long ends remain, the result joins the ends'
    ''' midpoints and offset becomes 20. Offset is left unchanged whenever Nothing is returned.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetMainLine(ByVal cv As Curve, ByRef offset As Double, Optional ByVal ln As Line = Nothing) As Line
        Dim result As Line = Nothing
        If cv IsNot Nothing Then
            Dim lstPLs As List(Of Curve) = Curves.Explode(cv).ToList(Of Curve)()
            If lstPLs.Count <= 3 Then Return Nothing
            If ln Is Nothing Then ln = TryCast(lstPLs.OrderBy(Function(x) Curves.Length(x)).LastOrDefault, Line)
            If ln Is Nothing Then Return Nothing
            ' The reference segment itself and its opposite side both pass this parallel test,
            ' with tolerances 0.01 and 0.1.
            Dim lst = lstPLs.Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(ln.StartPoint.GetVectorTo(ln.EndPoint), New Tolerance(0.01, 0.1))).ToList
            Dim lstCos = lstPLs.Except(lst).ToList

            ' ToList never yields Nothing, so the count test is what matters: a shape with a third
            ' crossing segment, or with every segment parallel, gives no line.
            If lstCos IsNot Nothing AndAlso lstCos.Count = 2 Then
                result = New Line(Curves.MidPoint(lstCos(0)).GetUpperLeft(Curves.MidPoint(lstCos(1))), Curves.MidPoint(lstCos(0)).GetLowerRight(Curves.MidPoint(lstCos(1))))
                offset = Curves.Length(lstCos(0))
                Return result
            End If
        End If


        Return result
    End Function

    ''' <summary>
    ''' Opens the object read-only in the working database and returns the copy made by
    ''' DBObject.Clone. The copy is not appended to any block table record here, so the caller must
    ''' add it to the database before it appears in the drawing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(ByVal id As ObjectId) As DBObject
        Dim obj As DBObject = Nothing
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim BlkRef As DBObject = tr.GetObject(id, OpenMode.ForRead)

            obj = TryCast(BlkRef.Clone(), DBObject)

            tr.Commit()
        End Using
        Return obj
    End Function

    ''' <summary>
    ''' Resolves each id in the active document's database in collection order. Ids whose object is
    ''' not an Entity are dropped, so the list can be shorter than the collection.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ConverToEntity(ByVal objectIdCollection As ObjectIdCollection) As List(Of Entity)
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = docCurrent.Editor
        Dim db As Database = docCurrent.Database

        ' An empty collection gives a zero-length array here, and the method returns an empty
        ' list.
        Dim ids(objectIdCollection.Count - 1) As ObjectId
        objectIdCollection.CopyTo(ids, 0)
        Dim entities As New List(Of Entity)

        Using trans As Transaction = db.TransactionManager.StartTransaction
            For Each Obj As ObjectId In ids
                Dim entity As Entity = TryCast(trans.GetObject(Obj, OpenMode.ForWrite), Entity)
                If entity IsNot Nothing Then
                    entities.Add(entity)
                End If

            Next
            trans.Commit()
        End Using

        Return entities
    End Function

    ''' <summary>
    ''' Collects ObjectIds without reading the database. Items that are not Entity, and entities
    ''' whose ObjectId is null (not yet added to a database), are skipped.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ConverToObjectIdCollection(Of T)(entities As List(Of T)) As ObjectIdCollection
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = docCurrent.Editor
        Dim db As Database = docCurrent.Database
        Dim objectIdCollection As New ObjectIdCollection()
        Using trans As Transaction = db.TransactionManager.StartTransaction
            For Each Obj In entities
                Dim entity As Entity = TryCast(Obj, Entity)
                If entity IsNot Nothing AndAlso Not entity.ObjectId.IsNull Then
                    objectIdCollection.Add(entity.ObjectId)

                End If
            Next
            trans.Commit()
        End Using

        Return objectIdCollection
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ConverToEntity(ByVal objectId As ObjectId) As Entity
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = docCurrent.Editor
        Dim db As Database = docCurrent.Database
        Dim entity As Entity
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' TryCast leaves entity as Nothing when the id refers to a non-entity object such as a
            ' table record.
            entity = TryCast(trans.GetObject(objectId, OpenMode.ForWrite), Entity)
            trans.Commit()
        End Using
        Return entity
    End Function

    ''' <summary>
    ''' Tìm trung điểm của 2 điểm.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetCenterObject(ByVal entity As Entity) As Point3d
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docCurrent.Database
        Dim center As New Point3d()
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim blkTblModel As BlockTableRecord = TryCast(trans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' The centre is whatever MatCatDam.GetMidPoint returns for items 0 and 1 of
            ' FindMinMaxPointObject's result.
            Dim point1 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(0)
            Dim point2 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(1)
            center = MatCatDam.GetMidPoint(point1, point2)
            trans.Commit()
        End Using
        Return center
    End Function

    ''' <summary>
    ''' Lấy chiều dài theo trục X.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetDistanceX(ByVal entity As Entity, Optional ByVal roundValue As Integer = 0) As Double
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docCurrent.Database
        Dim distance As New Double()
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim blkTblModel As BlockTableRecord = TryCast(trans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim point1 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(0)
            Dim point2 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(1)
            ' The absolute X difference of the two points is rounded to roundValue decimals with
            ' Math.Round's default round-half-to-even. With X values 2.5 and 0 and roundValue 0,
            ' the result is 2, not 3.
            distance = Math.Round(Math.Abs(point1.X - point2.X), roundValue)
            trans.Commit()
        End Using
        Return distance
    End Function

    ''' <summary>
    ''' Lấy chiều dài theo trục Y.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetDistanceY(ByVal entity As Entity, Optional ByVal roundValue As Integer = 0) As Double
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docCurrent.Database
        Dim distance As New Double()
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim blkTblModel As BlockTableRecord = TryCast(trans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim point1 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(0)
            Dim point2 As Point3d = MatCatDam.FindMinMaxPointObject(entity)(1)
            ' Same calculation on Y. Y values 3.5 and 0 round to 4, because 4 is the even
            ' neighbour.
            distance = Math.Round(Math.Abs(point1.Y - point2.Y), roundValue)
            trans.Commit()
        End Using
        Return distance
    End Function

    ''' <summary>
    ''' Chuyển đổi dạng String to Double.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ConverStringToDouble(ByVal text As String) As Double

        Dim value As Double = 0
        ' TryParse uses the current culture and sets value to 0 on failure. So Nothing, an empty
        ' string or "abc" all return 0, the same as the text "0".
        Double.TryParse(text, value)
        Return value
    End Function

    ''' <summary>
    ''' Di chuyển một tập các đối tượng.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub MoveList(Of T)(ByVal entities As List(Of T), ByVal point1 As Point3d, ByVal point2 As Point3d)
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docCurrent.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim blkTblModel As BlockTableRecord = TryCast(trans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each obj In entities
                Dim entity As Entity = TryCast(obj, Entity)
                ' Entities not in a database or already erased are skipped. Each remaining entity
                ' is reopened for write by its ObjectId, so the move happens inside this
                ' transaction even when the caller's object came from a finished one.
                If entity IsNot Nothing AndAlso Not entity.ObjectId.IsNull AndAlso Not entity.ObjectId.IsErased Then
                    Dim ent As Entity = TryCast(trans.GetObject(entity.ObjectId, OpenMode.ForWrite), Entity)
                    ' The displacement runs from point1 to point2. For (0,0,0) to (10,5,0), every
                    ' entity shifts by 10 in X and 5 in Y.
                    Dim v As Vector3d = point1.GetVectorTo(point2)
                    ent.TransformBy(Matrix3d.Displacement(v))
                End If
            Next
            ' Without Commit, disposing the transaction would roll back every transform made in
            ' the loop.
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Scale tập hợp đối tượng.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub ScaleList(Of T)(ByVal entities As List(Of T), ByVal point As Point3d, ByVal scaleVal As Double)
        Dim docCurrent As ACSM.Document = ACSM.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docCurrent.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim blkTblModel As BlockTableRecord = TryCast(trans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each obj In entities
                Dim entity As Entity = TryCast(obj, Entity)
                If entity IsNot Nothing AndAlso Not entity.ObjectId.IsNull AndAlso Not entity.ObjectId.IsErased Then
                    Dim ent As Entity = TryCast(trans.GetObject(entity.ObjectId, OpenMode.ForWrite), Entity)
                    ' Uniform scaling about point. With scaleVal 2 and point at the origin, a
                    ' vertex at (1,0,0) moves to (2,0,0), doubling its distance from point.
                    ent.TransformBy(Matrix3d.Scaling(scaleVal, point))
                End If
            Next
            ' As in MoveList, the scaling only persists in the database because of this Commit.
            trans.Commit()
        End Using
    End Sub

End Module
End Namespace
