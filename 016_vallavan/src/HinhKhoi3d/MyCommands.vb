' Builds 3D solids from selected line-type curves that describe blocks such as boxes, prisms,
' cylinders and foundations. Two commands share one routine and differ only in whether the new
' solids are then moved by story. Each curve is read into a Khoi3d. The sketch from DrawCurve is
' placed over the source curve and extruded, and foundation types also get a lofted taper and a
' neck, joined by union. All solids are written to the current space in one transaction, then
' lowered together by the highest Z they reached.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports RtError = Autodesk.AutoCAD.Runtime.ErrorStatus
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic.VbLanguageExts
Imports vallavan.Tao_Thep.GeometryExtensions
Imports vallavan.Tao_Thep.EDs
Imports vallavan.Tao_Thep.Coords
Imports vallavan.Tao_Thep
Imports sxcad.DatabaseExtensions
Imports vallavan.Mat_Bang_Dam.MBDve3D
Namespace HinhKhoi3d
Public Class MyCommands
    
    ''' <summary>
    ''' Vek only builds the solids, while VekMove below also hands them to MoveByStories afterwards.
    ''' </summary>
    <CommandMethod("Vek")>
    Public Shared Sub VeKhoi_Vek_Cmd()
        VeKhoi(False)
    End Sub
    <CommandMethod("VekMove")>
    Public Shared Sub VeKhoi_Vek_VaMove_Cmd()
        VeKhoi(True)
    End Sub
    ''' <summary>
    ''' Builds one solid per accepted Khoi3d inside a single transaction, and move selects whether
    ''' the story move runs after commit.
    ''' </summary>
    Public Shared Sub VeKhoi(Optional ByVal move As Boolean = False)
        Dim storys As List(Of Story) = vallavan.mdl_ve_pic.Lay_Danh_sach_Tang(True, True)

        ' Stops only when a list came back and is empty, so a Nothing result does not stop the
        ' command.
        If storys.IsNN AndAlso storys.Count = 0 Then
            ED.WriteMessage(vbLf + "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.")
            Exit Sub
        End If
        ' The selection is filtered to entity types matching *LINE, and an empty selection ends
        ' the command without a message.
        Dim aIdLines As List(Of ObjectId) = Tao_Thep.EDs.Select(ED, 0, "*LINE")
        If aIdLines.Count = 0 Then Exit Sub
        Dim rb As ResultBuffer = Nothing
        ' Centre of the selection's overall extents, later passed to MoveByStories as the base
        ' point.
        Dim ptBase = aIdLines.GetExtents.MiddleCenter
        Dim idStory As ObjectId = StoryManages.FindStoryBlock(Database, ptBase, rb)
        ' Records the last entity in the drawing before any solid is added, so it can be handed to
        ' MoveByStories after commit.
        Dim idMin = Autodesk.AutoCAD.Internal.Utils.EntLast()
        Using ts = Start(Nothing)
            Dim ms As BlockTableRecord = ts.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite)
            Dim aListAllPoint As List(Of Khoi3d) = New List(Of Khoi3d)
            For Each idLine As ObjectId In aIdLines
                Dim cv As Curve = ts.GetObject(idLine, OpenMode.ForRead)
                If cv Is Nothing Then Continue For
                Dim kh As Khoi3d = Khoi3d.ReadFrom(cv, Nothing, True, True)
                ' Curves whose Volumn and VanKhuon are both 1 or less are dropped before any
                ' geometry is built.
                If kh.Volumn > 1 OrElse kh.VanKhuon > 1 Then
                    aListAllPoint.Add(kh)
                End If
            Next

            Dim extents As Extents3d = New Extents3d()
            Dim aSolids As List(Of Solid3d) = New List(Of Solid3d)
            For Each kn As Khoi3d In aListAllPoint
                If kn.LoaiKhoi = Khoi3dType.KhongXacDinh Then Continue For
                ' The first curve is used as the profile, and for HinhMongDon the last curve is
                ' used as the neck outline.
                Dim aPoints As List(Of Curve) = kn.DrawCurve()
                Dim H As Double = kn.H
                Dim pline As Polyline = aPoints.FirstOrDefault()
                Dim pre = pline.Bounds.Value.MiddleCenter
                ' Default placement moves the sketch so its bounds centre lands on the source
                ' curve's bounds centre.
                Dim mat As Matrix3d = Matrix3d.Displacement(pre.GetVectorTo(kn.Curve.Bounds.Value.MiddleCenter))
                If kn.LoaiMatCat = MBMDMC.MB Then
                    Dim cds_khoi = Coordinates1(kn.Curve)
                    Dim cds_sketch = Coordinates1(pline)
                    ' Trailing vertices within 1 unit of the first are closing duplicates, so they
                    ' are stripped before the vertex counts are compared.
                    While cds_khoi.Last.Dist2d(cds_khoi(0)) < 1
                        cds_khoi.RemoveAt(cds_khoi.Count - 1)
                    End While
                    While cds_sketch.Last.Dist2d(cds_sketch(0)) < 1
                        cds_sketch.RemoveAt(cds_sketch.Count - 1)
                    End While
                    ' Needs equal counts above four. Each frame has its origin at vertex 0, X
                    ' along the first edge, and Y equal to that edge turned +90 degrees about Z,
                    ' so the sketch also takes on the source's rotation.
                    If cds_khoi.Count = cds_sketch.Count AndAlso cds_sketch.Count > 4 Then
                        mat = Matrix3d.AlignCoordinateSystem(cds_sketch(0), cds_sketch(0).GetVectorTo(cds_sketch(1)).GetNormal(),
                                                             cds_sketch(0).GetVectorTo(cds_sketch(1)).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal(), Vector3d.ZAxis,
                                                             cds_khoi(0), cds_khoi(0).GetVectorTo(cds_khoi(1)).GetNormal(),
                                                             cds_khoi(0).GetVectorTo(cds_khoi(1)).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal(), Vector3d.ZAxis)
                        ' If the aligned sketch centre falls outside the source bounds, the
                        ' source's Y axis is turned -90 degrees instead, which gives a mirrored
                        ' fit.
                        If Not pline.MiddleCenterE.TransformBy(mat).Inside(kn.Curve.Bounds.Value) Then
                            mat = Matrix3d.AlignCoordinateSystem(cds_sketch(0), cds_sketch(0).GetVectorTo(cds_sketch(1)).GetNormal(),
                                                             cds_sketch(0).GetVectorTo(cds_sketch(1)).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal(), Vector3d.ZAxis,
                                                             cds_khoi(0), cds_khoi(0).GetVectorTo(cds_khoi(1)).GetNormal(),
                                                             cds_khoi(0).GetVectorTo(cds_khoi(1)).RotateBy(-Math.PI / 2, Vector3d.ZAxis).GetNormal(), Vector3d.ZAxis)
                        End If

                    End If
                End If

                pline.TransformBy(mat)
                ' For foundations, the bounding rectangle of the placed sketch becomes the base
                ' slab, which is extruded only to H1.
                If kn.LoaiKhoi = Khoi3dType.HinhMong OrElse kn.LoaiKhoi = Khoi3dType.HinhMongDon Then
                    pline = FromExtents(pline.Bounds.Value.MinPoint, pline.Bounds.Value.MaxPoint)
                End If
                If kn.LoaiKhoi = Khoi3dType.HinhMong OrElse kn.LoaiKhoi = Khoi3dType.HinhMongDon Then H = kn.H1
                pline.Closed = True
                pline.Normal = Vector3d.ZAxis
                Dim soild As Solid3d = New Solid3d()
                ' Sweeping along a vertical line of length H from the profile centre extrudes the
                ' profile straight up by H.
                Using sweepPath As New Line(pline.MiddleCenterE, pline.MiddleCenterE + H * Vector3d.ZAxis)
                    soild.CreateSweptSolid(pline, sweepPath, New SweepOptions())
                End Using
                Dim aPoints2d As Polyline = Nothing
                If kn.LoaiKhoi = Khoi3dType.HinhMong OrElse kn.LoaiKhoi = Khoi3dType.HinhMongDon Then
                    Dim bg = aPoints.FirstOrDefault
                    Dim aP As Point3dCollection = Coordinates1(bg)
                    ' With more than 12 vertices, vertices 5, 6, 9 and 12 of the placed sketch
                    ' outline the top of the taper; with fewer, no taper is built.
                    If aP.Count > 12 Then
                        aPoints2d = FromVertexs(New Point3d() {aP(5), aP(6), aP(9), aP(12)})
                        aPoints2d.Closed = True
                    End If
                End If
                If kn.LoaiKhoi = Khoi3dType.HinhMongDon Then
                    Dim bg_HangRao As Polyline = aPoints.LastOrDefault()
                    bg_HangRao.TransformBy(mat)
                    Dim w As Double = bg_HangRao.Bounds.Value.MaxPoint.X - bg_HangRao.Bounds.Value.MinPoint.X
                    Dim hh As Double = bg_HangRao.Bounds.Value.MaxPoint.Y - bg_HangRao.Bounds.Value.MinPoint.Y
                    ' The neck is built only when its bounding rectangle is wider and taller than
                    ' 1 unit and H3 is positive.
                    If w > 1 AndAlso hh > 1 AndAlso kn.H3 > 0 Then
                        Dim soid As Solid3d = New Solid3d()
                        Dim plinev = FromExtents(bg_HangRao.Bounds.Value.MinPoint, bg_HangRao.Bounds.Value.MaxPoint)
                        plinev.Closed = True
                        plinev.Normal = Vector3d.ZAxis
                        Using neckPath As New Line(plinev.MiddleCenterE, plinev.MiddleCenterE + kn.H3 * Vector3d.ZAxis)
                            soid.CreateSweptSolid(plinev, neckPath, New SweepOptions())
                        End Using
                        ' Centres the neck H1 + H2 + H3/2 above its outline, so with H1 = 300, H2
                        ' = 200 and H3 = 500 it spans 500 to 1000, on top of the taper.
                        soid.TransformBy(Matrix3d.Displacement(soid.MiddleCenter3d.GetVectorTo(plinev.MiddleCenterE + (kn.H1 + kn.H2 + 0.5 * kn.H3) * Vector3d.ZAxis)))
                        soild.BooleanOperation(BooleanOperationType.BoolUnite, soid)
                        soid.Dispose()
                        plinev.Dispose()
                    End If

                End If

                If aPoints2d.IsNN Then
                    ' The taper is lofted between the base rectangle and the top quad, which is
                    ' raised by H2.
                    Dim aPoint3d As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, Coordinates1(pline), True)
                    Dim aPoint3d1 As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, Coordinates1(aPoints2d), True)
                    aPoint3d1.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, kn.H2)))
                    Dim sound As Solid3d = New Solid3d()
                    Using loftPath As New Line(aPoint3d.MiddleCenter3d, aPoint3d1.MiddleCenter3d)
                        sound.CreateLoftedSolid(New Entity() {aPoint3d, aPoint3d1}, New Entity() {}, loftPath, New LoftOptions())
                    End Using
                    aPoint3d.Dispose()
                    aPoint3d1.Dispose()
                    ' Puts the loft's bottom centre at the base centre plus H1, so the taper spans
                    ' H1 to H1 + H2 above the slab.
                    sound.TransformBy(Matrix3d.Displacement(Coords.Move(sound.MiddleCenter3d, 0, 0, -0.5 * kn.H2).GetVectorTo(pline.MiddleCenterE + kn.H1 * Vector3d.ZAxis)))
                    soild.BooleanOperation(BooleanOperationType.BoolUnite, sound)
                    sound.Dispose()
                    ' The top quad outline is also kept in the drawing as its own entity.
                    aPoints2d.ToDatabase(ts, ms)
                End If
                If kn.LoaiKhoi = Khoi3dType.KhongXacDinh Then soild.ColorIndex = 253
                If kn.LoaiKhoi = Khoi3dType.HinhHopChuNhat Then soild.ColorIndex = 44
                ' Uses the colour chosen in Tao3DWPF when that instance and its Mau3D_MD exist,
                ' and otherwise uses 93.
                If kn.LoaiKhoi = Khoi3dType.HinhMongDon Then soild.ColorIndex = If(Tao3DWPF.Instance?.Mau3D_MD?.ColorIndex, 93)
                If kn.LoaiKhoi = Khoi3dType.HinhMong Then soild.ColorIndex = 31
                If kn.LoaiKhoi = Khoi3dType.Hinh5Canh Then soild.ColorIndex = 65
                If kn.LoaiKhoi = Khoi3dType.Hinh6Canh Then soild.ColorIndex = 143
                If kn.LoaiKhoi = Khoi3dType.HinhTruTron Then soild.ColorIndex = 163
                AddXdata(soild, "MIVELIA.MBD.MongDonInfor.3DSOLID", "")
                soild.CleanBody()
                soild.ToDatabase(ts, ms)
                ' Extents are gathered before the box lowering below, so the final shift sees the
                ' unlowered tops.
                extents.AddExtents(soild.Bounds.Value)

                ' Boxes are lowered by their own height, so their top ends where their base was.
                If kn.LoaiKhoi = Khoi3dType.HinhHopChuNhat Then soild.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -kn.H)))
                aSolids.Add(soild)
            Next

            ' Every solid is lowered by the greatest Z stored in extents, which keeps their
            ' heights relative to each other.
            For Each hm As Solid3d In aSolids
                hm.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -extents.MaxPoint.Z)))
            Next
            ts.Commit()
        End Using
        ' Runs after commit, so the story move acts on solids already in the database, using the
        ' story list, ptBase and idMin.
        If move Then MoveByStories(ED, storys, ptBase, idMin, True, True, False, Nothing)
    End Sub

End Class
End Namespace
