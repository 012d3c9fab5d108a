' Replaces existing columns in the drawing with columns generated from one template column, and
' removes the annotation tied to the old columns. Sync first collects hatches, texts, dimensions
' and polylines that carry the column xdata application names. It then maps each annotation to the
' column id stored in its xdata. Under one document lock and one transaction, it erases each old
' column, matches it to a generated column by position, clears the old labels, dimensions and
' leaders, and finishes the new column. Nearby hatches are erased before the single commit.
Imports System
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Diagnostics
Imports System.Linq
Namespace Mat_Bang_Dam
Public Module ColumnSync

    ''' <summary>
    ''' CLS must be non-empty, and the template must have B and H above 0.00001 and a non-empty
    ''' Name; otherwise a message is printed and nothing in the drawing changes.
    ''' </summary>
    Public Sub Sync(CLS As List(Of ColumnInfor), cl As ColumnInfor)
        If CLS.Count = 0 Then
            EDs.Princ("CLS.count=0")
            Return
        End If
        If cl.B < 0.00001 OrElse cl.H < 0.00001 OrElse cl.Name = "" Then
            EDs.Princ(" check cl")
            Return
        End If

        Dim idhat = EDs.Select(Curs.Editor, 0, "HATCH", -3, 1001, "MIVELIA.VHH.HAT")
        Dim idstxt = EDs.SelectAll(Curs.Editor, 0, "TEXT", -3, 1001, "MIVELIA.VHH.COL.TXT")
        Dim idsdim = EDs.SelectAll(Curs.Editor, 0, "*DIMENSION", -3, 1001, "MIVELIA.VHH.COL.DIM")
        Dim idslea = EDs.SelectAll(Curs.Editor, 0, "*POLYLINE", -3, 1001, "MIVELIA.VHH.COL.LEA")

        ' If no tagged hatch is found, the whole sync stops, even when tagged texts, dimensions or
        ' leaders exist.
        If idhat.Count = 0 Then
            EDs.Princ("Not found Hatchs")
            Return
        End If

        Using Curs.Document.LockDocument()
            ' create new cls 
            Dim pts = CLS.Select(Function(x) x.Position).ToArray()
            Dim newCols = cl.GenerateColumns(pts)
            EDs.Princ("clss/pts=" & newCols.Count & "/" & pts.Count)
            Debug.Print("clss/pts=" & newCols.Count & "/" & pts.Count)


            Dim dwg As Database = Curs.Database
            Using tr As Transaction = Curs.StartTransaction(dwg)
                Dim bt As BlockTableRecord = TryCast(tr.GetObject(dwg.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                ' Each text is keyed by the column id in its first xdata id; when two texts name
                ' the same column, only the first one seen is kept.
                Dim dictxt As New Dictionary(Of ObjectId, DBText)

                For Each id As ObjectId In idstxt
                    Dim txt = TryCast(tr.GetObject(id, OpenMode.ForWrite), DBText)
                    If txt IsNot Nothing AndAlso txt.GetXDataForApplication("MIVELIA.VHH.COL.TXT") IsNot Nothing Then
                        Dim cid = Xdatas.IDNth(txt, 1)
                        If cid <> ObjectId.Null AndAlso Not dictxt.ContainsKey(cid) Then
                            dictxt.Add(cid, txt)
                        End If
                    End If
                Next
                ' Dimensions and leaders are keyed by the entity itself, with the column id as the
                ' value, so several can belong to one column; only RotatedDimension objects are
                ' kept.
                Dim dicdim As New Dictionary(Of RotatedDimension, ObjectId)
                For Each id As ObjectId In idsdim
                    Dim [dim] = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                    If [dim] IsNot Nothing AndAlso [dim].GetXDataForApplication("MIVELIA.VHH.COL.DIM") IsNot Nothing Then
                        Dim cid = Xdatas.IDNth([dim], 1, "MIVELIA.VHH.COL.DIM")
                        If cid <> ObjectId.Null AndAlso Not dicdim.ContainsKey([dim]) Then
                            dicdim.Add([dim], cid)
                        End If
                    End If
                Next
                Dim diclea As New Dictionary(Of Curve, ObjectId)
                For Each id As ObjectId In idslea
                    Dim lea = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If lea IsNot Nothing AndAlso lea.GetXDataForApplication("MIVELIA.VHH.COL.LEA") IsNot Nothing Then
                        Dim cid = Xdatas.IDNth(lea, 1)
                        If cid <> ObjectId.Null AndAlso Not diclea.ContainsKey(lea) Then
                            diclea.Add(lea, cid)
                        End If
                    End If
                Next


                ' Columns with a null or erased id are skipped and keep their annotation.
                For Each cL0 In CLS

                    If cL0.ObjectId = ObjectId.Null OrElse cL0.ObjectId.IsErased Then
                        Continue For
                    End If
                    Dim ent = TryCast(tr.GetObject(cL0.ObjectId, OpenMode.ForWrite), Entity)
                    If ent Is Nothing Then
                        Continue For
                    End If

                    ' The old column is erased whether or not a replacement is found below.
                    ent.Erase()


                    ' A generated column matches when its key point lies inside the full
                    ' coordinates of the old entity's bounds; the first match in newCols order
                    ' wins.
                    Dim pa = newCols.FirstOrDefault(Function(x) Coords.Inside(x.Key, EDs.CoordinatesFull(ent.Bounds.Value)))

                    ' FirstOrDefault gives a default pair when nothing matches, so its id is checked and
                    ' the same test is repeated before pa is used. An unmatched old column is still erased but
                    ' gets no replacement.
                    If pa.Value <> ObjectId.Null AndAlso Coords.Inside(pa.Key, EDs.CoordinatesFull(ent.Bounds.Value)) Then
                        ' The old label gets the template name and xdata pointing at the new
                        ' column and its key point before it is erased.
                        If dictxt.ContainsKey(cL0.ObjectId) Then
                            dictxt(cL0.ObjectId).TextString = cl.FullName
                            Xdatas.AddXdata(dictxt(cL0.ObjectId), "MIVELIA.VHH.COL.TXT", {pa.Value, pa.Key, pa.Key})
                            dictxt(cL0.ObjectId).Erase()
                        End If

                        ' Every dimension and leader whose stored id equals the old column's id is
                        ' erased.
                        For Each kv1 In dicdim.Where(Function(x) x.Value = cL0.ObjectId)
                            kv1.Key.Erase()
                        Next
                        For Each kv1 In diclea.Where(Function(x) x.Value = cL0.ObjectId)
                            kv1.Key.Erase()
                        Next

                        ' The new column is read back by its id, wrapped in a ColumnInfor, and
                        ' finished with the same transaction and current space record.
                        Dim ob = TryCast(tr.GetObject(pa.Value, OpenMode.ForRead), Entity)
                        Dim col As New ColumnInfor(ob)
                        HoanThienMBCot.HoanThienCot(col, ob, tr, bt)

                    End If
                Next

                'hatch cot


#Region "bo"
                ' A hatch is erased when any old position lies closer to its bounds centre than
                ' half its width plus height; a 400 by 600 hatch goes if a point is within 500.
                For Each id In idhat
                    Dim ho = TryCast(tr.GetObject(id, OpenMode.ForWrite), Hatch)
                    If ho IsNot Nothing AndAlso ho.Bounds.HasValue AndAlso pts.Any(Function(x) Point3dExtensions.Dist2d(x, Point3dExtensions.Center(ho.Bounds.Value)) < 0.5 * (ExtentsExtensions.Width(ho.Bounds.Value) + ExtentsExtensions.Height(ho.Bounds.Value))) Then
                        ho.Erase()
                    End If
                Next
                ' Texts whose first xdata id equals their own id are erased.
                For Each id In idstxt
                    Dim txt = TryCast(tr.GetObject(id, OpenMode.ForWrite), DBText)
                    If txt IsNot Nothing AndAlso (Xdatas.IDNth(txt, 1)) = id Then
                        txt.Erase()
                    End If
                Next
#End Region
                ' One commit applies all erasures and new column finishing together; an exception
                ' before it leaves the drawing unchanged.
                tr.Commit()
            End Using
        End Using
    End Sub
End Module
End Namespace
