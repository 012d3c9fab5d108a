Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock

    ''' <summary>
    ''' VRS1_SXCAD (nút "Vẽ giáo sàn" của palette GIÁO RINGLOCK): lưới giáo Ringlock trong từng pline bo sàn,
    ''' bước giáo theo cbBuocGiao, cách biên KhoangCachBien của vùng, XData thông số sàn Ringlock.
    ''' </summary>
    <CommandMethod("VRS1_SXCAD")>
    Public Sub VeGiaoSan_Ring()
        Dim mdoc As Document = Application.DocumentManager.MdiActiveDocument
        SetupDrawingScale()
        Dim ed As Editor = mdoc.Editor
        Try
            Dim uiText As String = "1200x900x600"
            Dim daySan As Double = 150, kcXgPhu As Double = 350, loaiXg As Integer = 0
            Dim bien As Double = 400.0
            Dim xData As String = "1;3300;150;18;100;50;350;0;250;1;0;1;0;0;0;0;0"
            Dim pal = MyCommands._GiaoRinglockWPF
            If pal IsNot Nothing Then
                If Not String.IsNullOrEmpty(pal.cbBuocGiao.Text) Then uiText = pal.cbBuocGiao.Text
                daySan = ToDouble(pal.daysan_giao_Ringlock.Text, daySan)
                kcXgPhu = ToDouble(pal.tbKCXGPhuSan.Text, kcXgPhu)
                loaiXg = pal.cbXaGoLoaiChinhSan.SelectedIndex
            End If
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                bien = MyCommands._CaiDatGiaoWPF.Zone.KhoangCachBien
                xData = MyCommands._CaiDatGiaoWPF.Zone.BuildXDataString(daySan, kcXgPhu, loaiXg)
            End If

            Dim psr = ed.GetSelection(New PromptSelectionOptions() With {
                .MessageForAdding = vbLf & ">> Vẽ GIÁO SÀN RINGLOCK: Quét chọn Pline bo sàn:"},
                New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "LWPOLYLINE")}))
            If psr.Status <> PromptStatus.OK Then Return

            Dim wpf As New Active_main()
            If Not wpf.Kiem_Tra_Ban_Quyen99 Then
                Application.ShowModalDialog(wpf)
                Return
            End If
            DrawRinglockSlabGrid(psr.Value.GetObjectIds(), uiText, bien, xData)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage($"{vbLf}[ERROR VRS1]: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Với mỗi pline sàn: các bước theo X và Y (GetGridStepsRinglock trên bề rộng trừ hai biên) căn giữa khung bao,
    ''' chân ChongRingMB tại các nút nằm trong sàn, giằng ngang RingGN giữa hai nút kề nhau trong sàn;
    ''' sàn, chân và giằng mang XData thông số sàn Ringlock.
    ''' </summary>
    Public Sub DrawRinglockSlabGrid(slabIds As IEnumerable(Of ObjectId), uiText As String, bien As Double, xData As String)
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        EnsureRinglockBlocks()
        ScaffoldHelper.EnsureLayer("VRS_GRID", 7)
        Dim gn = {"RingGN1200MB", "RingGN900MB", "RingGN600MB"}
        Dim ratios = gn.Select(Function(n) GetBlockInsRatio(db, n)).ToArray()
        Dim app = ZoneData.SanRinglockXDataRegAppName
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim hasPost = bt.Has("ChongRingMB")
            ' The post layer is made when the first post is drawn.
            Dim postLayer As String = Nothing
            For Each id In slabIds
                Dim slab = TryCast(tr.GetObject(id, OpenMode.ForWrite), Polyline)
                If slab Is Nothing OrElse Not slab.Bounds.HasValue Then Continue For
                ZoneData.AttachParamXData(slab, tr, db, app, xData)
                Dim ext = slab.Bounds.Value
                Dim axes = Function(lo As Double, hi As Double) As List(Of Double)
                               Dim steps = GetGridStepsRinglock(uiText, hi - lo - 2 * bien)
                               Dim v = lo + (hi - lo - steps.Sum()) / 2.0
                               Dim lst As New List(Of Double) From {v}
                               For Each s In steps
                                   v += s : lst.Add(v)
                               Next
                               Return lst
                           End Function
                Dim xs = axes(ext.MinPoint.X, ext.MaxPoint.X), ys = axes(ext.MinPoint.Y, ext.MaxPoint.Y)
                Dim inPoly(xs.Count - 1, ys.Count - 1) As Boolean
                For i = 0 To xs.Count - 1
                    For j = 0 To ys.Count - 1
                        inPoly(i, j) = ScaffoldHelper.IsPointInPolygon(New Point3d(xs(i), ys(j), 0), slab)
                    Next
                Next
                Dim inside = Function(i As Integer, j As Integer) i < xs.Count AndAlso j < ys.Count AndAlso inPoly(i, j)
                For i = 0 To xs.Count - 1
                    For j = 0 To ys.Count - 1
                        If Not inside(i, j) Then Continue For
                        If hasPost Then
                            Dim br As New BlockReference(New Point3d(xs(i), ys(j), 0), bt("ChongRingMB"))
                            If postLayer Is Nothing Then postLayer = ScaffoldHelper.EnsureLayer("VK_GIAO_NUT", 1)
                            br.Layer = postLayer
                            btr.AppendEntity(br)
                            tr.AddNewlyCreatedDBObject(br, True)
                            ZoneData.AttachParamXData(br, tr, db, app, xData)
                        End If
                        If inside(i + 1, j) Then InsertRingBarBlock(db, btr, tr, xs(i + 1) - xs(i), xs(i), ys(j), 0, gn(0), gn(1), gn(2), ratios(0), ratios(1), ratios(2), app, xData)
                        If inside(i, j + 1) Then InsertRingBarBlock(db, btr, tr, ys(j + 1) - ys(j), xs(i), ys(j), Math.PI / 2, gn(0), gn(1), gn(2), ratios(0), ratios(1), ratios(2), app, xData)
                    Next
                Next
            Next
            tr.Commit()
        End Using
    End Sub
End Module
End Namespace
