' A WPF control that gathers column cross-section inputs, previews the section on a canvas and
' drives AutoCAD drawing and labelling. Each drawing handler builds a fresh CotMatCat from the
' text fields and tick boxes. Square or round output is then chosen from cCotVuong. The _isLoaded
' flag, set only at the end of the Loaded handler, keeps the guarded text and selection handlers
' from redrawing while the combo boxes are still being filled. The GCH_SXCAD command reads three
' picked points and the bar under the first pick, then places a label built from that bar's xdata.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Imports vallavan.Shop_Thep_Dam


Public Class CotMatCatWPF
    ''' <summary>
    ''' Option lists for the combo boxes; the SelectedIndex values in the Loaded handler are
    ''' positions in these lists, not the values themselves.
    ''' </summary>
    Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public SLTheps As New List(Of String) From {"2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
    Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}
    Public LoaiDai As New List(Of String) From {"Đai vuông", "Đai móc"}
    ''' <summary>
    ''' False until the Loaded handler has filled every control; the guarded handlers exit early
    ''' while it is False.
    ''' </summary>
    Dim _isLoaded As Boolean = False

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Add items to the combo box
        SoLuongCK.ItemsSource = SLCKs

        SoLuongCK.SelectedIndex = 0
        cob_LoaiDai.SelectedIndex = 0

        SLCx.ItemsSource = SLTheps
        ' Index 2 of SLTheps is "4", so both sides start with 4 bars.
        SLCx.SelectedIndex = 2
        SLCy.ItemsSource = SLTheps
        SLCy.SelectedIndex = 2
        DK.ItemsSource = DKTheps
        ' Index 6 of DKTheps is "18"; DKBS below starts at index 5 ("16"), DKDai at index 2 ("10")
        ' and ADai at index 2 of ATheps ("200").
        DK.SelectedIndex = 6
        DKBS.ItemsSource = DKTheps
        DKBS.SelectedIndex = 5


        DKDai.ItemsSource = DKTheps
        DKDai.SelectedIndex = 2
        cob_LoaiDai.ItemsSource = LoaiDai
        cob_LoaiDai.SelectedIndex = 0 ' dai vuong
        ADai.ItemsSource = ATheps
        ADai.SelectedIndex = 2
        ' Runs before _isLoaded is set, so any text or selection change this call makes reaches
        ' only guarded handlers that exit without drawing.
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {TenCK, SoLuongCK, cCotVuong, cCotTron, H, Cx, Cy, NorlazoVeThep, SLCx, SLCy, DK, cDKBS, DKBS, DKDai, cob_LoaiDai, cachvedaiBS, ADai, ThepThang, motdauneo, haidauneo, MocThep, Lnoi, Tylebanve}, "SXCAD.MBD", Me.GetType().Name)
        _isLoaded = True
        ' A single explicit preview once every control holds its starting value.
        Draw_MatCatCot_Canvas()
    End Sub

    ''' <summary>
    ''' The text and selection handlers below only refresh the canvas preview and never touch the
    ''' drawing.
    ''' </summary>
    Private Sub Cx_TextChanged(sender As Object, e As RoutedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub Cy_TextChanged(sender As Object, e As RoutedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub SLCx_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub SLCx_TextChanged(sender As Object, e As RoutedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub SLCy_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub SLCy_TextChanged(sender As Object, e As RoutedEventArgs)
        If _isLoaded = False Then Exit Sub
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub VeThongKe_OnClick(sender As Object, e As RoutedEventArgs)
        ' The second argument to Maths.CDouble is the per-field fallback passed in, for example
        ' 3900 for H and 400 for Cx.
        Dim matcatcot As New CotMatCat
        matcatcot.TenCK = TenCK.Text
        matcatcot.SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1)
        matcatcot.H = Maths.CDouble(H.Text, 3900)
        matcatcot.Cx = Maths.CDouble(Cx.Text, 400)
        matcatcot.Cy = Maths.CDouble(Cy.Text, 300)
        matcatcot.NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25)
        matcatcot.SLCx = Maths.CDouble(SLCx.Text, 4)
        matcatcot.SLCy = Maths.CDouble(SLCy.Text, 3)
        matcatcot.DK = Maths.CDouble(DK.Text, 20)
        matcatcot.DKBS = Maths.CDouble(DKBS.Text, 18)
        matcatcot.DKDai = Maths.CDouble(DKDai.Text, 10)
        matcatcot.ADai = Maths.CDouble(ADai.Text, 150)
        matcatcot.MocThep = Maths.CDouble(MocThep.Text, 40)
        matcatcot.Lnoi = Maths.CDouble(Lnoi.Text, 30)
        matcatcot.Tylebanve = Maths.CDouble(Tylebanve.Text, 30)
        ' Flags are only ever set to True, so an unticked box leaves the new object's default.
        If (cCotVuong.IsChecked = True) Then
            matcatcot.cCotVuong = True
        End If
        If (cCotTron.IsChecked = True) Then
            matcatcot.cCotTron = True
        End If
        If (cDKBS.IsChecked = True) Then
            matcatcot.cDKBS = True
        End If
        If (ThepThang.IsChecked = True) Then
            matcatcot.ThepThang = True
        End If
        If (motdauneo.IsChecked = True) Then
            matcatcot.motdauneo = True
        End If
        If (haidauneo.IsChecked = True) Then
            matcatcot.haidauneo = True
        End If
        If (cachvedaiBS.IsChecked = True) Then
            matcatcot.cachvedaiBS = True
        End If

        ' A square column goes to VeCotMatCat.bwn; every other state, including neither box
        ' ticked, goes to the round routine.
        If (cCotVuong.IsChecked = True) Then
            VeCotMatCat.bwn(matcatcot)
        Else
            VeCotMatCat.VeCotMatCatTron(matcatcot)
        End If

    End Sub
    ''' <summary>
    ''' Runs the tally command through the command line; the trailing space acts as Enter and the
    ''' "_." prefix selects the global, undefined-safe command name.
    ''' </summary>
    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim docMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc = docMgr.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.XTK_SXCAD ", False, False, False)
    End Sub

    ''' <summary>
    ''' Same field mapping as VeThongKe_OnClick, but it draws into MyCanvas instead of the drawing;
    ''' only AutoCAD runtime exceptions are caught here, and any other exception type propagates to
    ''' the caller.
    ''' </summary>
    Sub Draw_MatCatCot_Canvas()
        Try
            Dim matcatcot As New CotMatCat
            matcatcot.TenCK = TenCK.Text
            matcatcot.SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1)
            matcatcot.H = Maths.CDouble(H.Text, 3900)
            matcatcot.Cx = Maths.CDouble(Cx.Text, 400)
            matcatcot.Cy = Maths.CDouble(Cy.Text, 300)
            matcatcot.NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25)
            matcatcot.SLCx = Maths.CDouble(SLCx.Text, 4)
            matcatcot.SLCy = Maths.CDouble(SLCy.Text, 3)
            matcatcot.DK = Maths.CDouble(DK.Text, 20)
            matcatcot.DKBS = Maths.CDouble(DKBS.Text, 18)
            matcatcot.DKDai = Maths.CDouble(DKDai.Text, 10)
            matcatcot.ADai = Maths.CDouble(ADai.Text, 150)
            matcatcot.MocThep = Maths.CDouble(MocThep.Text, 40)
            matcatcot.Lnoi = Maths.CDouble(Lnoi.Text, 30)
            matcatcot.Tylebanve = Maths.CDouble(Tylebanve.Text, 30)
            If (cCotVuong.IsChecked = True) Then
                matcatcot.cCotVuong = True
            End If
            If (cCotTron.IsChecked = True) Then
                matcatcot.cCotTron = True
            End If
            If (cDKBS.IsChecked = True) Then
                matcatcot.cDKBS = True
            End If
            If (ThepThang.IsChecked = True) Then
                matcatcot.ThepThang = True
            End If
            If (motdauneo.IsChecked = True) Then
                matcatcot.motdauneo = True
            End If
            If (haidauneo.IsChecked = True) Then
                matcatcot.haidauneo = True
            End If
            If (cachvedaiBS.IsChecked = True) Then
                matcatcot.cachvedaiBS = True
            End If

            If (cCotVuong.IsChecked = True) Then
                ' The square section routine is used when cCotVuong is ticked; otherwise the round
                ' canvas routine is used.
                CotMatCat_canvas.DrawMatCatCot_Canvas(matcatcot, MyCanvas)
            Else
                CotMatCat_canvas.DrawMatCatCot_Tron_Canvas(matcatcot, MyCanvas)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the text handlers, this handler does not check _isLoaded.
    ''' </summary>
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Draw_MatCatCot_Canvas()
    End Sub

    Private Sub CheckBox3_Checked(sender As Object, e As RoutedEventArgs)
        Draw_MatCatCot_Canvas()
    End Sub
    ''' <summary>
    ''' Redraws first, then shows the Cy inputs and labels only for a square column; Hidden keeps
    ''' their layout space, so the form does not shift.
    ''' </summary>
    Private Sub LoaiCot_Checked(sender As Object, e As RoutedEventArgs)
        Draw_MatCatCot_Canvas()
        If cCotVuong.IsChecked = True Then
            Cy.Visibility = Visibility.Visible
            Cy1.Visibility = Visibility.Visible
            SLCy.Visibility = Visibility.Visible
            SLCy1.Visibility = Visibility.Visible
        Else
            Cy.Visibility = Visibility.Hidden
            Cy1.Visibility = Visibility.Hidden
            SLCy.Visibility = Visibility.Hidden
            SLCy1.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Only this path copies cob_LoaiDai.SelectedIndex into LoaiDaiBS: 0 for "Đai vuông" and 1 for
    ''' "Đai móc".
    ''' </summary>
    Private Sub VeDaiBoSung_OnClick(sender As Object, e As RoutedEventArgs)
        Dim matcatcot As New CotMatCat
        matcatcot.TenCK = TenCK.Text
        matcatcot.SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1)
        matcatcot.H = Maths.CDouble(H.Text, 3900)
        matcatcot.Cx = Maths.CDouble(Cx.Text, 400)
        matcatcot.Cy = Maths.CDouble(Cy.Text, 300)
        matcatcot.NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25)
        matcatcot.SLCx = Maths.CDouble(SLCx.Text, 4)
        matcatcot.SLCy = Maths.CDouble(SLCy.Text, 3)
        matcatcot.DK = Maths.CDouble(DK.Text, 20)
        matcatcot.DKBS = Maths.CDouble(DKBS.Text, 18)
        matcatcot.LoaiDaiBS = cob_LoaiDai.SelectedIndex
        matcatcot.DKDai = Maths.CDouble(DKDai.Text, 10)
        matcatcot.ADai = Maths.CDouble(ADai.Text, 150)
        matcatcot.MocThep = Maths.CDouble(MocThep.Text, 40)
        matcatcot.Lnoi = Maths.CDouble(Lnoi.Text, 30)
        matcatcot.Tylebanve = Maths.CDouble(Tylebanve.Text, 30)
        If (cCotVuong.IsChecked = True) Then
            matcatcot.cCotVuong = True
        End If
        If (cCotTron.IsChecked = True) Then
            matcatcot.cCotTron = True
        End If
        If (cDKBS.IsChecked = True) Then
            matcatcot.cDKBS = True
        End If
        If (ThepThang.IsChecked = True) Then
            matcatcot.ThepThang = True
        End If
        If (motdauneo.IsChecked = True) Then
            matcatcot.motdauneo = True
        End If
        If (haidauneo.IsChecked = True) Then
            matcatcot.haidauneo = True
        End If
        If (cachvedaiBS.IsChecked = True) Then
            matcatcot.cachvedaiBS = True
        End If
        VeCotMatCat.ChenThepDai(matcatcot)

    End Sub

    Function cao_chu_form_VeCotMC() As Double
        ' Reads the scale from the shared instance kept in MyCommands rather than from Me, because
        ' AutoCAD creates its own object to run an instance command method; falls back to 20 when
        ' that instance is Nothing.
        Dim caoChu = If(VbLanguageExts.IsNN(Shop_Thep_Dam.MyCommands._CotMatCatWPF), Maths.CDouble(Shop_Thep_Dam.MyCommands._CotMatCatWPF.Tylebanve.Text, 20), 20)
        ' Floors the text height at 1, so an input of "0" yields 1.
        Return Math.Max(1.0, caoChu)
    End Function

    Private Sub GhiChuThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim docMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc = docMgr.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.GCH_SXCAD ", False, False, False)
    End Sub

    <CommandMethod("GCH_SXCAD")>
    Public Sub Lay_ThongTinThep_GhiChu()
        ' The value passed to KyhieuThep_Xdata as goc is 2.5 times the text height, for example 30
        ' gives 75.
        Dim do_cao_ky_tu = cao_chu_form_VeCotMC()
        Dim goc = do_cao_ky_tu * 2.5


        ' The document is locked for the whole pick-and-write sequence because the entity is
        ' opened for write inside it.
        Using EDs.DOC().LockDocument()
            Dim id As ObjectId = ObjectId.Null
            Dim origin As List(Of Point3d) = LayThongTinThep(id)
            ' Stops when a later pick was cancelled (Nothing), when the first pick was cancelled
            ' (fewer than 3 points), or when nothing lay under the first pick.
            If origin Is Nothing OrElse origin.Count < 3 OrElse id.IsNull Then
                Return
            End If


            ' Both values are the zero of the WCS origin and are passed on as offsets.
            Dim x_origin As Double = Point3d.Origin.X
            Dim y_origin As Double = Point3d.Origin.Y
            Dim p0 As Point3d = origin(0)
            Dim p1 As Point3d = origin(1)
            Dim p2 As Point3d = origin(2)

            Using tr = Curs.Start(Nothing)

                ' Opened for write even on a locked layer, but not if erased.
                Dim ent As Entity = CType(tr.GetObject(id, OpenMode.ForWrite, False, True), Entity)
                If VbLanguageExts.IsNN(ent) Then
                    ' Only bars carrying "MIVELIA.VHH.TTH" xdata get a label. Anything else is
                    ' committed unchanged.
                    Dim _XdataKyhieu = DirectCast(ent, DBObject).GetXDataForApplication("MIVELIA.VHH.TTH")
                    If VbLanguageExts.IsNN(_XdataKyhieu) Then
                        Dim TThep = (SteelInfor.ReadFrom(ent))
                        Dim n As Integer = 1
                        Dim XdataSLXY = DirectCast(ent, DBObject).GetXDataForApplication("sxCAD.SLXY")
                        If VbLanguageExts.IsNN(XdataSLXY) Then
                            ' The first two values of the sxCAD.SLXY xdata are read as bar counts
                            ' along X and Y.
                            Dim slxang = CInt(Mat_Bang_Dam.Xdatas.Nth(ent, 1, "sxCAD.SLXY"))
                            Dim slyang = CInt(Mat_Bang_Dam.Xdatas.Nth(ent, 2, "sxCAD.SLXY"))
                            ' The X count wins when it is at least 4, otherwise the Y count is
                            ' used; for example, 2 and 5 give 5, while 4 and 5 give 4.
                            n = If(slxang >= 4, slxang, slyang)
                        End If
                        ' The label text is the count (n when above 1, else SL1) followed by
                        ' "%%c", the AutoCAD diameter code, and the diameter, for example
                        ' "4%%c20".
                        cls_ChenThep.KyhieuThep_Xdata(p0.X, p0.Y, p1.X, p1.Y, p2.X, p2.Y,
                                     (If(n > 1, CStr(n), TThep.SL1) & "%%c" & TThep.DK), TThep.SH, goc, x_origin, y_origin, id)
                    End If



                End If
                ' Committed even when no label was added, so the transaction ends normally.
                tr.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Prompts for three points and returns them in WCS with Z set to 0, writing the first entity
    ''' found at P1 into id. A cancelled first pick gives an empty list; a cancelled second or third
    ''' pick gives Nothing.
    ''' </summary>
    Public Shared Function LayThongTinThep(ByRef id As ObjectId) As List(Of Point3d)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim pts As New List(Of Point3d)()
        Dim cs As Matrix3d = ed.CurrentUserCoordinateSystem
        ' Nhập điểm P1, P2 (Dọc)
        Dim optP1 As New PromptPointOptions("Chọn điểm thứ nhất (Pick vào thanh thép): ")
        Dim resP1 As PromptPointResult = ed.GetPoint(optP1)
        If resP1.Status = PromptStatus.OK Then
            ' Picked points come back in UCS, and TransformBy converts them to WCS.
            Dim pt1 As Point3d = resP1.Value.TransformBy(cs)
            pts.Add(New Point3d(pt1.X, pt1.Y, 0))

            Dim p1 As Point3d = resP1.Value
            Dim tolerance = 0.01
            ' A 0.02-unit crossing window around the raw pick finds the bar under it; if several
            ' objects cross it, the first one returned is used.
            Dim res = ed.SelectCrossingWindow(New Point3d(p1.X - tolerance, p1.Y - tolerance, 0), New Point3d(p1.X + tolerance, p1.Y + tolerance, 0))
            If res.Status = PromptStatus.OK AndAlso res.Value.Count > 0 Then
                id = res.Value(0).ObjectId
            End If

            Dim optP2 As New PromptPointOptions("Chọn điểm thứ hai: ")
            ' Draws a rubber band from the previous point while picking.
            optP2.UseBasePoint = True
            optP2.BasePoint = resP1.Value
            Dim resP2 As PromptPointResult = ed.GetPoint(optP2)
            If resP2.Status <> PromptStatus.OK Then
                Return Nothing  ' Thoát khi chọn điểm P2 thất bại
            End If
            Dim pt2 As Point3d = resP2.Value.TransformBy(cs)
            pts.Add(New Point3d(pt2.X, pt2.Y, 0))

            Dim optP3 As New PromptPointOptions("Chọn điểm thứ ba: ")
            optP3.UseBasePoint = True
            optP3.BasePoint = resP2.Value
            Dim resP3 As PromptPointResult = ed.GetPoint(optP3)
            If resP3.Status <> PromptStatus.OK Then
                Return Nothing  ' Thoát khi chọn điểm P3 thất bại
            End If
            Dim pt3 As Point3d = resP3.Value.TransformBy(cs)
            Dim x As Double = pt3.X ' pt3 là điểm đuợc chọn
            Dim y As Double = pt3.Y
            ' When P3 shares neither X nor Y exactly with P2, its Y is replaced by P2's, making
            ' the last leg horizontal; for example, P2 (100,50) and P3 (180,70) give (180,50).
            If pt3.X = pt2.X OrElse pt3.Y = pt2.Y Then
            Else
                y = pt2.Y
            End If
            Dim ptj As Point3d = New Point3d(x, y, 0)

            pts.Add(ptj)
        End If
        Return pts
    End Function
End Class
