' Replaces a set of existing columns with new columns of one section, then clears the annotations
' tied to the old ones. Sync generates new columns at the listed columns' positions. It gathers
' tagged texts, dimensions and leader curves by the object ID stored first in their xdata. Each
' old column is erased and matched to the new column whose point lies in a widened box around it;
' a match erases the linked annotations and finishes the new column through
' HoanThienMBCot.HoanThienCot. Tagged hatches near any old position are erased last, all inside
' one transaction committed at the end.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Module ColumnSync

    ''' <summary>
    ''' Returns early without changes when the list is empty, when either side of the template
    ''' section is under 0.00001 or its name is empty, or when no tagged hatch is found.
    ''' </summary>
    Public Sub Sync(CLS As List(Of ColumnInfor), cl As ColumnInfor)
        If CLS.Count = 0 Then EDs.Princ("CLS.count=0", "") : Exit Sub
        If cl.B < 0.00001 OrElse cl.H < 0.00001 OrElse cl.Name = "" Then EDs.Princ(" check cl", "") : Exit Sub
        Dim HAT = EDs.Select(Curs.Editor, 0, "HATCH", -3, 1001, "MIVELIA.VHH.HAT")
        Dim txs = EDs.SelectAll(Curs.Editor, 0, "TEXT", -3, 1001, "MIVELIA.VHH.COL.TXT")
        Dim RDs = EDs.SelectAll(Curs.Editor, 0, "*DIMENSION", -3, 1001, "MIVELIA.VHH.COL.DIM")
        Dim PLs = EDs.SelectAll(Curs.Editor, 0, "*POLYLINE", -3, 1001, "MIVELIA.VHH.COL.LEA")

        If HAT.Count = 0 Then EDs.Princ("Not found Hatchs", "") : Exit Sub

        Using Curs.Document.LockDocument
            '1. Phát sinh
            Dim pts = CLS.Select(Function(x) x.Position).ToArray
            ' Each generated entry pairs a point (Key) with the new column's ObjectId (Value), and
            ' the matching below relies on both.
            Dim newCols = ColumnInforExtensions.GenerateColumns(cl, pts)
            EDs.Princ("clss/pts=" & newCols.Count & "/" & pts.Count, "")
            Debug.Print("clss/pts=" & newCols.Count & "/" & pts.Count)

            Dim db = Curs.Database

            Using tr = Curs.StartTransaction(db)
                Dim cspace = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                '1. Text
                Dim TXTs As New Dictionary(Of ObjectId, DBText) 'Key: customID
                ' Only the first text seen for each stored ID is kept, and texts whose first xdata
                ' ID is null are ignored.
                For Each IdTxt In txs
                    Dim txt = TryCast(tr.GetObject(IdTxt, OpenMode.ForWrite), DBText)
                    If txt IsNot Nothing AndAlso txt.GetXDataForApplication("MIVELIA.VHH.COL.TXT") IsNot Nothing Then
                        Dim cusID = Xdatas.IDNth(txt, 1, "")
                        If cusID <> ObjectId.Null AndAlso Not TXTs.ContainsKey(cusID) Then
                            TXTs.Add(cusID, txt)
                        End If
                    End If
                Next

                '2. Dim
                Dim DIMs As New Dictionary(Of RotatedDimension, ObjectId) 'Value: customID
                ' Dimensions and leader curves are keyed by the object itself, so several of them
                ' may point to the same column ID, and all of them are erased later.
                For Each IdRd In RDs
                    Dim rd = TryCast(tr.GetObject(IdRd, OpenMode.ForWrite), RotatedDimension)
                    If rd IsNot Nothing AndAlso rd.GetXDataForApplication("MIVELIA.VHH.COL.DIM") IsNot Nothing Then
                        Dim cusID = Xdatas.IDNth(rd, 1, "MIVELIA.VHH.COL.DIM")
                        If cusID <> ObjectId.Null AndAlso Not DIMs.ContainsKey(rd) Then
                            DIMs.Add(rd, cusID)
                        End If
                    End If
                Next

                '3. lea
                Dim PLBeams As New Dictionary(Of Curve, ObjectId) 'Value: customID
                For Each IdPL In PLs
                    Dim pl = TryCast(tr.GetObject(IdPL, OpenMode.ForWrite), Curve)
                    If pl IsNot Nothing AndAlso pl.GetXDataForApplication("MIVELIA.VHH.COL.LEA") IsNot Nothing Then
                        Dim cusID = Xdatas.IDNth(pl, 1, "")
                        If cusID <> ObjectId.Null AndAlso Not PLBeams.ContainsKey(pl) Then
                            PLBeams.Add(pl, cusID)
                        End If
                    End If
                Next

                '2. Get each 
                For Each cl0 In CLS
                    ' Old columns without an ID, or already erased, are skipped.
                    If cl0.ObjectId = ObjectId.Null OrElse cl0.ObjectId.IsErased Then Continue For
                    Dim ent = TryCast(tr.GetObject(cl0.ObjectId, OpenMode.ForWrite), Entity)
                    If ent IsNot Nothing Then
                        '2.1. Xóa wLine
                        ent.Erase(True)

                        'lấy điểm XY
                        EDs.Princ(EDs.ToXY(newCols.FirstOrDefault.Key), "")
                        'Lấy Vùng chứa

                        EDs.Princ(EDs.ToXY(ent.Bounds.Value.CoordinatesFull), "")
                        ' The search box is the old column's extents offset by 1.5 times its
                        ' larger side; for example, a 300 by 500 column gives an offset of 750.
                        Dim vung = ent.Bounds.Value.GetOffset(1.5 * Math.Max(cl0.H, cl0.B)).CoordinatesFull
                        ' When no point falls inside the box, FirstOrDefault yields a default pair
                        ' whose Value is ObjectId.Null, which the next check filters out.
                        Dim Kv = newCols.FirstOrDefault(Function(x) Coords.Inside(x.Key, vung))

                        If Kv.Value <> ObjectId.Null AndAlso Coords.Inside(Kv.Key, vung) Then
                            ' The label linked to the old column gets the template's full name and
                            ' is retagged with the new column's ID and point, then it is erased
                            ' like the other old annotations.
                            If TXTs.ContainsKey(cl0.ObjectId) Then
                                TXTs(cl0.ObjectId).TextString = cl.FullName
                                Xdatas.AddXdata(TXTs(cl0.ObjectId), "MIVELIA.VHH.COL.TXT", Kv.Value, Kv.Key, Kv.Key)
                                TXTs(cl0.ObjectId).Erase(True)
                            End If
                            '4. Tạm thời xóa Dim Leader (Có thể phát sinh Leader + Dim)

                            '2.4. Xóa Dim  - RotatedDimension - Zoom
                            For Each kvd In DIMs.Where(Function(x) x.Value = cl0.ObjectId)
                                kvd.Key.Erase(True)
                            Next

                            '2.4. Xóa Leader - Polyline
                            For Each kvl In PLBeams.Where(Function(x) x.Value = cl0.ObjectId)
                                kvl.Key.Erase(True)
                            Next
                            ' The new column is read back from its generated ID, and its data is
                            ' rebuilt from that entity before the finishing step draws its details
                            ' into the current space.
                            Dim clc = TryCast(tr.GetObject(Kv.Value, OpenMode.ForRead), Entity)
                            Dim clinfo = New ColumnInfor(clc)
                            Call HoanThienMBCot.HoanThienCot(clinfo, clc, tr, cspace)
                        End If
                    End If
                Next

                'Xóa Hatch
                For Each hatID In HAT
                    Dim ht = TryCast(tr.GetObject(hatID, OpenMode.ForWrite), Hatch)
                    ' A hatch is erased when the centre of its extents lies closer to any old
                    ' position than half its width plus height; for a 400 by 600 hatch, that limit
                    ' is 500.
                    If ht IsNot Nothing AndAlso ht.Bounds.HasValue AndAlso pts.Any(Function(x) (x.Dist2d(ht.Bounds.Value.Center) < 0.5 * (ht.Bounds.Value.Width + ht.Bounds.Value.Height))) Then
                        ht.Erase(True)
                    End If
                Next

                'Text
                For Each idTxt In txs
                    Dim txt = TryCast(tr.GetObject(idTxt, OpenMode.ForWrite), DBText)
                    ' Texts whose first stored ID is their own ObjectId are also erased.
                    If txt IsNot Nothing AndAlso Xdatas.IDNth(txt, 1, "") = idTxt Then
                        txt.Erase(True)
                    End If
                Next


                ' Nothing erased or edited in this transaction is kept until this commit; an
                ' exception before it discards those changes.
                tr.Commit()
            End Using
        End Using

    End Sub

End Module
End Namespace
