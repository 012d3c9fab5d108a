' Collects AutoCAD helper routines for curve geometry, entity handling and editor input. Geometry
' helpers offset, split and chain curves into polylines and test points against polygons. They
' also test segments and extents for intersection: boxes are reduced to point paths, then to
' segment pairs, then passed to a parametric line test. Clone, Explode, split and combine routines
' return objects that are not yet in a drawing; ToDatabase and ToDatabase1 append them to the
' current space, and Group bundles the resulting ids. Many routines read the working database or
' the active document, so they need an open drawing, and RandomString shares one Random instance
' across calls.
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ThuVienScale

Module ThuVien_Scale

    Public Const kpath As String = "vallaVan\vallavan"

    Public Const PI As Double = 3.141592653589793

    ''' <summary>
    ''' Returns one offset copy of cv, using area to decide which side the sign of offset means: a
    ''' positive offset must give an area not smaller than the original, a negative one an area not
    ''' larger. If GetOffsetCurves lands on the wrong side, the curve is offset again with the
    ''' opposite sign and the first piece of that result is returned; for example, if offsetting a
    ''' closed curve by 2 shrinks its area, it is redone with -2. Only the first piece of a
    ''' multi-piece offset is used, and Nothing comes back when no offset can be made.
    ''' </summary>
    Public Function GetFirstOffset(ByVal cv As Curve, ByVal offset As Double) As Curve
        ' Check if the offset is 0
        If Math.Abs(offset) < 0.0001 Then
            Return TryCast(cv.Clone(), Curve)
        End If

        ' Get orginal area
        Dim orgArea As Double = cv.Area

        ' Offset the curve
        Dim offsetSet As DBObjectCollection = cv.GetOffsetCurves(offset)

        ' Create the first offset curve
        Dim firstOffset As Curve = Nothing

        ' Get the first offset curve
        If offsetSet.Count > 0 Then
            firstOffset = TryCast(offsetSet(0), Curve)
        Else
            ' When the requested sign produces nothing, the opposite sign is tried; the area check
            ' below may then swap it back.
            offsetSet = cv.GetOffsetCurves(-offset)

            If offsetSet.Count > 0 Then
                firstOffset = TryCast(offsetSet(0), Curve)
            End If
        End If

        ' Check if the first offset curve is created
        If firstOffset IsNot Nothing Then
            ' Check the offset direction
            If offset < 0.0 Then
                ' A negative offset is accepted only when the area does not grow; otherwise the
                ' opposite offset is computed and its first piece returned.
                If firstOffset.Area > orgArea Then
                    offsetSet = cv.GetOffsetCurves(-offset)

                    If offsetSet.Count > 0 Then
                        firstOffset = TryCast(offsetSet(0), Curve)
                        Return firstOffset
                    End If
                Else
                    Return firstOffset
                End If
            Else
                ' A positive offset is accepted only when the area does not shrink.
                If firstOffset.Area < orgArea Then
                    offsetSet = cv.GetOffsetCurves(-offset)

                    If offsetSet.Count > 0 Then
                        firstOffset = TryCast(offsetSet(0), Curve)
                        Return firstOffset
                    End If
                Else
                    Return firstOffset
                End If
            End If
        End If

        ' Reached when no offset curve exists or the corrective offset returns nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Check whether a point lies inside a polygon
    ''' </summary>
    ''' <param name="testPoint">Point to test</param>
    ''' <param name="polygon">Polygon vertices</param>
    ''' <returns>True if the point is inside</returns>
    Public Function Inside(ByVal testPoint As Point3d, ByVal polygon As Point3dCollection) As Boolean
        ' Crossing-number test in the XY plane: a horizontal ray from testPoint is compared
        ' against every edge. Because j trails i, the first edge joins the last vertex to the
        ' first, so the polygon is closed implicitly. Each edge that straddles testPoint.Y and
        ' crosses it left of testPoint.X flips the result. Example: square
        ' (0,0),(10,0),(10,10),(0,10) and point (5,5): only the edge at x=0 lies left of 5, so one
        ' flip gives True. An empty collection returns False, and Z values are ignored.
        Dim result As Boolean = False
        Dim j As Integer = polygon.Count - 1
        For i As Integer = 0 To polygon.Count - 1
            ' One end strictly below and the other at or above testPoint.Y, so a vertex lying
            ' exactly on the ray is counted for only one of its two edges, and horizontal edges
            ' never reach the division below.
            If (polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y) OrElse (polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >= testPoint.Y) Then
                ' X of the edge at height testPoint.Y by linear interpolation; the denominator
                ' cannot be zero because the straddle test excludes horizontal edges.
                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then
                    result = Not result
                End If
            End If
            j = i
        Next
        Return result
    End Function

    ''' <summary>
    ''' Break the curve at the given points
    ''' </summary>
    ''' <param name="cv">curve to break</param>
    ''' <param name="pts">break by point</param>
    ''' <returns>list of split curves</returns>
    Public Function BreakByPoints(ByVal cv As Curve, ByVal pts As List(Of Point3d)) As List(Of Curve)
        ' Splits cv at each point of pts that lies on it and copies the original curve's XData
        ' onto every piece. Points farther than 0.00001 from the curve or on its start or end
        ' point are skipped, repeated parameters are dropped, and the rest are sorted ascending
        ' before GetSplitCurves. With no usable point the list holds cv itself rather than a copy.
        ' If splitting throws, the list holds a clone of cv and diagnostics are written through
        ' EDs.
        Dim results As New List(Of Curve)

        Dim cvs As New Point3dCollection
        ' Validate
        If cv Is Nothing Then
            ' A null curve yields an empty list, not Nothing.
            Return results
        End If
        ' XData is read once here and assigned to every piece so the split curves keep the
        ' source's extended data.
        Dim rb As ResultBuffer = cv.XData
        Dim prs As New DoubleCollection
        For Each pt As Point3d In pts
            Dim cp1 As Point3d = Point3d.Origin, dp As Double = 0
            Try
                cp1 = cv.GetClosestPointTo(pt, False)
                ' The closest point is projected a second time, and that second point is what gets
                ' tested and converted to a parameter.
                cp1 = cv.GetClosestPointTo(cp1, False)
                ' Points at the curve's ends are skipped because splitting there would not divide
                ' the curve.
                If cp1.DistanceTo(pt) > 0.00001 OrElse cp1.DistanceTo(cv.EndPoint) < 0.00001 OrElse cp1.DistanceTo(cv.StartPoint) < 0.00001 Then
                    Continue For 'Thuong khong xay ra
                End If
                dp = cv.GetParameterAtPoint(cp1)
                ' Exact equality only, so two break points mapping to the same parameter give one
                ' split; cvs records the accepted input points for the error report below.
                If Not prs.Contains(dp) Then
                    prs.Add(dp)
                    cvs.Add(pt)
                End If
            Catch ex As Exception
                EDs.WriteLine("GetParameterAtPoint:" + ex.Message, "")
                EDs.WriteLine(pt.ToString + " d=" + cp1.DistanceTo(pt).ToString + " cv: " + ToXY(cv.StartPoint) + "/" + ToXY(cv.EndPoint), "")
                EDs.WriteLine("Alll pr=" + String.Join(" ", prs.ToArray), "")
                EDs.WriteLine("p1=" + ToXY(cp1) + " r=" + dp.ToString, "")
            End Try
        Next
        If prs.Count = 0 Then
            results.Add(cv)
            Return results
        End If
        If prs.Count > 1 Then
            ' Exchange sort into ascending order, since GetSplitCurves takes parameters in
            ' increasing order; e.g. {3.5, 1.2, 2.0} becomes {1.2, 2.0, 3.5}.
            For i As Integer = 0 To prs.Count - 1 - 1
                For j As Integer = i + 1 To prs.Count - 1
                    If prs(i) > prs(j) Then
                        Dim pri As Double = prs(i)
                        prs(i) = prs(j)
                        prs(j) = pri
                    End If
                Next
            Next
        End If
        Try
            Dim cvs1 As DBObjectCollection = cv.GetSplitCurves(prs)
            For Each et As DBObject In cvs1
                Dim e As Curve = TryCast(et, Curve)
                ' Non-curve results are dropped.
                If e Is Nothing Then

                Else
                    e.XData = rb
                    results.Add(e)
                End If
            Next
        Catch ex As Exception
            EDs.Princ("GetSplitCurves:" + ex.Message, "")
            For Each pt As Point3d In cvs
                EDs.WriteLine(pt.ToString, "")
            Next
            ' On failure the caller still receives one curve, a clone of the input, so downstream
            ' code sees a single unsplit piece.
            results.Add(TryCast(cv.Clone(), Curve))
        End Try

        Return results

    End Function

    ''' <summary>
    ''' Formats a point as "X,Y" with Z dropped; extra points are appended separated by spaces
    ''' through Princ, e.g. (1,2,5) and (3,4,0) give "1,2 3,4". Number formatting follows the
    ''' current culture.
    ''' </summary>
    Public Function ToXY(pt As Point3d, ParamArray pts() As Point3d) As String
        Dim s As String = pt.X & "," & pt.Y

        If pts IsNot Nothing AndAlso pts.Length <> 0 Then
            s += " " & ToString(pts, " ", Function(x) Princ(x))
        End If

        Return s
    End Function

    ''' <summary>
    ''' Joins the items with splitter, first mapping them through selector when one is supplied;
    ''' without a selector each item's own ToString is used.
    ''' </summary>
    Public Function ToString(Of TSource, TResult)(ByVal source As IEnumerable(Of TSource), splitter As String, Optional ByVal selector As Func(Of TSource, TResult) = Nothing) As String
        If selector Is Nothing Then
            Return String.Join(splitter, source)
        Else
            Return String.Join(splitter, source.Select(selector))
        End If
    End Function

    ''' <summary>
    ''' Produces the same text as ToXY and serves as the per-point formatter that ToXY and Princ
    ''' itself apply to the extra points.
    ''' </summary>
    Public Function Princ(pt As Point3d, ParamArray pts() As Point3d) As String
        Dim s As String = pt.X & "," & pt.Y

        If pts IsNot Nothing AndAlso pts.Length <> 0 Then
            s += " " & ToString(pts, " ", Function(x) Princ(x))
        End If

        Return s
    End Function

    ''' <summary>
    ''' Copies the collection into a new list through ToArray.
    ''' </summary>
    Public Function ToList(pts As Point3dCollection) As List(Of Point3d)
        Return New List(Of Point3d)(ToArray(pts))
    End Function

    Public Function ToArray(pts As Point3dCollection) As Point3d()
        ' Upper bound Count - 1 sizes the array to Count elements; an empty collection gives a
        ' zero-length array.
        Dim ss(pts.Count - 1) As Point3d
        pts.CopyTo(ss, 0)
        Return ss
    End Function

    ''' <summary>
    ''' Prompts for two corner points and returns their extents in WCS. Cancelling either prompt, an
    ''' empty response, or corners closer than 1 unit in XY all return a default Extents3d, so a
    ''' default value signals that no usable rectangle was picked.
    ''' </summary>
    Public Function GetRectangle(ByVal ed As Editor) As Extents3d
        Dim ptr As PromptPointResult
        Dim po1 As New PromptPointOptions(vbLf & "Specify first point")
        po1.AllowNone = True

        ' Get end first point
        ptr = ed.GetPoint(po1)

        If ptr.Status <> PromptStatus.OK Then
            Return New Extents3d()
        End If

        Dim pt1 As Point3d = ToWCS(ptr.Value)

        ' The corner prompt is anchored at the raw UCS value from the first prompt, because editor
        ' prompts work in UCS; the WCS copy is kept only for the extents.
        Dim po2 As New PromptCornerOptions(vbLf & "Specify second point", ptr.Value)

        ' Get end second point
        ptr = ed.GetCorner(po2)

        If ptr.Status <> PromptStatus.OK Then
            Return New Extents3d()
        End If

        Dim pt2 As Point3d = ToWCS(ptr.Value)

        ' Check input data
        If Dist2d(pt1, pt2) < 1 Then
            Return New Extents3d()
        End If

        ' Create extent 3d
        Dim ext As New Extents3d()

        ' Get first point
        ext.AddPoint(pt1)

        ' Get second point
        ext.AddPoint(pt2)

        ' Return extent
        Return ext
    End Function

    ''' <summary>
    ''' Converts a UCS point to WCS with the active document's current UCS matrix, so it needs an
    ''' active document.
    ''' </summary>
    Public Function ToWCS(pt As Point3d) As Point3d
        Return pt.TransformBy(AcApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem)
    End Function

    ''' <summary>
    ''' Planar distance: both points are flattened to Z=0 first, so (0,0,0) and (3,4,9) are 5 apart.
    ''' </summary>
    Public Function Dist2d(pt As Point3d, pt2 As Point3d) As Double
        Return NoZ(pt).DistanceTo(NoZ(pt2))

    End Function


    ''' <summary>
    ''' Transform point to no Z.
    ''' </summary>
    ''' <param name="p">3D point.</param>
    ''' <returns>Same point with Z = 0.</returns>
    Public Function NoZ(ByVal p As Point3d) As Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(p.X, p.Y, 0)
    End Function

    ''' <summary>
    ''' A null selection set gives an empty collection, so callers can iterate without a null check.
    ''' </summary>
    Public Function IDS(ss As SelectionSet) As ObjectIdCollection
        If ss Is Nothing Then
            Return New ObjectIdCollection()
        End If

        Return New ObjectIdCollection(ss.GetObjectIds())
    End Function

    ''' <summary>
    ''' Opens each id read-only in a transaction on the working database and returns the clones. The
    ''' clones are not part of any database until appended, e.g. with ToDatabase. The transaction
    ''' only reads, and is committed once all ids are cloned.
    ''' </summary>
    Public Function Clone(ids As ObjectIdCollection) As DBObjectCollection
        Dim objs As New DBObjectCollection
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each old_Id As ObjectId In ids
                Dim ent As DBObject = tr.GetObject(old_Id, OpenMode.ForRead)
                objs.Add(TryCast(ent.Clone, DBObject))
            Next
            tr.Commit()
        End Using
        Return objs
    End Function

    ''' <summary>
    ''' Assigns linetype def to e, loading it first when the working database lacks it. The loader
    ''' writes the embedded resource bytes to a temporary .lin file, loads def from it and searches
    ''' again. Any error during loading is swallowed, and the temporary file is deleted in Finally
    ''' either way. If the linetype still cannot be found, e keeps its current linetype.
    ''' </summary>
    Public Sub SetLinetype1(e As Entity, def As String)
        Dim Db As Database = HostApplicationServices.WorkingDatabase
        Dim obj As ObjectId = Tbls.Search(Db, def, Tbls.TBType.LineType)
        If obj = ObjectId.Null Then
            Dim scr11 As String = Tbls.GetTempFileName & ".lin"
            Try
                IO.File.WriteAllBytes(scr11, My.Resources.Resources.acad)
                Db.LoadLineTypeFile(def, scr11)
                obj = Tbls.Search(Db, def, Tbls.TBType.LineType)
            Catch
            Finally
                IO.File.Delete(scr11)
            End Try
        End If
        If obj <> ObjectId.Null Then e.Linetype = def
    End Sub

    ''' <summary>
    ''' Appends d to a block table record and returns its id; an object that already has an id is
    ''' returned untouched, so a second call adds no second copy. Without a transaction it opens its
    ''' own on the working database, writes to the current space and commits. With only a
    ''' transaction it opens the current space of d's database, falling back to the working database
    ''' when d has none, and leaves committing to the caller. With both it appends to the given
    ''' record.
    ''' </summary>
    Public Function ToDatabase1(d As Autodesk.AutoCAD.DatabaseServices.DBObject, Optional tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing, Optional btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Nothing) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim obj As Autodesk.AutoCAD.DatabaseServices.ObjectId = d.ObjectId
        If obj <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then Return obj
        If tr Is Nothing AndAlso btr Is Nothing Then
            Dim Db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
            Using tr1 As Autodesk.AutoCAD.DatabaseServices.Transaction = Db.TransactionManager.StartTransaction
                Dim btr1 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(tr1.GetObject(Db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                obj = btr1.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
                tr1.AddNewlyCreatedDBObject(d, True)
                tr1.Commit()
            End Using
        ElseIf btr Is Nothing Then
            btr = TryCast(tr.GetObject(If(d.Database, Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase).CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            obj = btr.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
            tr.AddNewlyCreatedDBObject(d, True)
        Else
            ' This branch also uses tr, so a caller passing btr must pass the transaction that
            ' opened it.
            obj = btr.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
            tr.AddNewlyCreatedDBObject(d, True)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Displaces every entity by v3d in place; vectors shorter than 1e-8 are skipped so a zero move
    ''' does no work.
    ''' </summary>
    Public Sub Move(dbs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, v3d As Autodesk.AutoCAD.Geometry.Vector3d)
        If v3d.Length < 0.00000001 Then Exit Sub
        TransformBy(dbs, Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(v3d))
    End Sub

    ''' <summary>
    ''' The loop casts each member to Entity, so the collection must hold entities only; they are
    ''' modified in place.
    ''' </summary>
    Public Sub TransformBy(dbs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, m3d As Autodesk.AutoCAD.Geometry.Matrix3d)
        For Each d As Autodesk.AutoCAD.DatabaseServices.Entity In dbs
            d.TransformBy(m3d)
        Next
    End Sub

    ''' <summary>
    ''' Returns a new collection holding the Clone result of each member; the originals are left as
    ''' they are.
    ''' </summary>
    Public Function Clone(dbs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection) As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
        Dim objs As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection()
        For Each d As Autodesk.AutoCAD.DatabaseServices.DBObject In dbs
            objs.Add(TryCast(d.Clone, Autodesk.AutoCAD.DatabaseServices.DBObject))
        Next
        Return objs
    End Function

    ''' <summary>
    ''' Drags source with a CopyJig from basePoint and reports the outcome. On OK basePoint is
    ''' replaced with the jig's drag point; on Keyword the chosen keyword goes to retkword. Every
    ''' other result, including cancel or a bare Enter allowed by NullResponseAccepted, returns
    ''' PromptStatus.None and leaves both ByRef arguments unchanged. An empty mes falls back to a
    ''' default prompt.
    ''' </summary>
    Public Function JigTranslationWithBasePoint1(ByVal source As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, ByRef basePoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal kword As String, ByRef retkword As String, ByVal mes As String) As Autodesk.AutoCAD.EditorInput.PromptStatus
        Dim acadApp As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acadApp.Editor

        Dim ret As Autodesk.AutoCAD.EditorInput.PromptStatus = Autodesk.AutoCAD.EditorInput.PromptStatus.None
        Dim jpo As Autodesk.AutoCAD.EditorInput.JigPromptPointOptions = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions(If(mes <> "", mes, vbLf & "Specify a point"))
        jpo.BasePoint = basePoint
        jpo.UseBasePoint = True
        jpo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.RubberBand
        jpo.UserInputControls = CType((Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates Or Autodesk.AutoCAD.EditorInput.UserInputControls.NullResponseAccepted), Autodesk.AutoCAD.EditorInput.UserInputControls)

        ' Keywords are split on SplitDefault's default separators, so "Copy,Base" registers two
        ' keywords.
        If Not String.IsNullOrEmpty(kword) Then
            Dim a As List(Of String) = SplitDefault(kword, StringSplitOptions.RemoveEmptyEntries)
            For Each ii As String In a
                jpo.Keywords.Add(ii)
            Next
        End If

        Dim jig As CopyJig = New CopyJig(source, jpo)
        Dim res As Autodesk.AutoCAD.EditorInput.PromptResult = ed.Drag(jig)
        If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            basePoint = jig.dragPoint
            ret = res.Status

        ElseIf res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
            retkword = res.StringResult
            ret = res.Status

        End If
        Return ret
    End Function

    ''' <summary>
    ''' Splits str on the given separators, or on X, x, *, comma and space when none are given, then
    ''' trims each part. Example: "10x20" gives {"10","20"}; with RemoveEmptyEntries, "3 * 4" gives
    ''' {"3","4"}. Null or empty input gives an empty list.
    ''' </summary>
    Public Function SplitDefault(str As String, so As StringSplitOptions, ParamArray splitter() As String) As List(Of String)
        If splitter Is Nothing OrElse splitter.Length = 0 Then splitter = New String() {"X", "x", "*", ",", " "}
        If Not String.IsNullOrEmpty(str) Then

            Return str.Split(splitter, so).Select(Function(x) x.Trim).ToList

        Else
            Return New List(Of String)
        End If
    End Function

    ''' <summary>
    ''' True when txt contains the text of any item, ignoring case, via Cons; items are converted
    ''' with ToString and checked in order, stopping at the first hit.
    ''' </summary>
    Public Function Any1(txt As String, ParamArray strs As Object()) As Boolean
        For Each item As Object In strs
            If Cons(txt, item.ToString) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Check whether a text contains another text, ignoring case
    ''' </summary>
    ''' <param name="source">Text to search in</param>
    ''' <param name="toCheck">Text to search for</param>
    ''' <returns>True if found</returns>
    Public Function Cons(source As String, toCheck As String) As Boolean
        ' A null argument or a search text longer than source gives False straight away. Otherwise
        ' both sides are upper-cased with the current culture before the substring check, so
        ' "Layer-A" contains "a".
        If source Is Nothing OrElse toCheck Is Nothing OrElse source.Length < toCheck.Length Then
            Return False
        End If
        Return source.ToUpper().Contains(toCheck.ToUpper())
    End Function

    ''' <summary>
    ''' Appends every entity of the collection to the current space of the active document's
    ''' database in one transaction and returns the ids in collection order. Each append is
    ''' delegated to DatabaseExtensions.ToDatabase with the shared transaction and record. Members
    ''' must be entities. If any append throws, the transaction is disposed uncommitted and none of
    ''' the batch is kept.
    ''' </summary>
    Public Function ToDatabase(dbs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim ids As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim acadApp As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim mdb As Autodesk.AutoCAD.DatabaseServices.Database = acadApp.Database
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = mdb.TransactionManager.StartTransaction
            Dim CS As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(tr.GetObject(mdb.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            For Each e As Autodesk.AutoCAD.DatabaseServices.Entity In dbs
                ids.Add(DatabaseExtensions.ToDatabase(e, tr, CS))
            Next
            tr.Commit()
        End Using
        Return ids
    End Function

    ''' <summary>
    ''' Creating a new group and push objectids to group
    ''' </summary>
    ''' <param name="iss">Object id collection.</param>
    ''' <param name="discribe">Description</param>
    ''' <returns>Group id if ok, null otherwise.</returns>
    Public Function Group(iss As ObjectIdCollection, Optional discribe As String = "NEO") As ObjectId
        ' Creates a selectable group with description discribe, files it in the group dictionary
        ' under a random name of the form NEO_ plus eight characters, and adds all ids to it. An
        ' empty collection creates nothing and returns ObjectId.Null.
        Dim gId As ObjectId = ObjectId.Null

        If iss.Count > 0 Then
            Dim gn As String = "NEO_" & RandomString(8)

            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim grDict As DBDictionary = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                Do
                    ' A candidate name that fails validation or already exists in the dictionary
                    ' is replaced by a fresh random one.
                    Try
                        SymbolUtilityServices.ValidateSymbolName(gn, False)

                        If grDict.Contains(gn) Then
                            gn = "NEO_" & RandomString(8)
                        End If
                    Catch ex As System.Exception
                        gn = "NEO_" & RandomString(8)
                    End Try
                Loop While gn = ""
                Dim gr As New Autodesk.AutoCAD.DatabaseServices.Group(discribe, True)
                ' The dictionary was opened for read and is upgraded only once the name is
                ' settled.
                grDict.UpgradeOpen()
                gId = grDict.SetAt(gn, gr)
                tr.AddNewlyCreatedDBObject(gr, True)
                gr.InsertAt(0, iss)
                tr.Commit()
            End Using
        End If

        Return gId
    End Function

    ''' <summary>
    ''' One generator shared by all calls, so strings drawn in quick succession do not repeat as
    ''' Random instances seeded at the same moment could.
    ''' </summary>
    Private ReadOnly randomGen As New Random

    ''' <summary>
    ''' Get random string
    ''' </summary>
    ''' <param name="length">Length of string</param>
    ''' <returns></returns>
    Public Function RandomString(ByVal [length] As Integer) As String
        ' Repeats the 36-character alphabet length times and picks one random character from each
        ' copy, giving length characters from A-Z and 0-9; length 0 gives an empty string.
        Dim str = Enumerable.Repeat("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", [length])
        Return New String(str.Select(Function(s) s(randomGen.[Next](s.Length))).ToArray())
    End Function

    ''' <summary>
    ''' Returns the pieces of e without touching the drawing. Lines, arcs, circles, ellipses and
    ''' single-line text are cloned whole rather than exploded, and other entities are exploded. If
    ''' exploding throws, a clone of e is returned instead.
    ''' </summary>
    Public Function Explode(e As Entity) As DBObjectCollection
        Dim objs As New DBObjectCollection
        Try
            If TypeOf e Is Line OrElse TypeOf e Is Arc OrElse TypeOf e Is Circle OrElse TypeOf e Is Ellipse OrElse TypeOf e Is DBText Then
                objs.Add(TryCast(e.Clone, DBObject))
            Else
                e.Explode(objs)
            End If
        Catch ex As Exception
            objs.Add(TryCast(e.Clone, DBObject))
        End Try
        Return objs
    End Function

    ''' <summary>Try to combine the given curves into one polyline.</summary>
    ''' <param name="cvs">The curves to combine.</param>
    ''' <returns>The resulting polylines.</returns>
    Public Function TryCombine(cvs As DBObjectCollection, Optional samelayer As Boolean = False) As DBObjectCollection
        ' Initialize a result array
        Dim results As New DBObjectCollection

        ' Chains open curves that share end points into lightweight polylines and returns them
        ' together with the curves that were already closed. Each round moves closed curves, or
        ' ones whose ends lie within 1e-6, straight to the result. It then starts a polyline from
        ' the first open curve, grows it forward from its end, reverses it to grow from the other
        ' end, and reverses it back. Rounds repeat until only non-curve entries remain. Every
        ' consumed curve is removed from the input collection, and closed curves are passed on as
        ' the same objects. With fewer than two entries the input collection itself is returned.
        If cvs.Count < 2 Then
            Return cvs
        End If

        ' Is it complete?
        Dim complete As Boolean = False

        ' Loop while we are still adding curves to a polyline
        While (Not complete) AndAlso (cvs.Count > 0)
            ' Get first open curve
            Dim count As Integer = 0
            ' Counts entries that are not curves; they are never consumed, so loops below compare
            ' cvs.Count against countor instead of zero.
            Dim countor As Integer = 0
            Dim resFirst As Integer = -1
            ' The upper bound is fixed when the loop starts, but closed curves are removed during
            ' it. The guard below therefore stops the scan once i reaches the shrunken count, and
            ' i is stepped back after a removal so the next entry is not skipped.
            For i As Integer = 0 To cvs.Count - 1
                If i = cvs.Count Then
                    Exit For
                End If
                Dim cv As Curve = TryCast(cvs(i), Curve)
                If cv Is Nothing Then
                    countor += 1
                    Continue For
                End If

                If cv.Closed OrElse cv.StartPoint.DistanceTo(cv.EndPoint) < 0.000001 Then 'Khep kin
                    results.Add(cv)
                    cvs.Remove(cv)
                    i -= 1
                Else
                    count += 1
                    If resFirst = -1 Then
                        resFirst = i
                    End If
                End If
            Next
            ' No open curve was found, so only closed curves and non-curves were present and the
            ' work is done.
            If resFirst < 0 Then
                Exit While
            End If
            ' Get the first curve
            Dim cv1 As Curve = TryCast(cvs(resFirst), Curve)
            ' Create a polyline and add two vertices
            Dim pl As New Polyline
            ' The first vertex carries the curve's bulge, which is non-zero only for an Arc; any
            ' other curve type becomes a straight segment between its end points, and Z is dropped
            ' by To2d.
            pl.AddVertexAt(pl.NumberOfVertices, To2d(cv1.StartPoint), BulgeFromCurve(cv1, False), 0, 0)
            pl.AddVertexAt(pl.NumberOfVertices, To2d(cv1.EndPoint), 0, 0, 0)
            cvs.Remove(cv1)
            ' DK holds the free end the chain is being extended from.
            Dim DK As Point3d = cv1.EndPoint
            Try
                ' An empty layer name is not copied, and any failure reading or setting the layer
                ' is ignored so combining goes on.
                If cv1.Layer <> "" Then pl.Layer = cv1.Layer
            Catch
            End Try

            ' Keep track of curves that we have added
            Dim c As Integer = cvs.Count + 1
            ' End when we run out of curves
            While (cvs.Count > countor) AndAlso (cvs.Count < c)
                c = cvs.Count

                ' Leaving with Exit For after the first attached curve is required because cvs is
                ' modified inside the For Each; the outer While restarts the scan.
                For Each cv As DBObject In cvs
                    Dim c1 As Curve = TryCast(cv, Curve)
                    If c1 Is Nothing Then
                        Continue For
                    End If
                    If samelayer Then
                        If c1.Layer <> pl.Layer Then
                            Continue For
                        End If
                    End If

                    ' Ends match within Equal's 1e-6 tolerance. A curve met at its end point is
                    ' walked backwards, so its bulge is negated and its start becomes DK; e.g. an
                    ' arc from 0 to π/2 reached at its end contributes bulge -tan(π/8) ≈ -0.414.
                    If Equal(c1.StartPoint, DK) OrElse Equal(c1.EndPoint, DK) Then
                        Dim bulge As Double = BulgeFromCurve(c1, Equal(c1.EndPoint, DK))
                        If bulge <> 0 Then
                            ' The bulge belongs to the segment starting at the current last
                            ' vertex, so it is set there before the next vertex is appended.
                            pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge)
                        End If

                        If Equal(c1.StartPoint, DK) Then
                            DK = c1.EndPoint
                        Else
                            DK = c1.StartPoint
                        End If
                        pl.AddVertexAt(pl.NumberOfVertices, To2d(DK), 0, 0, 0)
                        cvs.Remove(c1)
                        Exit For
                    End If
                Next
            End While

            ' Reversing turns the original first curve's start point into the polyline's end, so
            ' the second loop extends the chain from that side with the same end-only logic.
            pl.ReverseCurve()

            DK = pl.EndPoint

            ' Keep track of curves that we have added
            c = cvs.Count + 1
            ' End when we run out of curves
            While (cvs.Count > countor) AndAlso (cvs.Count < c)
                c = cvs.Count
                For Each cv As DBObject In cvs
                    Dim c1 As Curve = TryCast(cv, Curve)
                    If c1 Is Nothing Then
                        Continue For
                    End If
                    If samelayer Then
                        If c1.Layer <> pl.Layer Then
                            Continue For
                        End If
                    End If

                    If Equal(c1.StartPoint, DK) OrElse Equal(c1.EndPoint, DK) Then
                        Dim bulge As Double = BulgeFromCurve(c1, Equal(c1.EndPoint, DK))
                        If bulge <> 0 Then
                            pl.SetBulgeAt(pl.NumberOfVertices - 1, bulge)
                        End If

                        If Equal(c1.StartPoint, DK) Then
                            DK = c1.EndPoint
                        Else
                            DK = c1.StartPoint
                        End If
                        pl.AddVertexAt(pl.NumberOfVertices, To2d(DK), 0, 0, 0)
                        cvs.Remove(c1)
                        Exit For
                    End If
                Next
            End While
            ' Reversing back restores the first curve's direction for the finished polyline.
            pl.ReverseCurve()

            results.Add(pl)

            ' Only non-curves are left, so no further chain can be built.
            If cvs.Count = countor Then
                complete = True
            End If
            If countor > 0 AndAlso cvs.Count > 0 Then
                For Each dd As DBObject In cvs
                    Dim d As Autodesk.AutoCAD.DatabaseServices.Region = TryCast(dd, Autodesk.AutoCAD.DatabaseServices.Region)
                    If d IsNot Nothing Then

                    End If

                Next
            End If
            If cvs.Count = 0 Then
                complete = True
            End If

        End While
        Return results
    End Function

    ''' <summary>
    ''' Drops Z.
    ''' </summary>
    Public Function To2d(p As Point3d) As Point2d
        Return New Autodesk.AutoCAD.Geometry.Point2d(p.X, p.Y)
    End Function

    ''' <summary>
    ''' Returns the bulge for the segment an Arc spans, and 0 for any other curve. The included
    ''' angle is EndAngle minus StartAngle, with StartAngle moved back by 2π (8·atan 1) when it is
    ''' larger so the angle stays positive. The bulge is the tangent of a quarter of that angle.
    ''' Example: start 3π/2 and end π/2 give start -π/2, angle π and bulge tan(π/4) = 1. clockwise
    ''' negates the result for arcs traversed from end to start.
    ''' </summary>
    Private Function BulgeFromCurve(cv As Curve, clockwise As Boolean) As Double
        Dim bulge As Double = 0.0

        Dim arc As Arc = TryCast(cv, Arc)
        If arc IsNot Nothing Then
            Dim lastAngle As Double
            If arc.StartAngle > arc.EndAngle Then
                lastAngle = arc.StartAngle - 8 * Math.Atan(1.0)

            Else
                lastAngle = arc.StartAngle

            End If
            bulge = Math.Tan((arc.EndAngle - lastAngle) / 4.0)
            If clockwise Then
                bulge = -bulge

            End If

        End If

        Return bulge
    End Function

    ''' <summary>
    ''' Strictly closer than tol, default 1e-6, measured in 3D.
    ''' </summary>
    Public Function Equal(pt As Point3d, thatpt As Point3d, Optional tol As Double = 0.000001) As Boolean
        Return pt.DistanceTo(thatpt) < tol
    End Function

    ''' <summary>
    ''' True when ext lies within extother in X and Y, shared edges included; Z is ignored.
    ''' </summary>
    Public Function Inside(ext As Extents3d, extother As Extents3d) As Boolean
        Return extother.MinPoint.X <= ext.MinPoint.X AndAlso extother.MinPoint.Y <= ext.MinPoint.Y AndAlso extother.MaxPoint.X >= ext.MaxPoint.X AndAlso extother.MaxPoint.Y >= ext.MaxPoint.Y
    End Function

    ''' <summary>
    ''' Turns each box into a point path running Max, TopLeft, Min, BottomRight, back to Max, then
    ''' through the center to Min. Its four edges plus one diagonal thus become segments. Returns
    ''' True when any segment of one path meets any segment of the other within both segments.
    ''' </summary>
    Public Function CrossP(ext1 As Extents3d, ext2 As Extents3d) As Boolean
        Dim ps1 As New List(Of Point3d) From {ext1.MaxPoint, TopLeft(ext1), ext1.MinPoint, BottomRight(ext1), ext1.MaxPoint, Center1(ext1), ext1.MinPoint}
        Dim ps2 As New List(Of Point3d) From {ext2.MaxPoint, TopLeft(ext2), ext2.MinPoint, BottomRight(ext2), ext2.MaxPoint, Center1(ext2), ext2.MinPoint}
        Return CrossP(ps1, ps2)
    End Function

    ''' <summary>
    ''' Corner at minimum X and maximum Y, placed at Z=0 whatever the extents' Z.
    ''' </summary>
    Public Function TopLeft(ext As Extents3d) As Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Corner at maximum X and minimum Y, also at Z=0.
    ''' </summary>
    Public Function BottomRight(ext As Extents3d) As Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Midpoint of the box through MidPointTo; e.g. MaxPoint (10,4) and MinPoint (0,0) give (5,2).
    ''' </summary>
    Public Function Center1(ext As Extents3d) As Point3d
        Return MidPointTo(ext.MaxPoint, ext.MinPoint)
    End Function

    ''' <summary>
    ''' Walks param times the full distance from p1 toward p2 with Polar, so 0.5 gives the midpoint
    ''' and 0.25 the quarter point; the result keeps p1's Z.
    ''' </summary>
    Public Function MidPointTo(p1 As Point3d, p2 As Point3d, Optional param As Double = 0.5) As Point3d
        Return Polar(p1, p2, param * p1.DistanceTo(p2))

    End Function

    ''' <summary>
    ''' Offsets basepoint by distance in the XY direction toward pt, keeping basepoint.Z.
    ''' </summary>
    Public Function Polar(basepoint As Point3d, pt As Point3d, distance As Double) As Point3d
        Dim angle As Double = GetAngleTo(basepoint, pt)
        Return New Autodesk.AutoCAD.Geometry.Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function

    ''' <summary>
    ''' Angle of the vector from pt1 to pt2 after projecting it onto the XY plane given by a default
    ''' Plane, measured from the X axis.
    ''' </summary>
    Public Function GetAngleTo(pt1 As Point3d, pt2 As Point3d) As Double
        Dim vector As Vector2d = pt1.GetVectorTo(pt2).Convert2d(New Plane())
        Return vector.Angle
    End Function

    ''' <summary>
    ''' Treats consecutive points of each sequence as segments and checks every pair of segments,
    ''' returning True at the first intersection; a sequence with fewer than two points yields
    ''' False.
    ''' </summary>
    Public Function CrossP(ext1 As IEnumerable(Of Point3d), ext2 As IEnumerable(Of Point3d)) As Boolean
        Dim list1 = ext1.ToList
        Dim list2 = ext2.ToList
        For i As Integer = 0 To list1.Count - 1 - 1
            For j As Integer = 0 To list2.Count - 1 - 1
                Dim resPoint As New Point3d
                If CrossP(list1(i), list1(i + 1), list2(j), list2(j + 1), resPoint) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Two-dimensional segment test through LineSegementsIntersect. Z is ignored, the found point
    ''' comes back through intersection with Z=0, and tp chooses which segments are treated as
    ''' infinite lines.
    ''' </summary>
    Public Function CrossP(p As Point3d, p2 As Point3d, q As Point3d, q2 As Point3d, ByRef intersection As Point3d, Optional tp As Intersect = Intersect.OnBothOperands, Optional considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
        Dim intersection1 As New Vector
        Dim intersection2 As Boolean = LineSegementsIntersect(ToVector(p), ToVector(p2), ToVector(q), ToVector(q2), intersection1, tp, considerCollinearOverlapAsIntersect)
        intersection = ToPoint3d(intersection1)
        Return intersection2

    End Function

    ''' <summary>
    ''' Tolerance for treating a cross product as zero in the parallel and collinear checks.
    ''' </summary>
    Private Const Epsilon As Double = 0.0000000001

    Public Function IsZero(d As Double) As Boolean
        Return Math.Abs(d) < Epsilon

    End Function

    ''' <summary>
    ''' Keeps only X and Y.
    ''' </summary>
    Public Function ToVector(p As Point3d) As Vector
        Return (New Vector(p.X, p.Y))

    End Function

    Public Function ToPoint3d(p As Vector) As Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(p.X, p.Y, 0)

    End Function

    ' Determine the intersection point of two line segments
    ' Return FALSE if the lines don't intersect
    Private Function LineSegementsIntersect(p As Vector, p2 As Vector, q As Vector, q2 As Vector, ByRef intersection As Vector, Optional tp As Intersect = Intersect.OnBothOperands, Optional considerCollinearOverlapAsIntersect As Boolean = False) As Boolean

        ' Parametric test with r = p2 - p and s = q2 - q: the lines meet at p + t·r = q + u·s,
        ' where t = (q-p)×s / (r×s) and u = (q-p)×r / (r×s). Example: p=(0,0), p2=(2,0), q=(1,-1),
        ' q2=(1,1) give r×s = 4, t = 0.5, u = 0.5 and the point (1,0). Collinear overlaps count
        ' only when considerCollinearOverlapAsIntersect is set, and then intersection keeps the
        ' value assigned here.
        intersection = New Vector()


        Dim r As Vector = p2 - p
        Dim s As Vector = q2 - q
        Dim rxs As Double = r.Cross(s)
        Dim qpxr As Double = (q - p).Cross(r)

        ' If r x s = 0 and (q - p) x r = 0, then the two lines are collinear.
        If IsZero(rxs) AndAlso IsZero(qpxr) Then
            ' 1. If either  0 ≤ (q - p) * r ≤ r * r or 0 ≤ (p - q) * s ≤ s * s
            ' then the two lines are overlapping,
            If considerCollinearOverlapAsIntersect Then
                If (0.0 <= (q - p) * r AndAlso (q - p) * r <= r * r) OrElse (0.0 <= (p - q) * s AndAlso (p - q) * s <= s * s) Then
                    Return True
                End If
            End If

            ' 2. If neither 0 ≤ (q - p) * r ≤ r * r nor 0 ≤ (p - q) * s ≤ s * s
            ' then the two lines are collinear but disjoint.
            ' No need to implement this expression, as it follows from the expression above.
            Return False
        End If

        ' 3. If r x s = 0 and (q - p) x r != 0, then the two lines are parallel and non-intersecting.
        If IsZero(rxs) AndAlso (Not IsZero(qpxr)) Then
            Return False
        End If

        ' t = (q - p) x s / (r x s)
        Dim t As Double = (q - p).Cross(s) / rxs

        ' u = (q - p) x r / (r x s)
        Dim u As Double = (q - p).Cross(r) / rxs

        ' 4. If r x s != 0 and 0 ≤ t ≤ 1 and 0 ≤ u ≤ 1
        ' the two line segments meet at the point p + t r = q + u s.
        Dim ok As Boolean
        ' ExtendThis frees the first segment, so only u must lie in [0,1]. ExtendBoth accepts any
        ' crossing of the infinite lines. The final branch, reached by ExtendArgument, frees the
        ' second segment and checks t only.
        If tp = Intersect.OnBothOperands Then
            ok = (0.0 <= t AndAlso t <= 1.0 AndAlso 0.0 <= u AndAlso u <= 1.0)
        ElseIf tp = Intersect.ExtendBoth Then
            ok = True
        ElseIf tp = Intersect.ExtendThis Then
            ok = (0.0 <= u AndAlso u <= 1.0)
        Else
            ok = (0.0 <= t AndAlso t <= 1.0)
        End If
        If (Not IsZero(rxs)) AndAlso ok Then
            intersection = p + t * r
            Return True
        End If

        ' 5. Otherwise, the two line segments are not parallel but do not intersect.
        Return False

    End Function

    Public Function To3d(p As Point2d) As Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(p.X, p.Y, 0)

    End Function

    ''' <summary>
    ''' Appends the objects of dbs0 to dbs themselves, not copies, so both collections then refer to
    ''' the same objects.
    ''' </summary>
    Public Sub Add(dbs As DBObjectCollection, dbs0 As DBObjectCollection)
        For Each d0 As DBObject In dbs0
            dbs.Add(d0)

        Next

    End Sub

    ''' <summary>
    ''' X span of the box.
    ''' </summary>
    Public Function Width(ext As Extents3d) As Double
        Return ext.MaxPoint.X - ext.MinPoint.X

    End Function

    ''' <summary>
    ''' Y span of the box.
    ''' </summary>
    Public Function Height(ext As Extents3d) As Double
        Return ext.MaxPoint.Y - ext.MinPoint.Y

    End Function

    ''' <summary>
    ''' Looks up def, loads it from the embedded resource through a temporary .lin file if missing,
    ''' ignores load errors, deletes the file, and assigns the linetype only when it exists.
    ''' </summary>
    Public Sub SetLinetype(e As Entity, def As String)
        Dim Db As Database = HostApplicationServices.WorkingDatabase
        Dim obj As ObjectId = Tbls.Search(Db, def, Tbls.TBType.LineType)
        If obj = ObjectId.Null Then
            Dim scr11 As String = Tbls.GetTempFileName & ".lin"
            Try
                IO.File.WriteAllBytes(scr11, My.Resources.Resources.acad)
                Db.LoadLineTypeFile(def, scr11)
                obj = Tbls.Search(Db, def, Tbls.TBType.LineType)
            Catch
            Finally
                IO.File.Delete(scr11)
            End Try
        End If
        If obj <> ObjectId.Null Then e.Linetype = def
    End Sub

    ''' <summary>
    ''' Appends d and returns its id by the same three paths as ToDatabase1; an already resident
    ''' object keeps its id, and when btr is passed, tr must be too.
    ''' </summary>
    Public Function ToDatabase(d As Autodesk.AutoCAD.DatabaseServices.DBObject, Optional tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing, Optional btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Nothing) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim obj As Autodesk.AutoCAD.DatabaseServices.ObjectId = d.ObjectId
        If obj <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then Return obj
        If tr Is Nothing AndAlso btr Is Nothing Then
            Dim Db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
            Using tr1 As Autodesk.AutoCAD.DatabaseServices.Transaction = Db.TransactionManager.StartTransaction
                Dim btr1 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(tr1.GetObject(Db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                obj = btr1.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
                tr1.AddNewlyCreatedDBObject(d, True)
                tr1.Commit()
            End Using
        ElseIf btr Is Nothing Then
            btr = TryCast(tr.GetObject(If(d.Database, Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase).CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            obj = btr.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
            tr.AddNewlyCreatedDBObject(d, True)
        Else
            obj = btr.AppendEntity(TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity))
            tr.AddNewlyCreatedDBObject(d, True)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Drags source from basePoint: basePoint is updated on OK, retkword is set on Keyword, and
    ''' every other outcome returns None with both ByRef arguments untouched.
    ''' </summary>
    Public Function JigTranslationWithBasePoint(ByVal source As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, ByRef basePoint As Autodesk.AutoCAD.Geometry.Point3d, ByVal kword As String, ByRef retkword As String, ByVal mes As String) As Autodesk.AutoCAD.EditorInput.PromptStatus
        Dim acadApp As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acadApp.Editor

        Dim ret As Autodesk.AutoCAD.EditorInput.PromptStatus = Autodesk.AutoCAD.EditorInput.PromptStatus.None
        Dim jpo As Autodesk.AutoCAD.EditorInput.JigPromptPointOptions = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions(If(mes <> "", mes, vbLf & "Specify a point"))
        jpo.BasePoint = basePoint
        jpo.UseBasePoint = True
        jpo.Cursor = Autodesk.AutoCAD.EditorInput.CursorType.RubberBand
        jpo.UserInputControls = CType((Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates Or Autodesk.AutoCAD.EditorInput.UserInputControls.NullResponseAccepted), Autodesk.AutoCAD.EditorInput.UserInputControls)

        If Not String.IsNullOrEmpty(kword) Then
            Dim a As List(Of String) = SplitDefault(kword, StringSplitOptions.RemoveEmptyEntries)
            For Each ii As String In a
                jpo.Keywords.Add(ii)
            Next
        End If

        Dim jig As CopyJig = New CopyJig(source, jpo)
        Dim res As Autodesk.AutoCAD.EditorInput.PromptResult = ed.Drag(jig)
        If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            basePoint = jig.dragPoint
            ret = res.Status

        ElseIf res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
            retkword = res.StringResult
            ret = res.Status

        End If
        Return ret

    End Function

    ''' <summary>
    ''' Returns False at once for a null txt; otherwise matches each item's text as a
    ''' case-insensitive substring through Cons, stopping at the first item that matches.
    ''' </summary>
    Public Function Any(txt As String, ParamArray strs As Object()) As Boolean
        If txt Is Nothing Then Return False
        For Each item As Object In strs
            If Cons(txt, item.ToString) Then Return True
        Next
        Return False
    End Function
End Module
End Namespace
