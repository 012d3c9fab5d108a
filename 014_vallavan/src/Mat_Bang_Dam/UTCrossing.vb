' Trims crossing curves so that each crossed curve keeps only its longest segment. UT_CrossingTrim
' opens the given entities in one transaction on the active document. It sorts them into beam
' dimensions tagged "MIVELIA.MBD.BEA" and curves on layer "LA.BT", then passes both to
' RoadBreakInSets, which writes replacement pieces into the current space. The returned collection
' holds the tagged dimensions' ids followed by the ids of the kept or new curves.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Linq
Imports System.Collections.Generic
Imports System.IO.Path
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Namespace Mat_bang_dam

    Module UTCrossing
        Public Function UT_CrossingTrim(ids As List(Of ObjectId)) As ObjectIdCollection
            EDs.Princ("UT_CrossingTrim: ids=" & ids.Count, "")
            Dim _doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim _db As Database = _doc.Database

            Dim ids2 As New ObjectIdCollection
            Using _tr As Transaction = _db.TransactionManager.StartTransaction()
                Dim _btr As BlockTableRecord = TryCast(_tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                Dim listdbs As New List(Of RotatedDimension)
                Dim cvs As New List(Of Curve)

                Dim _ext3d As New Extents3d

                For Each id As ObjectId In ids.Where(Function(x) Not x.IsErased)
                    Dim ent As Entity = TryCast(_tr.GetObject(id, OpenMode.ForWrite), Entity)
                    If ent Is Nothing OrElse Not ent.Bounds.HasValue Then
                        Continue For
                    End If

                    _ext3d.AddExtents(ent.Bounds.Value)
                    Dim dbs As RotatedDimension = TryCast(ent, RotatedDimension)
                    If dbs IsNot Nothing Then
                        If dbs.GetXDataForApplication("MIVELIA.MBD.BEA") IsNot Nothing Then
                            listdbs.Add(dbs)
                            ids2.AddIfs(id)
                        End If
                    Else
                        Dim cv As Curve = TryCast(ent, Curve)
                        ' Only curves on layer "LA.BT" are trimmed; dimensions never reach this
                        ' list.
                        If (cv IsNot Nothing) AndAlso ent.Layer = "LA.BT" Then
                            cvs.Add(cv)
                        End If
                    End If

                Next id

                ids2.AddIfs(RoadBreakInSets(cvs, listdbs, _tr, _btr))
                _tr.Commit()
            End Using
            Return ids2
        End Function


        ''' <param name="cvs">các đường cắt nhau</param>
        ''' <param name="dbsctl">các text và nhãn</param>
        Public Function RoadBreakInSets(cvs As List(Of Curve), dbsctl As List(Of RotatedDimension), tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)

            Dim listids As New List(Of ObjectId)
            Dim listbeam As New List(Of Curve)
            Dim listBInfo As New List(Of BeamInfor)
            For Each dbs In dbsctl
                Dim binfo As BeamInfor = BeamInfor.ReadFrom(dbs)
                ' Beams with zero or negative width or height are skipped.
                If binfo.B > 0 AndAlso binfo.H > 0 Then
                    listBInfo.Add(binfo)
                    ' TryCast gives Nothing when the beam's curve is not a Line, and the disposal
                    ' loop below allows for that.
                    listbeam.Add(TryCast(binfo.Curve.Clone, Line))
                End If
            Next
            Dim LP As New List(Of Point3d)


            For Each cv1 As Curve In cvs
                If Not cv1.Bounds.HasValue Then Continue For

                'get points intersect with ent in list

                Dim listP = Curves.IntersectWith(cv1, cvs.Where(Function(x) x <> cv1).ToList, Intersect.OnBothOperands, 0.001).ToList
                Dim separateCV = Curves.BreakByPoints(cv1, listP)


                ' One piece means no crossing, so the original curve is kept. For example, a line
                ' split into pieces of length 2, 5 and 3 keeps only the length-5 piece as a new
                ' entity and erases the original.
                If separateCV.Count = 1 Then
                    listids.Add(cv1.ObjectId)
                Else
                    Dim CV2 = separateCV.OrderBy(Function(x) Curves.Length(x)).LastOrDefault
                    listids.Add(CV2.ToDatabase(tr, btr))
                    For Each piece In separateCV
                        ' Pieces never added to the database are disposed, since nothing else
                        ' holds them.
                        If piece IsNot CV2 AndAlso piece.ObjectId.IsNull Then piece.Dispose()
                    Next
                    cv1.Erase(True)
                End If
            Next cv1

            For Each beam In listbeam
                If beam IsNot Nothing Then beam.Dispose()
            Next

            ' Only ids that are still not erased are returned.
            Return listids.Where(Function(x) Not x.IsErased).ToList


        End Function
    End Module

End Namespace
