' Provides the WPF palette for laying out beams on a plan drawing in AutoCAD. Text boxes hold beam
' sizes and offsets. Button handlers either pass that data to helper modules or work directly in
' the drawing: they trace closed boundaries and tag them with xdata, and they place rotated
' dimensions that carry beam data along picked lines or along axis lines beside them. CurrentSteel
' and SelectedSet are shared by the save and sync handlers, and CurrentSteel is only created once
' the control has loaded. The view buttons share one static counter that steps through four
' isometric views.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic.VbLanguageExts
Imports vallavan.MIVELIA_Clone

Namespace Mat_Bang_Dam
Public Class TaoDamWPF
    Inherits UserControl
    ''' <summary>
    ''' Starts as a fresh instance in UserControl_Loaded, is replaced by ReadSteel, and is changed
    ''' in place by WriteSteel.
    ''' </summary>
    Property CurrentSteel As BeamInfor
    ''' <summary>
    ''' bSaveSteel_Click and Sync do nothing while this list is empty; this class only reads it.
    ''' </summary>
    Public SelectedSet As New List(Of ObjectId)
    Sub New()
        InitializeComponent()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        ' Offers counts from 1 to 20 and selects 1 by default.
        SoluongCK.ItemsSource = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20}
        SoluongCK.SelectedItem = 1
        CurrentSteel = New BeamInfor()
        Dim uielements = New List(Of UIElement) From {TenCK, SoluongCK, tbLopNorlazoVe, tbTienTo, tbChieuCao, BHx, BHy, tbTienToKhac, tbKTKhac, Dx}
        ' Passes the listed controls to AssignSaveAndGetSettings with the key "SXCAD.MBD" and this
        ' type's name; controls left out of the list are not passed.
        PaletteUtils.AssignSaveAndGetSettings(uielements, "SXCAD.MBD", Me.GetType().Name)
    End Sub
    Public Sub ReadSteel(steel As BeamInfor)
        tbTienToKhac.Text = steel.Name
        ' Shows the size as B then H joined by "x", so B=300 and H=600 give "300x600". WriteSteel
        ' parses this same format back.
        tbKTKhac.Text = steel.B.ToString() + "x" + steel.H.ToString()
        Dx.Text = steel.Dx
        CurrentSteel = steel
    End Sub

    ''' <summary>
    ''' Changes the given instance in place and returns nothing. Callers see the new values through
    ''' their own reference.
    ''' </summary>
    Sub WriteSteel(ByVal steel As BeamInfor)
        steel.Name = tbTienToKhac.Text
        steel.BHx = BHx.Text
        steel.BHy = BHy.Text

        ' Parses tbKTKhac first, then BHx, then BHy, and uses the first one that yields numbers.
        ' The first number becomes B and the last becomes H, so a single value "300" sets both to
        ' 300, and an empty result sets both to 0.
        Dim Pts = tbKTKhac.Text.SplitToDouble
        If Pts.Count = 0 Then Pts = BHx.Text.SplitToDouble
        If Pts.Count = 0 Then Pts = BHy.Text.SplitToDouble
        steel.B = Pts.FirstOrDefault
        steel.H = Pts.LastOrDefault

    End Sub

    Private Sub bSaveSteel_Click(sender As Object, e As RoutedEventArgs)
        ' Without a selection the write is skipped, so CurrentSteel keeps its old values.
        If SelectedSet.Count = 0 Then Exit Sub
        WriteSteel(CurrentSteel)
    End Sub


    Private Sub bApplyBeam_Click(sender As Object, e As RoutedEventArgs)
        Dim steel = BeamInfor.ReadColumn(tbTienTo.Text, BHx.Text, BHy.Text, Dx.Text)
        Call DrawOffsets.VeMatbangDam(steel)
    End Sub

    Private Sub bChenLoThung_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor

            Dim promptOptions = New PromptPointOptions(vbLf & "Xác định vị trí lỗ thủng: ")
            promptOptions.AllowNone = True
            Dim selectedpoint = ed.GetPoint(promptOptions)

            Dim curve As Curve = Nothing
            ' Repeats until the point prompt returns anything other than OK; because AllowNone is
            ' set, pressing Enter ends the loop without an error.
            While selectedpoint.Status = PromptStatus.OK
                Dim Pt = selectedpoint.Value
                Dim collection = ed.TraceBoundary(Pt, False)
                If collection.Count > 0 Then
                    curve = CType(collection(0), Curve)
                    If collection.Count > 0 AndAlso curve IsNot Nothing Then

                        Dim colls = curve.Coordinates
                        Dim ext = curve.Bounds.Value
                        ' Takes the boundary vertex nearest the lower-left corner of the extents,
                        ' then removes it so that the vertex chosen near the upper-right corner is
                        ' a different one.
                        Dim lc1 = ext.MinPoint.Near(colls)
                        colls.Remove(lc1)
                        Dim lc2 = ext.MaxPoint.Near(colls)

                        Dim vt11 = lc1.MidPointTo(lc2, 0.5)
                        ' Moves the midpoint by a quarter of the span, left in X and up in Y. For
                        ' example, lc1=(0,0) and lc2=(400,200) give a midpoint of (200,100), moved
                        ' to (100,150), and the polyline is then drawn through those three points.
                        vt11 = vt11.Move(-0.25 * (lc2.X - lc1.X), 0.25 * (lc2.Y - lc1.Y), 0)

                        ' Locks the document because the palette runs outside a command context
                        ' while the drawing is changed.
                        Using doc.LockDocument
                            Dim pl = Curves.FromVertexs(lc1, vt11, lc2)

                            pl.SetLayer(mdl_setup_sxcad.LA_MC)
                            pl.ColorIndex = 256
                            pl.ToDatabase(Nothing, Nothing, -1)


                            curve.SetLayer(mdl_setup_sxcad.LA_BT)
                            curve.Linetype = "ByLayer"
                            ' Tags the traced boundary with the "MIVELIA.MBD.LT" xdata before it
                            ' is written through ToDatabase.
                            curve.AddXdata("MIVELIA.MBD.LT", "MIVELIA.MBD.LT")
                            curve.ToDatabase(Nothing, Nothing, -1)
                        End Using
                    End If
                End If
                ' Each later prompt rubber-bands from the previous pick.
                promptOptions.Message = vbLf & "Xác định vị trí tiếp theo: "
                promptOptions.BasePoint = selectedpoint.Value
                promptOptions.UseBasePoint = True
                selectedpoint = ed.GetPoint(promptOptions)
            End While
        Catch ex As Exception
            Debug.Print("ee=" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sync runs only when Kiem_Tra_Ban_Quyen99 returns True; otherwise the Active_main dialog is
    ''' shown and the handler stops.
    ''' </summary>
    Private Sub bSyncBeam_Click(sender As Object, e As RoutedEventArgs)
        Dim main As New Active_main
        If main.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(main)
            Exit Sub
        End If
        Call Sync()
    End Sub

    Sub Sync()
        Try
            Dim Pts = tbKTKhac.Text.SplitToDouble
            ' Needs a selection and exactly two parsed values above 1, so "300x600" passes while
            ' "300" or "0x600" does nothing.
            If SelectedSet.Count > 0 AndAlso Pts.Where(Function(x) x > 1).Count = 2 Then
                Dim steel As New BeamInfor() With {.Name = tbTienToKhac.Text, .BHx = tbKTKhac.Text, .Dx = Dx.Text}
                steel.B = tbKTKhac.Text.SplitToDouble.FirstOrDefault
                steel.H = tbKTKhac.Text.SplitToDouble.LastOrDefault

                ' CDouble(0) is given 0 as its argument, so a non-numeric tbChieuDaySan presumably
                ' becomes 0 instead of throwing.
                steel.Thick = tbChieuDaySan.Text.CDouble(0)
                MCRSyncs.MCRSync(steel)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim main As New Active_main
        If main.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(main)
            Exit Sub
        End If
        Call TongHopDams.TongHopDam()
    End Sub


    ''' <summary>
    ''' The three alignment buttons share one rule: they act only when tbKTKhac holds exactly two
    ''' values above 1, and they set Dx.Text from the first value before calling Sync.
    ''' </summary>
    Private Sub bTrai_Click(sender As Object, e As RoutedEventArgs)
        Dim Pts = tbKTKhac.Text.SplitToDouble
        If Pts.Where(Function(x) x > 1).Count = 2 Then
            Dx.Text = "0"
            Call Sync()
        End If
    End Sub

    Private Sub bGiua_Click(sender As Object, e As RoutedEventArgs)
        Dim Pts = tbKTKhac.Text.SplitToDouble
        If Pts.Where(Function(x) x > 1).Count = 2 Then
            ' Uses half of the first size rounded, so "300x600" sets "150".
            Dx.Text = Math.Round(0.5 * Pts(0), 1).ToString("0")
            Call Sync()
        End If
    End Sub

    Private Sub bPhai_Click(sender As Object, e As RoutedEventArgs)
        Dim Pts = tbKTKhac.Text.SplitToDouble
        If Pts.Where(Function(x) x > 1).Count = 2 Then
            ' Uses the full first size, so "300x600" sets "300".
            Dx.Text = Math.Round(Pts(0), 1).ToString("0")
            Call Sync()
        End If
    End Sub

    Private Sub ve_truc_mat_bang_Click(sender As Object, e As RoutedEventArgs)
        Dim acDocMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc1 = acDocMgr.MdiActiveDocument
        If doc1 Is Nothing Then Exit Sub
        doc1.SendStringToExecute("_.MBKC_VALLAVAN ", False, False, False)
    End Sub

    Private Sub bChenSanThap_Click(sender As Object, e As RoutedEventArgs)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Dim promptOptions = New PromptPointOptions(vbLf & "Xác định vị trí Sàn thấp: ")
        promptOptions.AllowNone = True
        Dim selectedpoint = ed.GetPoint(promptOptions)
        Try
            While selectedpoint.Status = PromptStatus.OK
                Dim Pt = selectedpoint.Value
                Dim collection = ed.TraceBoundary(Pt, False)
                ' An empty trace exits the whole handler, so any later picks are not prompted for.
                If collection Is Nothing OrElse collection.Count = 0 Then Exit Sub
                Dim curve = TryCast(collection(0), Curve)
                If collection.Count > 0 AndAlso curve IsNot Nothing Then
                    Using doc.LockDocument
                        curve.SetLayer(mdl_setup_sxcad.LA_BT)
                        curve.Linetype = "ByLayer"
                        curve.ColorIndex = 13
                        ' Reads both values through MyCommands.taodamwpf rather than this
                        ' instance. CDbl throws on non-numeric text, and the Catch then ends the
                        ' loop.
                        curve.AddXdata("MIVELIA.MBD.ST", CDbl(MyCommands.taodamwpf.tbCaodoSanThap.Text), CDbl(MyCommands.taodamwpf.tbChieuDaySan.Text))
                        curve.ToDatabase(Nothing, Nothing, -1)
                    End Using
                End If
                promptOptions.Message = vbLf & "Xác định vị trí tiếp theo: "
                promptOptions.BasePoint = selectedpoint.Value
                promptOptions.UseBasePoint = True
                selectedpoint = ed.GetPoint(promptOptions)
            End While
        Catch ex As Exception
            WriteLine(ex.Message, "")
        End Try

    End Sub


    Private Sub bDrawBoundsMBD_Click(sender As Object, e As RoutedEventArgs)
        Call DrawBeamsFromEtabs.Fill_Beams_boundaries()
    End Sub

    Private Sub bAddBeam_Click(sender As Object, e As RoutedEventArgs)
        Call bAddBeam_Click(False)
    End Sub

    Private Sub BAddBeamRectangle_OnClick(sender As Object, e As RoutedEventArgs)
        Call bAddBeam_Click(True)
    End Sub

    ''' <summary>
    ''' Handles both line input and rectangle input. The rectangle mode derives a width and an
    ''' offset from the rectangle, places dimensions once, and then stops. The line mode keeps
    ''' asking for lines until none is given or a line is 10 units or shorter.
    ''' </summary>
    Private Sub bAddBeam_Click(rec As Boolean)
        Try
            Dim hh As Double = 0

            ' A positive tbChieuCao value is raised to at least 10, so 5 becomes 10. The value
            ' sets the dimension text height and the distance tolerance used to match axis lines.
            If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then hh = Math.Max(10, Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0))
            Dim demm = 0

            Dim steel = BeamInfor.ReadColumn(tbTienTo.Text, BHx.Text, BHy.Text, Dx.Text)

            Dim ed = Curs.Editor
            ' Collects every line-type curve on the LA_TRUC layer as clones and passes them
            ' through BreakInSets(0.001); the drawing objects are not changed.
            Dim LinesofTruc = MIVELIA.Clone(Of Curve)(ed.SelectAll(0, "*LINE", 8, mdl_setup_sxcad.LA_TRUC), Nothing).BreakInSets(0.001)
            Dim truc As Curve = If(rec, CType(Mat_Bang_Tuong.InsertColumns.GetRectangle(ed, vbLf & "Specify first corner", vbLf & "Second corner").ToPolyline, Curve), ed.GetLine)
            ' Rejects input that is null, 10 units long or shorter, or smaller than 10 units in
            ' both width and height.
            If truc Is Nothing OrElse truc.Length < 10 OrElse (truc.Width < 10 AndAlso truc.Height < 10) Then Exit Sub

            Dim curve1 As Curve

            If rec Then
                If truc.Area < 1 OrElse truc.Area > 1.0E+20 Then Exit Sub
                Dim mainline = truc.GetMainLine(demm, Nothing)
                curve1 = mainline
                ' GetMainLine reports its measure through demm; a value under 10 aborts the
                ' handler.
                If curve1 Is Nothing OrElse demm < 10 Then Exit Sub
                truc = curve1
                Dim bhxText = BHx.Text
                Dim sizes = bhxText.SplitToDouble()

                If sizes.Count = 2 Then
                    ' Replaces the first size with demm and keeps the second, so demm=220 with
                    ' "200x500" gives "220x500".
                    bhxText = $"{demm.ToString("0")}x{sizes.LastOrDefault.ToString("0")}"
                End If

                Dim bhyText = BHy.Text
                sizes = bhyText.SplitToDouble()
                If sizes.Count = 2 Then
                    bhyText = $"{demm.ToString("0")}x{sizes.LastOrDefault.ToString("0")}"
                End If
                ' The default offset is half of demm, so 220 gives "110". A matching axis line
                ' found below overrides it.
                Dim dx1 = 0.5 * demm
                Dim dxText = dx1.ToString("0.#")
                If LinesofTruc.Count > 0 Then
                    Dim line1 = LinesofTruc.FirstOrDefault(Function(x)
                                                               ' Matches an axis line that is longer than hh,
                                                               ' starts within max(10,hh) of the main line, and has
                                                               ' both ends at nearly equal distances from it,
                                                               ' meaning it runs alongside the main line.
                                                               Return x.Length > hh AndAlso x.StartPoint.MinDist(truc, False) < Math.Max(10, hh) AndAlso x.EndPoint.MinDist(truc, False).Eq(x.StartPoint.MinDist(truc, False), 0.5 * Math.Max(10, hh))
                                                           End Function)
                    If sxBasic.VbLanguageExts.IsNN(line1) Then

                        Dim d = 1.0
                        Dim fa = BeamInforExtensions.GetUpperLeft(truc.StartPoint, truc.EndPoint)
                        Dim fb = Coords.Far(fa, truc.StartPoint, truc.EndPoint)
                        Dim v11 = fa.GetVectorTo(fb).GetNormal
                        Dim v1 = v11.RotateBy(-Math.PI / 2, Vector3d.ZAxis) * 0.5 * demm
                        Dim b1 = fa + v1
                        Dim b2 = fa - v1
                        ' bn and the side points b1 and b2 are not used later in this block.
                        Dim bn = Coords.Near(New Point3d(-10000000000.0, 10000000000.0, 0), fa + v1, fa - v1)
                        ' Of the two points offset half of demm on each side of fa, takes the one
                        ' nearest the far lower-left point and measures its distance to the axis
                        ' line. That distance becomes the offset.
                        Dim dm = Coords.Near(New Point3d(-10000000000.0, -10000000000.0, 0), fa + v1, fa - v1).MinDist(line1, True)
                        dx1 = dm
                        dxText = dx1.ToString("0.#")

                    End If
                End If

                steel = BeamInfor.ReadColumn(tbTienTo.Text, bhxText, bhyText, dxText)

                steel.CLX.Dx = dxText
                steel.CLY.Dx = dxText
            End If
            Do While truc IsNot Nothing AndAlso truc.Length > 10

                Using Curs.Document.LockDocument
                    InitContents()
                    Dim Dims As ObjectId = Search(DOC.Database, "SDIM25", Tbls.TBType.DimStyle)
                    ' The message does not stop execution; the dimensions are still created with
                    ' the style id that Search returned.
                    If Dims = ObjectId.Null Then System.Windows.Forms.MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                    Dim newlines1 = New List(Of Curve)
                    newlines1.Add(truc.Explode.OfType(Of Curve).ToArray)
                    Dim newlines = newlines1
                    If LinesofTruc.Count > 0 Then
                        newlines = LinesofTruc.Where(Function(x) x.Length > hh AndAlso x.StartPoint.MinDist(truc, False) < Math.Max(10, hh) AndAlso
                                                                 x.EndPoint.MinDist(truc, False).Eq(x.StartPoint.MinDist(truc, False), 0.5 * Math.Max(10, hh))).ToList
                        ' When no axis line matches, falls back to the segments of the drawn or
                        ' derived line.
                        If newlines.Count = 0 Then
                            newlines1 = New List(Of Curve)
                            newlines1.Add(truc.Explode.OfType(Of Curve).ToArray)
                            newlines = newlines1
                        End If
                    End If
                    For Each line0 In newlines
                        Dim BS = BeamInforExtensions.GetUpperLeft(line0.StartPoint, line0.EndPoint)
                        Dim BE = BeamInforExtensions.GetLowerRight(line0.StartPoint, line0.EndPoint)
                        Dim huy = BS.GetAngleTo(BE)
                        ' CanvasY is true when the angle lies within 45 degrees of the horizontal
                        ' (below pi/4, above 7pi/4, or between 3pi/4 and 5pi/4). This choice
                        ' decides which text is shown and whether the CLX or the CLY data is
                        ' saved.
                        Dim CanvasY = huy > 5.497787143782138 OrElse huy < 0.7853981633974483 OrElse Maths.Inside(huy, 2.356194490192345, 3.9269908169872414)

                        Dim dimx3 = New RotatedDimension(huy, BS, BE, BS.MidPointTo(BE, 0.5), steel.GetTXT(CanvasY), Dims)
                        dimx3.SetLayer(mdl_setup_sxcad.LA_DIM)
                        If CanvasY Then steel.CLX.SaveTo(dimx3) Else steel.CLY.SaveTo(dimx3)
                        If hh > 0.001 Then
                            dimx3.Dimtxt = hh
                            If dimx3.Dimscale > 0.001 Then
                                ' The text height is divided by Dimscale, so hh=250 with a scale
                                ' of 50 gives 5, and the printed height stays hh in drawing units.
                                dimx3.Dimtxt = hh / dimx3.Dimscale
                            End If
                        End If
                        dimx3.ToDatabase(Nothing, Nothing, -1)

                    Next
                End Using
                If rec Then Exit Do

                truc = ed.GetLine
            Loop
        Catch ex As Exception
            WriteLine(ex.Message, "")
        End Try
    End Sub

    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim prs = ed.SelectImplied
        Dim Oids_old As New List(Of ObjectId)
        Dim Oids As New List(Of ObjectId)
        If prs.Status = PromptStatus.OK Then
            Oids_old = prs.Value.GetObjectIds.ToList
        Else
            ' With no pre-selection, selects 3D solids and lines that have either of the
            ' ColumnInfor xdata names and makes them the implied selection for the view command.
            Oids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If Oids.Any Then Oids.SetImpiled
        End If

        Call RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Resetting the counter makes the next ISOVIEWChange click start from the first entry, SE.
        i = 0

    End Sub


    ''' <summary>
    ''' Being shared, the counter and the view list are common to every instance of this control.
    ''' </summary>
    Private Shared i As Integer = 0
    Private Shared viewIsos As New List(Of String) From {"_-view _SEiso ",
                                                                "_-view _SWiso ",
                                                                "_-view _NEiso ",
                                                                "_-view _NWiso "}

    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        If i > 3 Then i = 0
        ' Interlocked.Increment runs first, so i-1 is the old value and the list is indexed at the
        ' old i. From 3 it shows NW and leaves i at 4, and the next click resets i to 0.
        Call RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub

    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        Call RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        Call MyCommands.MBD_PRCMake3d()
    End Sub

    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        Call MyCommands.MBDDel3dSolid()
    End Sub


    Private Sub Convert_truc_mat_bang_OnClick(sender As Object, e As RoutedEventArgs)
        Call DrawOffsets.ConvertTimTruc(Curs.Editor)
    End Sub

End Class
End Namespace
