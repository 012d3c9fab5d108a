' Draws and converts plan-view outlines for item segments (doors, windows, beams, floors and
' similar) and for walls, and adds text-only rotated dimensions along wall centre lines. The draw
' routines get points from a jig or a picked rectangle, build a polyline and then give it the
' type's layer, a ByLayer colour, a width and a closed state before SaveTo tags it with the item's
' data. The convert routines restyle curves the user already has and rename any text inside them
' or dimensions along them to the item's name. VeMatbangDam reduces selected curves to connected
' segments through VeTimDamW and FindCenterLinesGM, then labels each one with GenerateRD. Each
' change is made inside a document lock and a transaction that commits once at the end.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports ITEM = vallavan.Mat_Bang_Dam.ItemSegment
Imports vallavan.sxBasic.VbLanguageExts

Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong
Module DrawMBWOffsets
    Public PLS As New List(Of Curve)
    Public PLSOffset As New List(Of Curve)
    ''' <summary>
    ''' Returns without drawing if the picked rectangle is under 10 units on either side or fewer
    ''' than two points come back. For Melronia, Beam, Window and Door a rectangle becomes a
    ''' two-point main line, and the shorter side is stored in cl.B as the width.
    ''' </summary>
    Public Sub DrawPline(cl As ITEM, Optional ByVal drawrec As Boolean = False)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        Dim pts = New List(Of Point3d)
        If drawrec = True Then
            Dim ext = GetRectangle(ed, vbLf & "Specify first corner", vbLf & "Second corner")
            If ext.Width < 10 OrElse ext.Height < 10 Then
                Exit Sub
            End If
            pts = ext.CoordinatesFull
            ' Drops the last coordinate so the corner list does not repeat its start point before
            ' the polyline is built.
            pts.RemoveLast
            If cl.ItemSegmentType = ItemSegmentType.Melronia OrElse cl.ItemSegmentType = ItemSegmentType.Beam OrElse cl.ItemSegmentType = ItemSegmentType.Window OrElse cl.ItemSegmentType = ItemSegmentType.Door Then
                Dim pl = Curves.FromExtents(ext.MinPoint, ext.MaxPoint)
                If IsNN(pl) Then
                    ' A 240 x 3000 pick sets B = 240, and the main line follows the long axis.
                    cl.B = Math.Min(ext.Width, ext.Height)
                    Dim l = ExtensionMethod.GetMainLine(pl, cl.B, Nothing)
                    If IsNN(l) Then
                        pts = New List(Of Point3d) From {l.StartPoint, l.EndPoint}
                    End If
                End If
            Else
                pts = ext.CoordinatesFull
                pts.RemoveLast
            End If
        Else
            ' The first flag is true for area types (Ceiling, Floor, Hole, SanBT) and the second
            ' for linear types (Door, Window, Beam, Melronia).
            pts = JigPolyline.GetPolylinePTS(ed, (cl.ItemSegmentType = ItemSegmentType.Ceiling OrElse cl.ItemSegmentType = ItemSegmentType.Floor OrElse cl.ItemSegmentType = ItemSegmentType.Hole OrElse cl.ItemSegmentType = ItemSegmentType.SanBT), (cl.ItemSegmentType = ItemSegmentType.Door OrElse cl.ItemSegmentType = ItemSegmentType.Window OrElse cl.ItemSegmentType = ItemSegmentType.Beam OrElse cl.ItemSegmentType = ItemSegmentType.Melronia))
        End If
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub

        Dim offset = 100.0
        ' The offset is read from the form's text box; a negative value keeps the default of 100.
        If ToDouble(MyCommands._TaoCKWPF.tbOffsetLT.Text, 0) >= 0 Then offset = ToDouble(MyCommands._TaoCKWPF.tbOffsetLT.Text, 0)

        Using Doc.LockDocument()
            Dim db = Curs.Database
            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim pl = Curves.FromVertexs(pts.ToArray)
                If pl IsNot Nothing Then
                    ' Only area types are closed; linear items stay open at width 40 unless they
                    ' are replaced below.
                    pl.Closed = (cl.ItemSegmentType = ItemSegmentType.Ceiling OrElse cl.ItemSegmentType = ItemSegmentType.Floor OrElse cl.ItemSegmentType = ItemSegmentType.Hole OrElse cl.ItemSegmentType = ItemSegmentType.SanBT)
                    pl.ConstantWidth = 40
                    If cl.ItemSegmentType = ItemSegmentType.Beam OrElse cl.ItemSegmentType = ItemSegmentType.Melronia Then
                        ' Beams and Melronia are redrawn as a closed rectangle around the picked
                        ' line. The half-width is B/2 with a floor of 25, so B = 30 gives 25 and B
                        ' = 300 gives 150. Only Melronia gets the side offset; beams use 0.
                        pl = Curves.FromVertexs(Curves.RecOffsetTo(pl.StartPoint, pl.EndPoint, Math.Max(25, cl.B * 0.5), If(cl.ItemSegmentType = ItemSegmentType.Melronia, offset, 0), True).ToArray)
                        pl.Closed = True
                        pl.ConstantWidth = 5
                    End If
                    ' The polyline is added to the database first, and the layer, ByLayer colour
                    ' (256) and item data are applied afterwards.
                    pl.ToDatabase(trans, btr)
                    pl.SetLayer(Mat_Bang_Dam.ItemSegment.Layers.Item(cl.ItemSegmentType))
                    pl.ColorIndex = 256
                    cl.SaveTo(pl)
                End If
                trans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' When ids is empty the user is asked to select line-type curves. Curves shorter than 10 are
    ''' skipped.
    ''' </summary>
    Public Sub ConvertPline(cl As ITEM, ids As List(Of ObjectId), Optional update As Boolean = True)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        If ids.Count = 0 Then ids = Mat_Bang_Dam.EDs.Select(ed, 0, "*LINE")
        If ids.Count = 0 Then Exit Sub

        ' Melronia in create mode (update = False) leaves the selected curves unchanged. For each
        ' tagged door or window it renames the matching label and dimensions, then adds a new
        ' offset rectangle around that opening.
        If cl.ItemSegmentType = ItemSegmentType.Melronia AndAlso Not update Then
            ' Group code 8 limits the selection to text and dimensions on the door and window
            ' layers.
            Dim ids2 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*Text,*DIMENSION", 8, ITEM.Layers.Item(ItemSegmentType.Door) & "," & ITEM.Layers.Item(ItemSegmentType.Window))
            Dim offset = 100.0
            If ToDouble(MyCommands._TaoCKWPF.tbOffsetLT.Text, 0) >= 0 Then offset = ToDouble(MyCommands._TaoCKWPF.tbOffsetLT.Text, 0)
            Using Doc.LockDocument()
                Dim db = Curs.Database
                Using trans = Curs.Start(Nothing)
                    Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim entsId2 = ids2.Select(Of Entity)(Function(x) TryCast(trans.GetObject(x, OpenMode.ForWrite, False, True), Entity)).ToList
                    Dim textS = entsId2.Where(Function(x) x.ObjectId.ObjectClass.Name.Any("Text")).ToList
                    Dim dimS = entsId2.Where(Function(x) x.ObjectId.ObjectClass.Name.Any("dimension")).Cast(Of Dimension).ToList
                    For Each id As ObjectId In ids
                        Dim cv = CType(trans.GetObject(id, OpenMode.ForWrite, False, True), Curve)
                        ' Only curves that already carry sxCAD.ItemSegment data are read, because
                        ' ITEM.ReadFrom needs that data to find the curve's type.
                        If cv.Length < 10 OrElse cv.GetXDataForApplication("sxCAD.ItemSegment") Is Nothing Then Continue For
                        Dim cl2 = ITEM.ReadFrom(cv)
                        If cl2.ItemSegmentType = ItemSegmentType.Door OrElse cl2.ItemSegmentType = ItemSegmentType.Window Then
                            ' Only the first text whose middle centre falls inside the curve's
                            ' vertices is renamed.
                            Dim txt = textS.FirstOrDefault(Function(x) Coords.Inside(x.MiddleCenter, cv.Coordinates))
                            If txt IsNot Nothing Then SetText(txt, cl.Name)
                            For Each dim1 In dimS.Where(Function(x) IsLieOn(x, cv, 10))
                                If dim1 IsNot Nothing Then
                                    dim1.DimensionText = cl.Name
                                End If
                            Next
                            Dim pl = Curves.FromVertexs(Curves.RecOffsetTo(cv.StartPoint, cv.EndPoint, Math.Max(25, cl.B * 0.5), offset, True).ToArray)
                            If pl IsNot Nothing Then
                                pl.Closed = True
                                pl.SetLayer(ITEM.Layers.Item(cl.ItemSegmentType))
                                pl.ColorIndex = 256
                                pl.ConstantWidth = 5
                                pl.ToDatabase(trans, btr)
                                cl.SaveTo(pl)
                            End If
                        End If
                    Next
                    trans.Commit()
                End Using
            End Using
        Else
            ' Update path: text and dimensions are taken only from the target type's own layer,
            ' and the selected curves are restyled in place.
            Dim ids2 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*Text,*DIMENSION", 8, ITEM.Layers.Item(cl.ItemSegmentType))
            Using Doc.LockDocument()
                Dim db = Curs.Database
                Using trans = Curs.Start(Nothing)
                    Dim entsId2 = ids2.Select(Of Entity)(Function(x) TryCast(trans.GetObject(x, OpenMode.ForWrite, False, True), Entity)).ToList
                    Dim textS = entsId2.Where(Function(x) x.ObjectId.ObjectClass.Name.Any("Text")).ToList
                    Dim dimS = entsId2.Where(Function(x) x.ObjectId.ObjectClass.Name.Any("dimension")).Cast(Of Dimension).ToList
                    For Each id As ObjectId In ids
                        Dim cv = CType(trans.GetObject(id, OpenMode.ForWrite, False, True), Curve)
                        If cv.Length < 10 Then Continue For
                        Dim txt = textS.FirstOrDefault(Function(x) Coords.Inside(x.MiddleCenter, cv.Coordinates))
                        If txt IsNot Nothing Then SetText(txt, cl.Name)
                        For Each dim1 In dimS.Where(Function(x) IsLieOn(x, cv, 10))
                            If dim1 IsNot Nothing Then dim1.DimensionText = cl.Name
                        Next
                        ' Columns keep their geometry and layer and only get new height and name
                        ' data. This happens only when a positive H is given and the curve yields
                        ' a column size other than zero.
                        If cl.ItemSegmentType = ItemSegmentType.Column Then
                            If cl.H > 0 Then
                                Dim ic As New ColumnInfor(cv)
                                If ic.B > 0 OrElse ic.H > 0 Then
                                    ic.Height = cl.H
                                    ic.Name = cl.Name
                                    ic.Save(cv)
                                End If
                            End If
                        Else
                            cv.SetLayer(ITEM.Layers.Item(cl.ItemSegmentType))
                            cv.ColorIndex = 256
                            Dim pl = TryCast(cv, Polyline)
                            If pl IsNot Nothing Then
                                ' Beams and Melronia get width 5 and every other type gets 40. The
                                ' closed list matches the area types plus Beam and Melronia.
                                pl.ConstantWidth = If(cl.ItemSegmentType = ItemSegmentType.Melronia OrElse cl.ItemSegmentType = ItemSegmentType.Beam, 5, 40)
                                pl.Closed = (cl.ItemSegmentType = ItemSegmentType.Ceiling OrElse cl.ItemSegmentType = ItemSegmentType.Floor OrElse cl.ItemSegmentType = ItemSegmentType.Hole OrElse cl.ItemSegmentType = ItemSegmentType.Column OrElse cl.ItemSegmentType = ItemSegmentType.Beam OrElse cl.ItemSegmentType = ItemSegmentType.SanBT OrElse cl.ItemSegmentType = ItemSegmentType.Melronia)
                            End If
                            cl.SaveTo(cv)
                        End If
                    Next
                    trans.Commit()
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A dimension counts as lying on the curve only if it is rotated or aligned and both of its
    ''' extension-line points are within tol of the curve. Every other dimension type returns False.
    ''' </summary>
    Public Function IsLieOn(cl As Dimension, c As Curve, Optional tol As Double = 10)
        Dim rt = TryCast(cl, RotatedDimension)
        If rt IsNot Nothing Then
            Return TimGiaoCat.MinDist(rt.XLine1Point, c, False) < tol AndAlso TimGiaoCat.MinDist(rt.XLine2Point, c, False) < tol
        End If
        Dim rt1 = TryCast(cl, AlignedDimension)
        If rt1 IsNot Nothing Then
            Return TimGiaoCat.MinDist(rt1.XLine1Point, c, False) < tol AndAlso TimGiaoCat.MinDist(rt1.XLine2Point, c, False) < tol
        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces the text of a DBText or the contents of an MText. Any other entity is left as it
    ''' is.
    ''' </summary>
    Public Sub SetText(cl As Entity, text As String)
        Dim db = TryCast(cl, DBText)
        If db IsNot Nothing Then
            db.TextString = text
            Exit Sub
        End If
        Dim mt = TryCast(cl, MText)
        If mt IsNot Nothing Then
            mt.Contents = text
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Both jig flags are false, so the wall path is drawn open. The curve is put on the wall layer
    ''' at width 40 and tagged with the wall's data.
    ''' </summary>
    Public Sub DrawWallPline(cl As WallInfor)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        Dim pts = JigPolyline.GetPolylinePTS(ed, False, False)
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub
        Using Doc.LockDocument()
            Dim db = Curs.Database
            Dim ids As New ObjectIdCollection

            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim pl = Curves.FromVertexs(pts.ToArray)
                If pl IsNot Nothing Then

                    pl.ToDatabase(trans, btr)
                    pl.SetLayer(ITEM.Layers.Item(ItemSegmentType.Wall))
                    pl.ColorIndex = 256
                    pl.ConstantWidth = 40
                    cl.SaveTo(pl)
                End If
                trans.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Turns a picked rectangle into a wall centre line and the wall's thickness. The four exploded
    ''' sides are sorted by length, so the first two are the short ends. B becomes the short side
    ''' rounded to a whole number, and Dx is half of B. For a 200 x 3000 rectangle, B = 200 and Dx =
    ''' 100, and the line runs 3000 between the mid-points of the two 200-long ends.
    ''' </summary>
    Public Sub DrawWallPlineRectangle(cl As WallInfor)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        Dim ext = GetRectangle(ed, vbLf & "Specify first corner", vbLf & "Second corner")
        If ext.Width < 10 OrElse ext.Height < 10 Then
            Exit Sub
        End If
        Dim pl = ext.ToPolyline
        Dim ls = DBObjectCollections.ToList(Of Curve)(pl.Explode, Nothing).OrderBy(Of Double)(Function(x) x.Length)
        If ls.Count <> 4 Then Exit Sub
        cl.B = Math.Round(ls(0).Length, 0)
        cl.Dx = 0.5 * cl.B
        Dim pts = New List(Of Point3d)
        pts.Add(ls(0).MidPoint)
        pts.Add(ls(1).MidPoint)
        Using Doc.LockDocument()
            Dim db = Curs.Database
            Dim ids As New ObjectIdCollection

            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim pl1 = Curves.FromVertexs(pts.ToArray)
                If pl1 IsNot Nothing Then

                    pl1.ToDatabase(trans, btr)
                    pl1.SetLayer(ITEM.Layers.Item(ItemSegmentType.Wall))
                    pl1.ColorIndex = 256
                    pl1.ConstantWidth = 40
                    cl.SaveTo(pl1)
                End If
                trans.Commit()
            End Using

        End Using
    End Sub

    Public Sub ConvertWallPline(cl As WallInfor, Optional ByVal ids As List(Of ObjectId) = Nothing)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        ' Only a missing list triggers a selection; an empty list passed in ends the routine.
        If ids Is Nothing Then ids = Mat_Bang_Dam.EDs.Select(ed, 0, "*LINE")
        If ids.Count = 0 Then Exit Sub
        Using Doc.LockDocument()
            ' Dimensions are taken from the wall layer, and only rotated ones measuring more than
            ' 1 are kept as rename candidates.
            Dim ids2 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*DIMENSION*", 8, ITEM.Layers.Item(ItemSegmentType.Wall))
            Dim db = Curs.Database
            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim rt As New List(Of RotatedDimension)
                For Each id2 As ObjectId In ids2
                    Dim dimY = TryCast(trans.GetObject(id2, OpenMode.ForWrite), RotatedDimension)
                    If dimY IsNot Nothing AndAlso dimY.Measurement > 1 Then rt.Add(dimY)
                Next
                For Each id As ObjectId In ids
                    Dim cv = CType(trans.GetObject(id, OpenMode.ForWrite, False, True), Curve)
                    If cv.Length < 10 Then Continue For
                    cv.SetLayer(ITEM.Layers.Item(ItemSegmentType.Wall))
                    cv.ColorIndex = 256
                    Dim pl = TryCast(cv, Polyline)
                    If pl IsNot Nothing Then pl.ConstantWidth = 40

                    ' Uses the same both-extension-points-within-10 test as IsLieOn, but only on
                    ' rotated dimensions. Each match gets Dimtad 4 and the wall's name as its
                    ' text.
                    For Each dim1 In rt.Where(Function(x) TimGiaoCat.MinDist(x.XLine1Point, cv, False) < 10 AndAlso TimGiaoCat.MinDist(x.XLine2Point, cv, False) < 10)
                        If dim1 IsNot Nothing Then
                            dim1.Dimtad = 4
                            dim1.DimensionText = cl.Name
                        End If
                    Next
                    cl.SaveTo(cv)
                Next
                trans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Builds the centre lines outside the main transaction, then adds a labelled dimension along
    ''' each one that is at least 10 long. W_apply runs on the new ids only after the commit, so the
    ''' dimensions are already in the database.
    ''' </summary>
    Public Sub VeMatbangDam(cl As WallInfor)
        Dim Doc As Document = Curs.Document
        Dim ed As Editor = Doc.Editor
        Dim ids As List(Of ObjectId) = Mat_Bang_Dam.EDs.Select(ed, 0, "*LINE")
        If ids.Count = 0 Then Exit Sub
        Using Doc.LockDocument()
            Dim db = Curs.Database
            Dim cvs = VeTimDamW(ids)
            Dim ids2 As New ObjectIdCollection
            Using trans = Curs.Start(Nothing)
                Dim btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each c In cvs
                    If c.Length < 10 Then Continue For
                    Dim dims = GenerateRD(c, cl.GetTXT, ITEM.Layers.Item(ItemSegmentType.Wall), cl)
                    cl.SaveTo(dims)
                    ids2.Add(dims.ToDatabase(trans, btr))
                Next
                trans.Commit()
            End Using
            ids2.W_apply(False)
        End Using
    End Sub
    ''' <summary>
    ''' If the item has no curve yet, a line from P01 to P02 is made and stored on the item, so
    ''' later calls reuse it.
    ''' </summary>
    Public Function GenerateRD(c As ITEM, txt As String, la As String, Optional ByVal cl As Object = Nothing) As RotatedDimension
        If c.Curve Is Nothing Then c.Curve = New Line(c.P01, c.P02)
        Return GenerateRD(c.Curve, txt, la, cl)
    End Function
    ''' <summary>
    ''' Builds a rotated dimension along the curve in the SDIM25 style, with txt replacing the
    ''' measured value. The dimension line goes through the midpoint of the two end points.
    ''' </summary>
    Public Function GenerateRD(c As Curve, txt As String, la As String, Optional ByVal cl As Object = Nothing) As RotatedDimension
        Dim idDimStyle As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, _
                            "SDIM25", Tbls.TBType.DimStyle)
        Dim ag = c.StartPoint.GetAngleTo(c.EndPoint)
        Dim ptMin = c.StartPoint.GetUpperLeft(c.EndPoint)
        Dim ptMax = c.StartPoint.GetLowerRight(c.EndPoint)
        Dim dimPre = New RotatedDimension(ag, ptMin, ptMax, ptMin.MidPointTo(ptMax, 0.5), txt, idDimStyle)
        dimPre.SetLayer(la)
        Dim textH As Double = 100
        ' Text height comes from the wall form when it is above 0.001; otherwise it is 100. It is
        ' then divided by Dimscale, because AutoCAD multiplies Dimtxt by Dimscale when drawing. A
        ' height of 250 at scale 50 stores 5 and draws 250.
        If ToDouble(MyCommands._TaoTuongWPF.tbChieuCaoText.Text, 0) > 0.001 Then textH = ToDouble(MyCommands._TaoTuongWPF.tbChieuCaoText.Text, 0)
        If textH > 0.001 Then
            dimPre.Dimtxt = textH
            If dimPre.Dimscale > 0.001 Then
                textH = textH / dimPre.Dimscale
                dimPre.Dimtxt = textH
            End If
        End If
        ' Clearing the arrow blocks and suppressing both dimension lines and both extension lines
        ' leaves only the text visible.
        dimPre.Dimblk1 = ObjectId.Null
        dimPre.Dimblk2 = ObjectId.Null
        dimPre.Dimblk = ObjectId.Null
        dimPre.Dimsd1 = True
        dimPre.Dimsd2 = True
        dimPre.Dimse1 = True
        dimPre.Dimse2 = True
        ' The text gap starts from the number read from cl's string form. Wall and item objects
        ' replace it with their own value.
        Dim dimgap As Double = If(cl Is Nothing, 0.0, Mat_Bang_Dam.Maths.CDouble(cl.ToString, 0))
        If cl IsNot Nothing Then
            Dim w = TryCast(cl, WallInfor)
            If w IsNot Nothing Then
                ' For a wall, the gap is B minus Dx plus half the tick size. With B = 200, Dx =
                ' 100 and Dimtsz = 0 that gives 100, so Dimgap becomes at least 150. This pushes
                ' the text off the centre line past the wall face.
                dimgap = w.B - w.Dx + 0.5 * dimPre.Dimtsz * dimPre.Dimscale
            Else
                Dim it = TryCast(cl, Mat_Bang_Dam.ItemSegment)
                If it IsNot Nothing Then dimgap = 0.5 * it.B + 0.5 * dimPre.Dimtsz * dimPre.Dimscale
            End If
        End If
        ' A gap within 0.1 of zero leaves the style's Dimgap unchanged. Any other value can only
        ' raise Dimgap, never lower it.
        If Not Maths.Eq(dimgap, 0.0, 0.1) Then
            dimPre.Dimgap = Math.Max(dimPre.Dimgap, dimgap + 50)
        End If
        Return dimPre
    End Function
    ''' <summary>
    ''' Works on clones, so the selected curves are not changed except for the added marker xdata.
    ''' Curves carrying "MIVELIA.VHH.COL" data are skipped.
    ''' </summary>
    Private Function VeTimDamW(ids As List(Of ObjectId)) As List(Of Curve)
        Dim ls As New List(Of Curve)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Uses the active document's own transaction. Its commit keeps the marker xdata on the
        ' originals, while the clones are never added to the database.
        Using transC As Transaction = db.TransactionManager.StartTransaction
            Dim currSpace = TryCast(transC.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim mcs As List(Of Curve) = New List(Of Curve)
            For Each id1 In ids
                Dim cv = TryCast(transC.GetObject(id1, OpenMode.ForWrite), Curve)
                If cv Is Nothing OrElse cv.GetXDataForApplication("MIVELIA.VHH.COL") IsNot Nothing Then Continue For
                mcs.Add(TryCast(cv.Clone, Curve))
                Xdatas.AddXdata(cv, "vallaVan.MBT.GRI", "vallaVan.MBT.GRI")
            Next
            ls = FindCenterLinesGM(mcs)
            transC.Commit()
        End Using

        Return ls
    End Function
    ''' <summary>
    ''' Splits the curves into segments with a 0.001 tolerance. A segment is kept only if, at each
    ''' end, more than one segment starts or ends within 0.1. Because the segment counts itself,
    ''' this means another segment must touch both of its ends. A lone segment scores 1 at each end
    ''' and is dropped, while a segment in a closed loop scores 2 and is kept.
    ''' </summary>
    Private Function FindCenterLinesGM(mcvs As List(Of Curve)) As List(Of Curve)
        Dim ls As New List(Of Curve)
        Dim dbs = mcvs.BreakInSets(0.001)
        EDs.Princ(vbLf & "FindCenterLines: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count, "")
        For Each c In dbs
            If dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(c.StartPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(c.StartPoint), 0, 0.1)).Count > 1 AndAlso dbs.Where(Function(x) Maths.Eq(x.StartPoint.Dist2d(c.EndPoint), 0, 0.1) OrElse Maths.Eq(x.EndPoint.Dist2d(c.EndPoint), 0, 0.1)).Count > 1 Then
                ' Kept segments are given colour 30.
                c.ColorIndex = 30
                ls.Add(c)
            End If
        Next
        Return ls
    End Function
End Module
End Namespace
