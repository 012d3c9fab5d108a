' Builds 3D models of pile caps (footings) from 2D plan curves, and also groups and deletes them.
' TongHopMongCoc reads footing data from marked curves and merges identical footings into counted
' groups. Draw3dMongDon first sorts the selected entities into footing outlines, pile outlines and
' column outlines. It then sweeps each outline's largest region into a solid using NewSolid3d and
' ToRegion. PRCMake3d_don_thang wraps that drawing step and passes what was drawn to
' MBDve3D.MoveByStories. Del3d_Mong_coc_Solid removes generated entities by the xdata application
' names that the drawing step writes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Module Ve3DMongCocExts
    Public Function TongHopMongCoc() As List(Of MongCocInfor)
        Dim rs As New List(Of MongCocInfor)
        ' Filter values are standard DXF group codes paired with values: 0 is the entity type (any
        ' type ending in "line"), and -3 with 1001 requires xdata registered under the given
        ' application name.
        Dim fil = {0, "*line", -3, 1001, "MONGCOC_VALLAVAN.TH"}
        Dim ed = Mat_Bang_Dam.Curs.Editor
        Dim ids = Mat_Bang_Dam.EDs.Select(ed, fil)
        If ids.Count = 0 Then Return rs
        Dim doc = Mat_Bang_Dam.Curs.Document
        Dim db = doc.Database
        Using Mat_Bang_Dam.Curs.Document.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each id In ids
                    ' Mode 0 is OpenMode.ForRead, since footing data is only read here.
                    Dim ent = TryCast(tr.GetObject(id, 0), Entity)
                    If ent IsNot Nothing AndAlso ent.Bounds.HasValue AndAlso ent.Visible Then
                        Dim mb = TryCast(ent, Curve)
                        If mb IsNot Nothing Then
                            ' Skips curves that were selected but lack this application's xdata.
                            If ent.GetXDataForApplication("MONGCOC_VALLAVAN.TH") Is Nothing Then Continue For
                            Dim mongCoc As MongCocInfor
                            mongCoc = MongCocInfor.ReadFrom(mb)
                            If mongCoc IsNot Nothing Then
                                ' Each new footing starts as its own group with Count 1 and an
                                ' empty Items list. Later matches are appended to the first
                                ' footing's Items, so Items never contains the representative
                                ' itself and Count equals Items.Count + 1.
                                mongCoc.Count = 1
                                mongCoc.Items = New List(Of MongCocInfor)
                                ' Two footings belong to the same group when Hdm agrees within the
                                ' 0.1 tolerance passed to Maths.Eq and every other listed field
                                ' (direction, side count, sizes, cxs/cys lists, total steel, vx,
                                ' vy) is equal.
                                Dim mn = rs.FirstOrDefault(Function(x) Maths.Eq(x.Hdm, mongCoc.Hdm, 0.1) AndAlso x.Phuong_Ve = mongCoc.Phuong_Ve _
                                                               AndAlso x.So_canh = mongCoc.So_canh _
                                                               AndAlso x.Lx.Equals(mongCoc.Lx) AndAlso x.Ly.Equals(mongCoc.Ly) _
                                                               AndAlso mdl_MongDonNew.Eq(x.cxs, mongCoc.cxs) AndAlso mdl_MongDonNew.Eq(x.cys, mongCoc.cys) _
                                                               AndAlso x.Tong_thep.Equals(mongCoc.Tong_thep) _
                                                               AndAlso x.vx.Equals(mongCoc.vx) AndAlso x.vy.Equals(mongCoc.vy))
                                If mn IsNot Nothing Then
                                    With mn
                                        .Count += 1
                                        Call mn.Items.Add(mongCoc)
                                    End With
                                Else
                                    rs.Add(mongCoc)
                                End If
                            End If
                        End If
                    End If
                Next
                tr.Commit()
            End Using
        End Using
        Return rs
    End Function
    Public Sub Del3d_Mong_coc_Solid()
        Dim ed = Mat_Bang_Dam.Curs.Editor
        ' Matches solids and curves carrying either xdata application written by Draw3dMongDon or
        ' its callers. The whole drawing is searched, not a user selection.
        Dim ids = Mat_Bang_Dam.EDs.SelectAll(ed, {0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongCocInfor.3DSOLID,MIVELIA.MBD.MongCocInfor.3DLINE"})
        If ids.Count = 0 Then Exit Sub
        Using Mat_Bang_Dam.Curs.Document.LockDocument
            ids.Delete()
        End Using
    End Sub
    Public Sub PRCMake3d_don_thang()
        Dim xpts As List(Of ObjectId)
        Dim filter = {0, "*line,CIRCLE,INSERT"}
        Dim ed = Mat_Bang_Dam.Curs.Editor
        xpts = Mat_Bang_Dam.EDs.Select(ed, filter)
        If xpts.Count = 0 Then Exit Sub
        ' Story list is read before the document is locked and passed unchanged to MoveByStories.
        Dim sts = mdl_ve_pic.Lay_Danh_sach_Tang(True, True)
        Using Mat_Bang_Dam.Curs.Document.LockDocument
            Try
                Dim brkreat As ResultBuffer = Nothing
                ' Centre of the selection's extents is the reference point for locating the story
                ' and for moving the result between stories.
                Dim pStrEx As Point3d = ShopThepExts.GetExtents(xpts).MiddleCenter
                Dim stBl = StoryManages.FindStoryBlock(Curs.Database, pStrEx, brkreat)
                ' Last entity is captured before drawing, so MoveByStories receives a marker
                ' separating pre-existing entities from the new solids.
                Dim FromLast = Autodesk.AutoCAD.Internal.Utils.EntLast()
                Draw3dMongDon(xpts)

                Mat_Bang_Dam.MBDve3D.MoveByStories(ed, sts, pStrEx, FromLast, True, True, False, Nothing)
            Catch ex As System.Exception
                EDs.WriteLine(ex, "")
            End Try
        End Using
    End Sub
    Public Function Draw3dMongDon(ids As List(Of ObjectId)) As List(Of Solid3d)
        Dim rs As New List(Of Solid3d)
        Dim doc = Mat_Bang_Dam.Curs.Document
        Dim db = doc.Database
        ' Color comes from the WPF settings instance when it and its footing color exist,
        ' otherwise 56.
        Dim Color As Integer = If(Tao3DWPF.Instance?.Mau3D_MC?.ColorIndex, 56)
        Dim FromLast = Autodesk.AutoCAD.Internal.Utils.EntLast()
        '======================================
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Mode 1 is OpenMode.ForWrite, needed to append the new solids to the current space.
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, 1)
            Dim mongCocs As New List(Of MongCocInfor)
            Dim daybts As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve)
            Dim dayts As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve) 'Dây thép
            Dim dayMats As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve) 'Dây mặt trên
            For Each id In ids
                Dim ent = TryCast(tr.GetObject(id, 0), Entity)
                If ent IsNot Nothing AndAlso ent.Bounds.HasValue AndAlso ent.Visible Then
                    ' Block references are exploded, and only their curves on the LA_DUT layer are
                    ' kept as pile outlines. Nothing else inside a block is used.
                    If id.ObjectClass.Name.Any("block") Then
                        For Each ent1 As Entity In Curves.Explode(ent)
                            Dim mb = TryCast(ent1, Curve)
                            If mb IsNot Nothing AndAlso ent1.Bounds.HasValue AndAlso mb.Bounds.HasValue AndAlso ent1.Layer.Equals(LA_DUT) Then
                                dayMats.Add(mb)
                            Else
                                Continue For
                            End If
                        Next
                        Continue For
                    Else
                        Dim mb = TryCast(ent, Curve)
                        If mb Is Nothing Then Continue For
                        ' Curves with footing xdata are footings. Among the remaining curves,
                        ' layer decides the role: on LA_BT, color 3 marks column outlines; LA_DUT
                        ' marks pile outlines.
                        If ent.GetXDataForApplication("MONGCOC_VALLAVAN") IsNot Nothing Then
                            Dim mongCoc As MongCocInfor
                            mongCoc = MongCocInfor.ReadFrom(mb)
                            If mongCoc IsNot Nothing Then
                                mongCocs.Add(mongCoc)
                            End If
                        ElseIf ent.Layer.Equals(LA_BT) Then
                            If Not ent.ColorIndex = 3 Then
                                daybts.Add(mb)
                            Else
                                dayts.Add(mb)
                            End If
                        ElseIf ent.Layer.Equals(LA_DUT) Then
                            dayMats.Add(mb)
                        End If
                    End If
                End If
            Next
            For Each mongCoc In mongCocs
                ' Pile outlines are assigned to a footing when their bounding-box centre falls
                ' within the footing outline's bounds. A pile can therefore be attached to more
                ' than one footing if their bounds overlap.
                mongCoc.MBCoc = dayMats.Where(Function(x) Mat_Bang_Dam.Coords.Inside(x.Bounds.Value.Center, mongCoc.Curve.Bounds.Value.CoordinatesFull)).ToList
            Next
            ' Footings with Hdm of 1 or less get no solid, piles or columns.
            For Each mcc In mongCocs.Where(Function(x) x.Hdm > 1)
                Dim s3d As Solid3d = Nothing
                ' Do...Loop While False runs once. The Continue For inside it moves to the next
                ' footing, so a footing outline that cannot become a region also skips its piles
                ' and columns.
                Do
                    Dim rg = ToRegion(mcc.Curve)
                    If rg Is Nothing Then Continue For
                    Dim ctr = rg.Centroid()
                    ' Sweep path runs from the outline's centroid straight down by Hdm. NewSolid3d
                    ' places the solid's top face at the path start.
                    Dim lnr As New Line(ctr, ctr.Move(0, 0, -mcc.Hdm))
                    s3d = NewSolid3d(lnr, mcc.Curve.ObjectId, rg, tr, btr, Color)
                    If s3d IsNot Nothing Then
                        rs.Add(s3d)
                        ' Dimensions are scaled by 0.001 for quantity data, e.g. Lx 1200 is
                        ' written as 1.2.
                        SaveQtoXdata3D.WriteQto_MongCoc(s3d, Convert.ToDouble(mcc.Lx) * 0.001, Convert.ToDouble(mcc.Ly) * 0.001, mcc.Hdm * 0.001, mcc.Hcot * 0.001, 0, 0, mcc.So_canh, Convert.ToDouble(mcc.vx) * 0.001, Convert.ToDouble(mcc.vy) * 0.001, 1)
                        ' Each part is shifted down by Hcot. With Hcot 500, Hdm 800 and the
                        ' outline at z 0, the footing spans -500 to -1300, piles -1300 to -3300,
                        ' and the column stub 0 to -500.
                        s3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -mcc.Hcot)))
                    End If
                Loop While False
                Do
                    If Not mcc.MBCoc Is Nothing Then
                        If mcc.MBCoc.Count > 0 Then
                            For Each csc In mcc.MBCoc
                                Dim rg = ToRegion(csc)
                                If rg Is Nothing Then Continue For
                                Dim ctr = rg.Centroid()
                                ' Each pile is a fixed 2000 long, hanging from the footing bottom.
                                Dim lnr As New Line(ctr.Move(0, 0, -mcc.Hdm), ctr.Move(0, 0, -mcc.Hdm - 2000))
                                Dim s3dCoc = NewSolid3d(lnr, mcc.Curve.ObjectId, rg, tr, btr, 8)
                                If s3dCoc Is Nothing Then Continue For
                                rs.Add(s3dCoc)
                                s3dCoc.SetLayer(LA_BT)
                                s3dCoc.AddXdata("MIVELIA.MBD.MongCocInfor.3DSOLID", mcc.Curve.ObjectId, lnr.StartPoint, lnr.EndPoint)
                                s3dCoc.ColorIndex = 8
                                s3dCoc.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -mcc.Hcot)))
                            Next
                        End If
                    End If
                Loop While False
                ' Column outlines are taken when their bounding box lies inside the footing
                ' outline's bounding box.
                For Each bt In dayts.Where(Function(x) x.Bounds.Value.Inside(mcc.Curve.Bounds.Value))
                    Dim rg = ToRegion(bt)
                    If rg Is Nothing Then Continue For
                    Dim ctr = rg.Centroid()
                    ' Path starts Hcot above the outline and ends at it. After the later shift
                    ' down by Hcot, the stub fills the gap between the outline's plane and the
                    ' footing top.
                    Dim lnr As New Line(ctr.Move(0, 0, CDbl(mcc.Hcot)), ctr)
                    Dim s3dm = NewSolid3d(lnr, Nothing, rg, tr, btr, Color)
                    If s3dm Is Nothing Then Continue For
                    rs.Add(s3dm)
                    s3dm.SetLayer(LA_BT)
                    s3dm.AddXdata("MIVELIA.MBD.MongCocInfor.3DSOLID", ObjectId.Null, lnr.StartPoint, lnr.EndPoint)
                    s3dm.ColorIndex = Color
                    s3dm.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -mcc.Hcot)))
                Next
            Next
            Dim mmLech = 0.0
            If Not Maths.Eq(mmLech, 0, 0.1) Then
                For Each idt In btr
                    If Not idt.Handle.Value > FromLast.Handle.Value Then Continue For
                    Dim ent = TryCast(tr.GetObject(idt, OpenMode.ForWrite, False, True), Entity)
                    If ent.IsNN AndAlso ent.Bounds.HasValue Then
                        ent.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, mmLech)))
                    End If
                Next
            End If
            tr.Commit()
        End Using
        Return rs
    End Function
    Private Function NewSolid3d(ln As Line, mb As ObjectId, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
        If rg Is Nothing Then Return Nothing
        Try
            ' Region is moved so its centroid sits on the path start before sweeping.
            rg.TransformBy(Matrix3d.Displacement(rg.Centroid.GetVectorTo(ln.StartPoint)))
            Dim s3d As New Solid3d
            s3d.CreateSweptSolid(rg, ln, New SweepOptions())
            ' Swept solid is centred on the path midpoint first, a rough placement before the
            ' exact top-face alignment below.
            s3d.TransformBy(Matrix3d.Displacement(s3d.MassProperties.Centroid.GetVectorTo(ln.MidPoint)))
            If s3d IsNot Nothing Then
                With s3d
                    .SetLayer(LA_BT)
                    .AddXdata("MIVELIA.MBD.MongCocInfor.3DSOLID", mb, ln.StartPoint, ln.EndPoint)
                    .ColorIndex = color
                    .ToDatabase(tr, btr)
                    ' Solid's faces are exploded to regions and sorted by descending centroid Z,
                    ' so the first one is the top face. The solid is then moved so that face's
                    ' centroid lands on the path start.
                    Dim regs = Curves.Explode(s3d).OfType(Of Region).OrderBy(Function(x) -x.Centroid3d.Z).ToList
                    With regs.FirstOrDefault
                        Dim mc = .Centroid3d
                        s3d.TransformBy(Matrix3d.Displacement(mc.GetVectorTo(ln.StartPoint)))
                    End With
                End With
            End If
            Return s3d
        Catch ex As System.Exception
            Mat_Bang_Dam.EDs.Princ("NewSolid3d: ee=" & ex.ToString, "")
            ' On failure the profile region (color 3) and path line (color 5) are added to the
            ' current space, leaving the failed inputs in the drawing. The function returns
            ' Nothing.
            Mat_Bang_Dam.DatabaseExtentstions.ToDatabase(rg, tr, btr, 3)
            Mat_Bang_Dam.DatabaseExtentstions.ToDatabase(ln, tr, btr, 5)
        End Try
        Return Nothing
    End Function
    Public Function ToRegion(mb As Curve) As Region
        Try
            ' A region is built from the curve's exploded pieces. When several regions result, the
            ' one with the largest area is returned. Any exception yields Nothing.
            Dim rg = Region.CreateFromCurves(Curves.Explode(mb))
            If rg IsNot Nothing Then
                Return rg.OfType(Of Region).OrderBy(Function(x) -x.Area).FirstOrDefault
            End If
        Catch ex As System.Exception
        End Try
        Return Nothing
    End Function
End Module
