' Handles a story marker block. CreateNewStoryBlockTableRecord builds the block definition once
' per database. FindStoryBlock picks the inserted reference nearest a given point and returns its
' position and XData. All three public names hold the same string, so the block name and the XData
' application name match.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Acad_Utils
Imports vallavan.Mat_Bang_Dam.EDs
Imports vallavan.Shop_Thep_Dam
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Module StoryManages
    Public StoryBlock = "VALLAVAN_STORY_BLOCK"
    Public XName = "VALLAVAN_STORY_BLOCK"
    Public XName3D = "VALLAVAN_STORY_BLOCK"

    Public Function CreateNewStoryBlockTableRecord(db As Database, Optional scale As Double = 1) As ObjectId
        Dim blockId = Tbls.Search(db, StoryBlock, Tbls.TBType.Block)
        ' An existing definition is reused, so the scale argument affects the geometry only when
        ' the block is first created.
        If Not blockId.IsNull Then Return blockId
        Using tr = db.TransactionManager.StartTransaction
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim btr As New BlockTableRecord()
            btr.Name = StoryBlock

            blockId = bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)

            Dim circ As New Circle(Point3d.Origin, Vector3d.ZAxis, 20 * scale)
            Tbls.SetLayer(circ, "0")
            circ.ColorIndex = 0
            btr.AppendEntity(circ)
            tr.AddNewlyCreatedDBObject(circ, True)

            Dim line1 As New Line(New Point3d(0, -30 * scale, 0), New Point3d(0, 30 * scale, 0))
            Tbls.SetLayer(line1, "0")
            line1.ColorIndex = 0
            btr.AppendEntity(line1)
            tr.AddNewlyCreatedDBObject(line1, True)

            ' The horizontal line is cloned from the vertical one so it keeps the same layer and
            ' colour before its end points change.
            line1 = TryCast(line1.Clone, Line)
            line1.StartPoint = New Point3d(-30 * scale, 0, 0)
            line1.EndPoint = New Point3d(30 * scale, 0, 0)
            btr.AppendEntity(line1)
            tr.AddNewlyCreatedDBObject(line1, True)

            tr.Commit()
        End Using

        Return blockId
    End Function

    Public Function FindStoryBlock(db As Database, ByRef pt As Point3d, ByRef rb As ResultBuffer) As ObjectId
        Dim blkrefId As ObjectId = ObjectId.Null
        Dim ids = SelectAll(Curs.Editor,
                    0,
                    "INSERT",
                    2,
                    StoryBlock)
        If ids.Count = 0 Then Return blkrefId

        Dim brs As List(Of BlockReference)

        Using tr = db.TransactionManager.StartTransaction()
            ' The ByRef point is copied because a VB lambda cannot use a ByRef parameter.
            Dim basePt = pt
            brs = ids.
            Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)).
            OrderBy(Function(br) br.Position.DistanceTo(basePt)).
            ToList
            blkrefId = brs(0).ObjectId
            ' pt and rb are overwritten only when a reference is found; with none, they keep the
            ' caller's values and ObjectId.Null is returned.
            pt = brs(0).Position
            rb = brs(0).GetXDataForApplication(XName3D)
            tr.Commit()
        End Using

        Return blkrefId
    End Function

End Module


