' Provides drawing-database helpers: random block names, erasing objects, widening extents,
' clipping block references, and building block definitions from existing objects. Both clipping
' routines work the same way. They map a boundary into the block reference's own coordinates, wrap
' it in a spatial filter, and store that filter under ACAD_FILTER/SPATIAL in the reference's
' extension dictionary, replacing any filter already there. Each public routine opens and commits
' its own transaction, except the CreateXclip overload that takes a transaction, which leaves
' committing to its caller.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Module Utils
    Private Const filterDictName As String = "ACAD_FILTER"
    Private Const spatialName As String = "SPATIAL"

    'Generate a random string
    Private ReadOnly random As Random = New Random()
    ''' <summary>
    ''' Enumerable.Repeat yields the 36-character alphabet once per wanted character, and each copy
    ''' contributes one randomly indexed character; length 0 gives an empty string and a negative
    ''' length makes Repeat throw.
    ''' </summary>
    Public Function RandomString(ByVal length As Integer) As String
        Dim chars As IEnumerable(Of String) = Enumerable.Repeat("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", length)

        Return New String(chars.Select(Function(s) s(random.[Next](s.Length))).ToArray())
    End Function
    ''' <summary>
    ''' All ids are opened through the database of the first id, so they must belong to one
    ''' database; any object that fails to open or erase is skipped silently and the rest are still
    ''' erased and committed.
    ''' </summary>
    Public Sub Delete(ids As ObjectIdCollection)
        If (ids Is Nothing) OrElse (ids.Count < 1) Then Return

        Using tr As Transaction = ids(0).Database.TransactionManager.StartTransaction
            For Each id As ObjectId In ids
                Try
                    Dim e As DBObject = tr.GetObject(id, OpenMode.ForWrite, False, True)
                    e.Erase(True)
                Catch
                End Try
            Next
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' A null id is ignored; as in the collection overload, a failure to open or erase is swallowed
    ''' and the transaction still commits.
    ''' </summary>
    Public Sub Delete(id As ObjectId)
        If id <> ObjectId.Null Then
            Using tr As Transaction = id.Database.TransactionManager.StartTransaction
                Try
                    Dim e As DBObject = tr.GetObject(id, OpenMode.ForWrite, False, True)
                    e.Erase(True)
                Catch
                End Try
                tr.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Grows the box by d on each side in X and Y and flattens Z to 0, e.g. min (0,0) max (10,5)
    ''' with d=2 gives (-2,-2,0)-(12,7,0).
    ''' </summary>
    Public Function GetOffset(ext As Extents3d, d As Double) As Extents3d
        Dim ext1 As New Extents3d(New Point3d(ext.MinPoint.X - d, ext.MinPoint.Y - d, 0),
                                  New Point3d(ext.MaxPoint.X + d, ext.MaxPoint.Y + d, 0))
        Return ext1
    End Function
    ''' <summary>
    ''' per must be the id of a block reference; pt1 and pt2 are opposite corners of the clip
    ''' rectangle in world coordinates, in either order.
    ''' </summary>
    Public Sub Create2DX(per As ObjectId, pt1 As Point3d, pt2 As Point3d)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim tr As Transaction = db.TransactionManager.StartTransaction()
        Using tr
            Dim br As BlockReference = tr.GetObject(per, OpenMode.ForRead)
            ' The filter boundary has to be in the block definition's coordinates, so both corners
            ' are pulled back through the inverse block transform before the rectangle is formed.
            pt1 = pt1.TransformBy(br.BlockTransform.Inverse)
            pt2 = pt2.TransformBy(br.BlockTransform.Inverse)
            ' Normalising the corners makes pick order irrelevant: pt1 (5,1) and pt2 (2,4) give
            ' min (2,1) and max (5,4).
            Dim min2d As New Point2d(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y))
            Dim max2d As New Point2d(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y))
            Dim pts2d As New Point2dCollection(2) From {
                min2d, max2d
            }
            Dim filterDef As New Filters.SpatialFilterDefinition(pts2d, Vector3d.ZAxis, 0, 0, 0, True)
            'Create Spatial filter object
            Dim filter As New Filters.SpatialFilter
            filter.Definition = filterDef
            'Filters must be added to blockref’s extention dictionary to take effect.
            If br.ExtensionDictionary = ObjectId.Null Then
                ' br was opened for read, so creating the dictionary needs a temporary write open.
                br.UpgradeOpen()
                br.CreateExtensionDictionary()
                br.DowngradeOpen()
            End If
            'Get extension dictionary
            Dim extDict As DBDictionary = tr.GetObject(br.ExtensionDictionary, OpenMode.ForWrite)
            'Create filter dictionary if bref has no filter dictionary object attached
            If (extDict.Contains(filterDictName)) Then
                'A dictionary is attached to br, then get current filter dictionary attached to br
                Dim filterDict As DBDictionary = tr.GetObject(extDict.GetAt(filterDictName), OpenMode.ForWrite)
                'A filter exist in current filter dictionary attached to br
                If (filterDict.Contains(spatialName)) Then
                    ' Removing the old entry first lets SetAt put the new filter under the same
                    ' key.
                    filterDict.Remove(spatialName)

                End If
                filterDict.SetAt(spatialName, filter)

            Else
                ' The new ACAD_FILTER dictionary is given an owner and added to the transaction
                ' before the filter is placed in it.
                Dim dict As New DBDictionary()
                extDict.SetAt(filterDictName, dict)
                tr.AddNewlyCreatedDBObject(dict, True)
                dict.SetAt(spatialName, filter)
            End If
            ' In both branches the filter already has an owner dictionary by this point, so it is
            ' registered with the transaction last.
            tr.AddNewlyCreatedDBObject(filter, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' br must already be open for write when it lacks an extension dictionary, since no upgrade is
    ''' done here; nothing is committed, so the caller's transaction decides whether the clip is
    ''' kept.
    ''' </summary>
    Public Sub CreateXclip(br As BlockReference, tr As Transaction, pl As Curve)
        Dim pts2d As New Point2dCollection
        'Xử lý lọc đối tượng
        Dim pts As Point3dCollection = Mat_Bang_Cot.Coords.Coordinates(pl)

        For i As Integer = 0 To pts.Count - 1
            ' Each boundary vertex is mapped into block space, and its Z is dropped for the 2D
            ' filter boundary.
            pts(i) = pts(i).TransformBy(br.BlockTransform.Inverse)
            pts2d.Add(New Point2d(pts(i).X, pts(i).Y))
        Next
        Dim filterDef As New Filters.SpatialFilterDefinition(pts2d, Vector3d.ZAxis, 0, 0, 0, True)
        Dim filter As New Filters.SpatialFilter
        filter.Definition = filterDef
        If br.ExtensionDictionary = ObjectId.Null Then
            br.CreateExtensionDictionary()
        End If
        Dim extDict As DBDictionary = TryCast(tr.GetObject(br.ExtensionDictionary, OpenMode.ForWrite), DBDictionary)
        'Create filter dictionary if bref has no filter dictionary object attached
        If (extDict.Contains(filterDictName)) Then
            'A dictionary is attached to br, then get current filter dictionary attached to br
            Dim filterDict As DBDictionary = TryCast(tr.GetObject(extDict.GetAt(filterDictName), OpenMode.ForWrite), DBDictionary)
            'A filter exist in current filter dictionary attached to br
            If (filterDict.Contains(spatialName)) Then
                filterDict.Remove(spatialName)

            End If
            filterDict.SetAt(spatialName, filter)

        Else
            Dim dict As New DBDictionary()
            extDict.SetAt(filterDictName, dict)
            tr.AddNewlyCreatedDBObject(dict, True)
            dict.SetAt(spatialName, filter)
        End If
        tr.AddNewlyCreatedDBObject(filter, True)
    End Sub
    ''' <summary>
    ''' Wraps the transactional overload in a transaction on the active document's database and
    ''' commits it.
    ''' </summary>
    Public Sub CreateXclip(br As BlockReference, pl As Curve)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            CreateXclip(br, tr, pl)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' An empty blkname becomes "NEO" plus 8 random characters. Invalid names make
    ''' ValidateSymbolName throw, and blkname returns the name actually used.
    ''' </summary>
    Public Function NewBlockTableRecord(ids As ObjectIdCollection, bspt As Point3d, ByRef blkname As String) As ObjectId
        Dim brtid As ObjectId = ObjectId.Null
        Dim name As String = If(blkname = "", "NEO" + RandomString(8), blkname)
        SymbolUtilityServices.ValidateSymbolName(name, False)
        blkname = name
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' An existing block of that name is reused unchanged, so bspt is applied only to a
            ' newly created definition.
            If bt.Has(name) = False Then
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord() With {.Name = name, .Origin = bspt}
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
            End If
            brtid = bt(name)
            tr.Commit()
        End Using
        Dim m As New IdMapping()
        ' Cloning runs after the transaction commits, copying the objects into the block
        ' definition and leaving the originals in place; the id mapping is not used afterwards.
        db.DeepCloneObjects(ids, brtid, m, False)
        Return brtid
    End Function
End Module
