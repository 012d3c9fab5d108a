' Cuts joined reinforcing bars longer than the stock length CutSteelJig.MaxSteel into overlapping
' pieces, redraws them, and gives every piece a shape number. CatLienTuc drives the work: it
' selects bars carrying steel XData, joins them, groups identical bars, and erases the originals
' with their notes. It then passes each group to CatThanhThepLienTuc and writes the pieces back
' with notes. Pieces of equal shape share one number through SHMapLienTuc, which CatLienTuc clears
' at the start of each run. Each joint is marked with a coupler symbol when no overlap is set, or
' with a dimension showing the lap length.
Imports System.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic.VbLanguageExts

Namespace Shop_Thep_Dam
Module CutSteelLienTucMdl

    Public LienTucMode As Boolean = False

    ' ── Đánh số hiệu: các thanh cùng hình dạng (đường kính, chiều dài, block, L1-L7)
    '    dùng CÙNG 1 số hiệu (SH).
    Private ReadOnly SHMapLienTuc As New Dictionary(Of String, String)

    ''' <summary>
    ''' Must run before numbering starts, so numbers from an earlier run are not reused.
    ''' </summary>
    Public Sub ResetSHLienTuc()
        SHMapLienTuc.Clear()
    End Sub

    ''' <summary>
    ''' Builds the shape key from diameter, length rounded to whole units, block and L1-L7, joined
    ''' with "|". Two bars of 11699.6 and 11700.2 both round to 11700 and so share a key and a
    ''' number.
    ''' </summary>
    Public Function KeyHinhDang(steel As SteelInfor, polyline As Polyline) As String
        Return String.Join("|", steel.DK, Math.Round(polyline.Length, 0), steel.Block,
                           steel.L1, steel.L2, steel.L3, steel.L4, steel.L5, steel.L6, steel.L7)
    End Function

    ''' <summary>
    ''' Returns the number already given to this shape, or hands out name1 and advances the caller's
    ''' name1 by one, so the next new shape gets the following number.
    ''' </summary>
    Public Function LaySHLienTuc(steel As SteelInfor, polyline As Polyline, ByRef name1 As String) As String
        Dim key As String = KeyHinhDang(steel, polyline)
        If SHMapLienTuc.ContainsKey(key) Then Return SHMapLienTuc(key)
        Dim sh As String = name1
        SHMapLienTuc(key) = sh
        name1 = Maths.Increase(name1, 1)
        Return sh
    End Function
    ''' <summary>
    ''' Draws a circle in colour 1 with a radius of the note text height (at least 1), plus the text
    ''' "Coupler" at that height, centred 1.7 radii above the point.
    ''' </summary>
    Public Sub VeMoiNoiCoupler(pt As Point3d, dk As Double, tr As Transaction, btr As BlockTableRecord)
        Dim rad As Double = Math.Max(1.0, cao_chu_ghi_chu_thep())
        Dim circ As New Circle(pt, Vector3d.ZAxis, rad)
        circ.SetLayer(LA_TEXT)
        circ.ColorIndex = 1
        circ.ToDatabase(tr, btr)

        Dim dbt As New DBText With {.TextString = "Coupler", .Height = rad}
        dbt.Justify = AttachmentPoint.MiddleCenter
        dbt.AlignmentPoint = pt.Move(0, 1.7 * rad, 0)
        dbt.SetLayer(LA_TEXT)
        dbt.ColorIndex = 1
        dbt.ToDatabase(tr, btr)
    End Sub
    ''' <summary>
    ''' Returns one list of pieces per input bar, in input order, where dias(i) describes
    ''' cungdang(i). Pieces listed in sts are only those shorter than MaxSteel minus the overlap.
    ''' </summary>
    Public Function CatThanhThepLienTuc(cungdang As List(Of Polyline), dias As List(Of SteelItem), Optional inc As Integer = 30,
                                        Optional sts As List(Of SteelSegment) = Nothing) As List(Of List(Of Polyline))
        ' The lap length is inc bar diameters, taken from the first item; for example 30 × 20 =
        ' 600.
        Dim overlap As Integer = inc * dias.FirstOrDefault.DK
        Dim snew As New List(Of List(Of Polyline))
        For Each pl As Polyline In cungdang
            Dim st = dias(cungdang.IndexOf(pl))
            Dim newpls As New List(Of Polyline)
            Dim plx As Polyline = pl
            ' Each pass cuts a piece of MaxSteel from the start, then restarts the remainder one
            ' overlap before the cut. With MaxSteel 11700, overlap 600 and a bar of 25000, the
            ' pieces are 0-11700, 11100-22800 and 22200-25000.
            While plx.Length > CutSteelJig.MaxSteel
                Dim d As Double = CutSteelJig.MaxSteel
                Dim plc = plx.GetSubcurve(0, d, 0.1)
                If plc Is Nothing Then Exit While
                newpls.Add(plc)
                If sts.IsNN AndAlso plc.Length < CutSteelJig.MaxSteel - overlap Then sts.Add(New SteelSegment With {.SteelItem = st.Clone, .Curve = plc})
                ' If the overlap reaches the stock length, the remainder could never get shorter,
                ' so cutting stops here.
                If d - overlap > 1 Then
                    plx = plx.GetSubcurve(d - overlap, plx.Length, 0.1)
                    If plx Is Nothing Then Exit While
                Else
                    plx = Nothing
                    Exit While
                End If
            End While

            If plx IsNot Nothing AndAlso plx.Length > 0 Then
                newpls.Add(plx)
                If sts.IsNN AndAlso plx.Length < CutSteelJig.MaxSteel - overlap Then sts.Add(New SteelSegment With {.SteelItem = st.Clone, .Curve = plx})
            End If

            ' Even-numbered pieces are moved 50 up in Y so that overlapping neighbours don't lie
            ' on top of each other.
            For i = 0 To newpls.Count - 1
                If i Mod 2 = 0 Then
                    newpls(i).TransformBy(Matrix3d.Displacement(New Vector3d(0, 50, 0)))
                End If
            Next
            snew.Add(newpls)
        Next
        Return snew
    End Function
    Friend Sub CatLienTuc()
        ResetSHLienTuc()
        Khoi_Tao_sxcad()
        Dim htext As Double = cao_chu_ghi_chu_thep()
        Khoi_Tao_Dim_Style_Htext(CInt(htext))
        Dim style As String = mdl_setup_sxcad.SYS_DIMSTYLE_SXC & htext
        ' The order matters. Zero or unset first becomes 11.7, and then any value up to 12 is read
        ' as metres. For example, 11.7 becomes 11700.
        If CutSteelJig.MaxSteel < 1 Then CutSteelJig.MaxSteel = 11.7
        If CutSteelJig.MaxSteel <= 12 Then CutSteelJig.MaxSteel = CutSteelJig.MaxSteel * 1000
        Dim db As Database = Curs.Database
        Dim ed As Editor = Curs.Editor

        InitContents()
        AddLayer(db, LA_DEF, False, 8, "CONTINUOUS", False)
        ' The bar layers come from the second entry of each layer profile, plus the layer lists
        ' typed into either open shop window.
        Dim layers = Defs.LayerProfiles.Values.Select(Function(x) x(1)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList
        If MyCommands._ShopThepWPF.IsNN Then layers.AddRange(Mat_Bang_Dam.ListExtensions.ConvertToList(Of String)(MyCommands._ShopThepWPF.LayerSteel.Text))
        If MyCommands._ShopGiangWPF.IsNN Then layers.AddRange(Mat_Bang_Dam.ListExtensions.ConvertToList(Of String)(MyCommands._ShopGiangWPF.LayerSteel.Text))
        layers = layers.Where(Function(x) Not String.IsNullOrEmpty(x)).Distinct.ToList
        Dim ftypes = New List(Of TypedValue) From {New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE,ARC")}
        ' Without any layer names, lines, polylines and arcs on every layer are selected.
        If layers.Count > 0 Then ftypes.Add(New TypedValue(DxfCode.LayerName, String.Join(",", layers)))
        Dim ss = ed.GetSelection(New SelectionFilter(ftypes.ToArray))
        If ss.Status <> PromptStatus.OK Then Exit Sub
        ' Collects circles, texts and dimensions on the note layers that carry the note XData, so
        ' XoaGhiChu can erase the notes of removed bars.
        Dim collecanglines As List(Of ObjectId) = EDs.SelectAll(Curs.Editor, New Object() {0, "Circle,TEXT,DIM*", 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE"})
        Using tr = Curs.Start(Nothing)
            Dim btr = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim stsc As New List(Of Curve)
            For Each cur As ObjectId In ss.Value.GetObjectIds
                Dim ent = DirectCast(tr.GetObject(cur, OpenMode.ForWrite, False, True), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                Dim curv = TryCast(ent, Curve)
                ' Only curves carrying the steel XData count as bars; the first one later serves
                ' as the property template for the new pieces.
                If curv.IsNN AndAlso curv.GetXDataForApplication("MIVELIA.VHH.TTH").IsNN Then stsc.Add(curv)
            Next
            Dim sss = stsc.FirstOrDefault
            If sss Is Nothing Then MsgBox("sxCAD: Không tìm thấy thanh thép có thông tin (XData). Vui lòng chọn thép đã gán thông tin!", MsgBoxStyle.Information, Defs.Caption) : Exit Sub

            Dim newsts As List(Of SteelSegment) = New List(Of SteelSegment)
            Dim newplcsp As New List(Of PR_Tool.PointProfile)
            For Each ste In stsc
                Dim si As SteelInfor = SteelInfor.ReadFrom(ste)
                If String.IsNullOrEmpty(si.DK) Then Continue For
                ' The midpoint and half a diameter of tolerance let each joined bar be traced back
                ' to the steel data it came from.
                newplcsp.Add(New PR_Tool.PointProfile With {.Position = ste.MidPoint,
                             .SteelInfor = si, .Tolerance = 0.5 * si.DK.ToDouble(0)})
                ' Bars already shorter than the stock length, with 10 to spare, are passed as
                ' existing segments into the cutting step.
                If ste.Length < CutSteelJig.MaxSteel - 10 Then newsts.Add(New SteelSegment With {.SteelItem = si.ToSteelItem, .Curve = ste, .ObjectId = ste.ObjectId})
            Next

            Dim newcur = stsc.ExplodeToPolylines
            Dim newplc = newcur.JoinAll(3)
            ' Only joined bars longer than MaxSteel, with 0.1 to spare, are cut. If there are
            ' none, the run commits and ends with a message.
            Dim slst = newplc.Where(Function(x) x.Length > CutSteelJig.MaxSteel + 0.1).ToList
            If slst.Count = 0 Then MsgBox("sxCAD: Không tìm thấy thép cần cắt (Các thanh thép có chiều dài > " & CutSteelJig.MaxSteel & ").", MsgBoxStyle.Information, Defs.Caption) : tr.Commit() : Exit Sub
            For Each pl In slst
                ' Each bar is turned to run left to right, so cutting starts at its left end.
                If pl.StartPoint.X > pl.EndPoint.X Then pl.ReverseCurve
            Next
            Dim cungdang As List(Of List(Of Polyline)) = CatThanhthep.GomthepGiongnhau(slst)

            For Each cd As List(Of Polyline) In cungdang
                For Each sc In stsc
                    If sc.IsErased Then Continue For
                    ' A source curve whose midpoint lies within 1 of any bar in the group is part
                    ' of that bar, so it and its notes are replaced by the cut pieces.
                    If cd.Any(Function(x) AnalyzerSteels.MinDist(sc.MidPoint, x, False) < 1) Then
                        sc.Erase(True)
                        XoaGhiChu(sc.ObjectId, tr, btr, collecanglines)
                    End If
                Next
                Dim diam = New List(Of SteelItem)
                For Each pl In cd
                    Dim sp As PR_Tool.PointProfile = newplcsp.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, pl, False) < x.Tolerance)
                    ' A bar with no matching data still gets a placeholder of diameter 1 and
                    ' number "???", so diam stays aligned with cd by index.
                    If sp Is Nothing Then sp = New PR_Tool.PointProfile With {.SteelInfor = New SteelInfor With {.SL1 = "1", .SH = "???", .DK = "1"}}
                    diam.Add(sp.SteelInfor.ToSteelItem)
                Next
                Dim plf As List(Of List(Of Polyline)) = CatThanhThepLienTuc(cd, diam, CInt(CutSteelJig.OverLapSteel), newsts)
                For Each sls In plf
                    ' plf has the same order as cd, so the index of the piece list finds its
                    ' source bar.
                    Dim sp As PR_Tool.PointProfile = newplcsp.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, cd(plf.IndexOf(sls)), False) < x.Tolerance)
                    Dim sh As String = If(sp Is Nothing OrElse sp.SteelInfor Is Nothing, "", sp.SteelInfor.SH)
                    ' New shapes are numbered starting one after the source bar's number.
                    Dim shnew As String = sh.IncrementAlphaNumericString
                    For Each pl In sls
                        pl.SetPropertiesFrom(sss)
                        pl.SetLayer("LA.TC")
                        pl.ToDatabase(tr, btr)
                        If sp.IsNN Then
                            AnalyzerLayers.FindMatchSteel(sp.SteelInfor, pl)
                            Dim keyHD As String = KeyHinhDang(sp.SteelInfor, pl)
                            ' The SteelInfor object is shared by every piece of this bar. A piece
                            ' whose key was already seen takes the stored number. Otherwise it
                            ' takes shnew, and the counter moves on.
                            If SHMapLienTuc.ContainsKey(keyHD) Then
                                sp.SteelInfor.SH = SHMapLienTuc(keyHD)
                            Else
                                sp.SteelInfor.SH = shnew
                                SHMapLienTuc(keyHD) = shnew
                                shnew = shnew.IncrementAlphaNumericString
                            End If
                            sp.SteelInfor.SaveTo(pl)
                            TaoGhiChu_Shop_Dam(sp.SteelInfor, pl, tr, btr, Nothing, True)
                            ' The piece's rounded length is kept in DAI on the shared data after
                            ' its note is written.
                            sp.SteelInfor.DAI = CStr(Math.Round(pl.Length))
                        End If

                        If sls.IndexOf(pl) < sls.Count - 1 Then
                            ' Every piece except the last marks its joint at its right-hand end,
                            ' the end with the larger X.
                            Dim ep As Point3d = If(pl.StartPoint.X > pl.EndPoint.X, pl.StartPoint, pl.EndPoint)
                            If CutSteelJig.OverLapSteel <= 0.001 Then
                                VeMoiNoiCoupler(ep, If(diam.Any, diam.FirstOrDefault.DK, 20), tr, btr)
                            Else
                                ' The horizontal dimension spans OverLapSteel bar diameters to the
                                ' left of the joint, at 100 above it; for example 30 × 20 = 600.
                                Dim dim1 As New RotatedDimension(0,
                                    ep.Move((0 - If(diam.Any, diam.FirstOrDefault.DK, 50)) * CutSteelJig.OverLapSteel, 0, 0),
                                    ep, ep.Move(0, 100, 0), "", Tbls.Search(db, style, Tbls.TBType.DimStyle))
                                Dim h = Math.Max(1, cao_chu_ghi_chu_thep())
                                If h > 0.001 Then
                                    dim1.Dimtxt = h
                                    ' Dividing by the dimension scale keeps the shown text at the
                                    ' note height h.
                                    If dim1.Dimscale > 0.001 Then dim1.Dimtxt = h / dim1.Dimscale
                                End If
                                dim1.SetLayer("LA.DIM")
                                dim1.ToDatabase(tr, btr)
                            End If
                        End If
                    Next
                Next
            Next
            EDs.Princ("Cắt / Nối thép liên tục hoàn tất: " & slst.Count & " thanh.", "")
            ' The cut pieces, notes, joint marks and erasures take effect only with this commit.
            tr.Commit()
        End Using
    End Sub

End Module
End Namespace
