' Replaces each listed block reference with a reference to the block named by a template segment,
' keeping the old reference's properties, position and transform. If the block definition is
' missing, the drawing structure is initialized and the search runs once more. Each new reference
' goes to AddDoor with the template segment, and the old one is erased, all inside one transaction
' committed after the loop.
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong

Namespace Mat_Bang_Tuong
    Module SyncDoorExts
        Public Function Sync(ByVal seg0 As ItemSegment, ByVal ids As List(Of ObjectId)) As PromptStatus
            Dim db = Curs.Database
            Dim ed = acadApp.DocumentManager.MdiActiveDocument.Editor
            If String.IsNullOrEmpty(seg0.BlockName) Then
                MsgBox("Không tồn tại block: " + seg0.BlockName)
                Return PromptStatus.Error
            End If
            Using util_lock_doc = Curs.Document.LockDocument()
                Using tr = Curs.StartTransaction(db)
                    Dim btr_CurrentSpace = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    Dim blockId = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
                    If blockId.IsNull Then
                        '------------ khởi tạo cấu trúc bản vẽ  -------------
                        Khoi_Tao_sxcad()
                        blockId = Tbls.Search(db, seg0.BlockName, Tbls.TBType.Block)
                    End If

                    ' A block still missing after initialization is not in the library, and
                    ' returning here disposes the transaction without committing it.
                    If blockId.IsNull Then
                        MsgBox("Không Tìm thấy block trong thư viện: " + seg0.BlockName)
                        Return PromptStatus.Error
                    End If

                    ' The sample reference is never added to the database; it only serves as the
                    ' source for clones.
                    Using brfSamp As New BlockReference(Point3d.Origin, blockId)
                    For Each id In ids
                        ' The last argument allows erased objects to open; ids that are not block
                        ' references are skipped.
                        Dim spBr = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), BlockReference)
                        If spBr Is Nothing Then
                            Continue For
                        End If
                        Dim clon = TryCast(brfSamp.Clone(), BlockReference)
                        clon.SetPropertiesFrom(spBr)
                        clon.Position = spBr.Position
                        clon.BlockTransform = spBr.BlockTransform
                        Dim seg = ItemSegment.ReadFrom(spBr)
                        ' seg0.T is overwritten in place, so a reference whose T is at most
                        ' 0.00001 reuses the previous reference's T, or the caller's value.
                        If seg.T > 0.00001 Then
                            seg0.T = seg.T
                        End If
                        AddDoor(clon, New List(Of AttributeReference), seg0)
                        spBr.Erase(True)
                    Next
                    End Using
                    tr.Commit()
                End Using
            End Using

            ' OK is returned even when no id was replaced.
            Return PromptStatus.OK
        End Function
    End Module
End Namespace
