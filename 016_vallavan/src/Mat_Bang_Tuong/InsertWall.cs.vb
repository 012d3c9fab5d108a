' Replaces each given block reference with a new reference to the block named in seg0, copying the
' old one's properties, position and transform, then erasing the old one. The block is searched in
' the drawing, and if absent Khoi_Tao_sxcad runs before one more search. All edits happen in one
' transaction under a document lock.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Tuong
Module SyncDoorExts
    Function Sync(seg0 As Mat_Bang_Dam.ItemSegment, ids As List(Of ObjectId)) As PromptStatus
        Dim db = Curs.Database
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        If String.IsNullOrEmpty(seg0.BlockName) Then
            MsgBox("Không tồn tại block: " & seg0.BlockName)
            Return PromptStatus.Error
        End If

        Using Curs.Document.LockDocument
            Using tr = Curs.StartTransaction(db)
                Dim space As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                Dim blockid = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
                If blockid.IsNull Then
                    Khoi_Tao_sxcad()
                    blockid = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
                End If

                If blockid.IsNull Then
                    MsgBox("Không Tìm thấy block trong thư viện: " & seg0.BlockName)
                    ' Returning here disposes the transaction without Commit, so no change is
                    ' kept.
                    Return PromptStatus.Error
                End If

                Dim blockRef As New BlockReference(Point3d.Origin, blockid)
                For Each id In ids
                    Dim blkexist = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), BlockReference)
                    If blkexist Is Nothing Then Continue For

                    ' Every replacement is a clone of one template reference built at the origin.
                    Dim blk = TryCast(blockRef.Clone, BlockReference)
                    blk.SetPropertiesFrom(blkexist)
                    blk.Position = blkexist.Position
                    blk.BlockTransform = blkexist.BlockTransform

                    Dim seg1 = Mat_Bang_Dam.ItemSegment.ReadFrom(blkexist)
                    ' seg0.T is overwritten here and carries over to later ids whose own T is not
                    ' above the threshold.
                    If seg1.T > 0.00001 Then seg0.T = seg1.T
                    AddDoor(blk, New List(Of AttributeReference), seg0)

                    blkexist.Erase(True)
                Next

                tr.Commit()
            End Using
        End Using

        Return PromptStatus.OK
    End Function


End Module
End Namespace
