' Turns the rows of an axis ListView into DanhSachInfo lists, queries and draws from those lists
' in AutoCAD model space, and keeps the shared foundation and column-stub lists in mdl_MongBangNew
' in step with two list boxes. Foundations live in SYS_LIST_MB and are keyed by TenCK. Stubs live
' in SYS_LIST_CC and are tied to a foundation only by the name pattern TenCK & "_CC" & STT. Each
' foundation also holds a DanhSachCoCot list taken from SYS_LIST_CC with ToList, which gives a new
' list holding the same CoCot objects. Every add, edit or delete changes the shared lists first,
' then calls HienThiDanhSach_MB or HienThiDanhSach_CC to rebuild the matching list box from
' scratch.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module TrucHelper

    Private _MBTimThay As MongBangNew
    Private _CCTimThay As CoCot

#Region "Method 1"
    ''' <summary>
    ''' Reads every ListView row in display order and maps columns 0 to 6 onto STT, L, ToaDo,
    ''' RongCCotX, MepTraiDenTimX, RongCCotY and CaoCCot. Each row must have at least seven
    ''' subitems, or the SubItems index throws; an empty ListView gives an empty list.
    ''' </summary>
    Public Function ChuyenListViewThanhDanhSach(Liv As ListView) As List(Of DanhSachInfo)
        Dim Dstruc As New List(Of DanhSachInfo)()
        Dim idx As Integer = 0
        Dim temp As DanhSachInfo
        Do While (idx <= Liv.Items.Count - 1)
            ' Val reads only the leading numeric part of the cell, so "1200mm" becomes 1200 and
            ' blank or non-numeric text becomes 0 instead of raising an error.
            temp = New DanhSachInfo() With {
                .STT = Val(Liv.Items(idx).SubItems(0).Text),
                .L = Val(Liv.Items(idx).SubItems(1).Text),
                .ToaDo = Val(Liv.Items(idx).SubItems(2).Text),
                .RongCCotX = Val(Liv.Items(idx).SubItems(3).Text),
                .MepTraiDenTimX = Val(Liv.Items(idx).SubItems(4).Text),
                .RongCCotY = Val(Liv.Items(idx).SubItems(5).Text),
                .CaoCCot = Val(Liv.Items(idx).SubItems(6).Text)
                }
            Dstruc.Add(temp)
            idx += 1
        Loop
        Return Dstruc
    End Function


    ' Hàm trả về trục đầu của dãy trục
    Public Function DauTruc(ds As List(Of DanhSachInfo)) As DanhSachInfo
        ' Returns Nothing for a null or empty list, so callers must check the result before
        ' reading its fields.
        If ds Is Nothing OrElse ds.Count = 0 Then Return Nothing
        Return ds(0)
    End Function

    ''' <summary>
    ''' Same guard as DauTruc, but returns the last item by list position, which need not be the
    ''' axis with the largest ToaDo.
    ''' </summary>
    Public Function CuoiTruc(ds As List(Of DanhSachInfo)) As DanhSachInfo
        If ds Is Nothing OrElse ds.Count = 0 Then Return Nothing
        Return ds(ds.Count - 1)
    End Function

    ' Hàm trả về trục có tọa độ lớn nhất của dãy trục
    Public Function MaxToaDo(ds As List(Of DanhSachInfo)) As DanhSachInfo
        If ds Is Nothing OrElse ds.Count = 0 Then Return Nothing

        ' When several axes share the top coordinate, First returns the earliest one; for ToaDo 0,
        ' 5000, 5000 the item at index 1 is returned.
        Dim maxPosition As Double = ds.Max(Function(t) t.ToaDo)
        Return ds.First(Function(t) t.ToaDo = maxPosition)
    End Function

    Public Function TongLphu(ds As List(Of DanhSachInfo)) As Double
        ' Has no null guard, unlike the helpers above; an empty list sums to 0.
        Return ds.Sum(Function(t) t.L)
    End Function

    ''' <summary>
    ''' Draws one support line per axis at pt.Y + 200. Each line reaches a quarter of the span on
    ''' the left (ds(i).L) and a quarter of the span on the right (ds(i+1).L). For ToaDo 0, 3000,
    ''' 7000 with L 0, 3000, 4000 the lines run from 0 to 750, from 2250 to 4000, and from 6000 to
    ''' 7000.
    ''' </summary>
    Public Sub VeTangCuongGoi(ds As List(Of DanhSachInfo))
        For i As Integer = 0 To ds.Count - 1
            Dim DoDaiTangCuong As Double = 0
            Dim DoDaiVT2 As Double = 0

            Dim thisPos As Double = ds(i).ToaDo ' bắt đầu trây trước mép trục
            ' The first axis has nothing to its left, so its line starts exactly on the axis; with
            ' only one axis both ends are equal and the line has zero length.
            If (i = 0) Then
                DoDaiTangCuong = thisPos
                DoDaiVT2 = If(ds.Count > 1, thisPos + 0.25 * ds(1).L, thisPos)
            ElseIf (i = ds.Count - 1) Then
                ' The last axis has no next span, so its line stops on the axis.
                DoDaiTangCuong = thisPos - 0.25 * ds(i).L
                DoDaiVT2 = thisPos
            Else
                DoDaiTangCuong = thisPos - 0.25 * ds(i).L
                DoDaiVT2 = thisPos + 0.25 * ds(i + 1).L
            End If


            ' DoDaiTangCuong and DoDaiVT2 are offsets along the axis row, so both are added to the
            ' drawing origin mdl_ve.pt.
            mdl_ve.AddlineNetDut1(mdl_ve.pt.X() + DoDaiTangCuong, mdl_ve.pt.Y() + 200, mdl_ve.pt.X() + DoDaiVT2, mdl_ve.pt.Y() + 200, LA_TRUC, 30)

        Next

    End Sub

    ''' <summary>
    ''' Draws one span line per pair of neighbouring axes at pt.Y + 500, set in from each axis by an
    ''' eighth of the right-hand span's L. For axes at 3000 and 7000 with L = 4000 the line runs
    ''' from 3500 to 6500.
    ''' </summary>
    Public Sub VeTangCuongNhip(ds As List(Of DanhSachInfo))
        ' With fewer than two axes the upper bound is below zero, so the loop body never runs and
        ' nothing is drawn.
        For i As Integer = 0 To ds.Count - 2
            Dim ds_truoc As DanhSachInfo = ds(i)
            Dim ds_tiep As DanhSachInfo = ds(i + 1)

            Dim tiep_L As Double = ds_tiep.L
            Dim DoDaiVT1 As Double = ds_truoc.ToaDo + 0.125 * tiep_L ' Bắt đầu trây trước mép trục
            Dim DoDaiVT2 As Double = ds_tiep.ToaDo - 0.125 * tiep_L ' Bắt đầu trây trước mép trục

            mdl_ve.AddlineNetDut1(mdl_ve.pt.X() + DoDaiVT1, mdl_ve.pt.Y() + 500, mdl_ve.pt.X() + DoDaiVT2, mdl_ve.pt.Y() + 500, LA_TRUC, 30)
        Next
    End Sub

    Public Sub ChenTrucX(x As Double, y As Double, TenText As String, TextHeight As Double, LayerText As String, x0 As Double, y0 As Double)
        ' The block and its gap are scaled against a text height of 300. For TextHeight 300 the
        ' scale is 1, the gap is 75, and the label sits 375 below the insertion point; for
        ' TextHeight 150 the gap is 37.5 and the label sits 187.5 below it.
        Dim textScale As Double = TextHeight / 300
        Dim doDaiVacH1 As Double = textScale * 75
        Dim posY As Double = y + y0 - TextHeight - doDaiVacH1

        Dim BlockName = "TY2"

        'Chèn block (có scale)
        Dim ins = InsertBlockWithScale(x + x0, y + y0, BlockName, textScale)

        ' InsertBlockWithScale returns Nothing when the drawing has no "TY2" block definition, and
        ' in that case the label is skipped as well.
        If ins Is Nothing Then Exit Sub

        ' The label is placed at the block's X and offset downward by the text height plus the
        ' scaled gap, so label and marker stay in proportion whatever TextHeight is.
        Dim objText = mdl_ve.AddTextMID1(x + x0, posY, TextHeight, TenText, LayerText, 0.7)
    End Sub
    ''' <summary>
    ''' Adds a uniformly scaled reference to an existing block definition into model space of the
    ''' active drawing, inside its own transaction. It returns the new reference, or Nothing when
    ''' blockName is not defined.
    ''' </summary>
    Public Function InsertBlockWithScale(ByVal posX As Double, ByVal posY As Double, ByVal blockName As String, ByVal scaleFactor As Double, Optional ByVal layerName As String = "") As BlockReference
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim blockRef As BlockReference = Nothing
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Returning here leaves the Using block without Commit, so the transaction is disposed
            ' and nothing is added to the drawing.
            If Not bt.Has(blockName) Then Return Nothing
            ' Model space is opened ForWrite because AppendEntity changes it.
            Dim btr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim blockId = bt(blockName)

            blockRef = New BlockReference(New Point3d(posX, posY, 0), blockId)
            blockRef.ScaleFactors = New Scale3d(scaleFactor)

            ' An empty layerName leaves the reference on whatever layer a new entity gets by
            ' default.
            If layerName <> "" Then
                blockRef.Layer = layerName
            End If

            btr.AppendEntity(blockRef)
            ' The new entity must be registered with the transaction before Commit; otherwise it
            ' is not saved as a proper database object.
            tr.AddNewlyCreatedDBObject(blockRef, True)
            tr.Commit()
        End Using

        Return blockRef
    End Function


#End Region
#Region "-------------"
    ' ======================= CLASS MỚI (dùng chung) =======================
    <Serializable>
    Public Class MongBangNew
        ''' <summary>
        ''' TenCK is the foundation's key: Them_MB and Sua_MB reject duplicates, the list box shows
        ''' it, and stub names are built from it.
        ''' </summary>
        Public TenCK As String

        Public SL As Double
        Public MepTrai As Double
        Public MepPhai As Double
        Public LoaiMCD As Double
        Public DamBangMep As Double
        Public B As Double
        Public B1 As Double
        Public H1 As Double
        Public H2 As Double
        Public HD As Double
        Public BD As Double
        Public CDCC As Double
        Public CDTN As Double
        Public CDM As Double
        Public Xcc As Double
        Public X1cc As Double
        Public Ycc As Double
        Public HCC As Double
        Public Fi1 As Double
        Public a1 As Double
        Public Fi2 As Double
        Public a2 As Double
        Public sl3 As Double
        Public Fi3 As Double
        Public sl4 As Double
        Public Fi4 As Double
        Public sl5 As Double
        Public Fi5 As Double
        Public sl6 As Double
        Public Fi6 As Double
        Public sl7 As Double
        Public Fi7 As Double
        Public Fi8 As Double
        Public a8 As Double
        Public FiDai As Double
        Public aDai As Double
        Public Nhom5 As Double
        Public Nhom6 As Double
        Public Nhom78 As Double
        Public DaiKep As Double
        Public TietKiem3 As Double
        Public TietKiem4 As Double
        Public TietKiem5 As Double
        Public TietKiem6 As Double
        Public LoaiMCN As Double
        Public Loai_DamLatNguoc As Double
        Public BoSungGoi As Double
        Public BoSungNhip As Double
        Public Moc_thep_de As Double
        Public Kieu_bo_tri_dai As Double
        Public NoiSoLeCC As Double

        ''' <summary>
        ''' The constructor stores the list it is given, not a copy, so clearing it later also
        ''' empties the caller's list.
        ''' </summary>
        Public DanhSachTruc As List(Of DanhSachInfo) ' Danh sách trục móng
        ''' <summary>
        ''' Only replaced wholesale, with a ToList snapshot of SYS_LIST_CC, so the CoCot objects in
        ''' it are the same ones as in SYS_LIST_CC.
        ''' </summary>
        Public DanhSachCoCot As List(Of CoCot)       ' Danh sách cổ cột

        ' Constructor mới có đầy đủ tham số
        Public Sub New(TenCK_ As String, SL_ As Double, MepTrai_ As Double, MepPhai_ As Double, LoaiMCD_ As Double, DamBangMep_ As Double, B_ As Double, B1_ As Double, H1_ As Double, H2_ As Double, HD_ As Double, BD_ As Double, CDCC_ As Double, CDTN_ As Double, CDM_ As Double, Xcc_ As Double, X1cc_ As Double, Ycc_ As Double, HCC_ As Double, Fi1_ As Double, a1_ As Double, Fi2_ As Double, a2_ As Double, sl3_ As Double, Fi3_ As Double, sl4_ As Double, Fi4_ As Double, sl5_ As Double, Fi5_ As Double, sl6_ As Double, Fi6_ As Double, sl7_ As Double, Fi7_ As Double, Fi8_ As Double, a8_ As Double, FiDai_ As Double, aDai_ As Double, Nhom5_ As Double, Nhom6_ As Double, Nhom78_ As Double, DaiKep_ As Double, TietKiem3_ As Double, TietKiem4_ As Double, TietKiem5_ As Double, TietKiem6_ As Double, LoaiMCN_ As Double, Loai_DamLatNguoc_ As Double, BoSungGoi_ As Double, BoSungNhip_ As Double, Moc_thep_de_ As Double, Kieu_bo_tri_dai_ As Double, NoiSoLeCC_ As Double, Optional dsTruc As List(Of DanhSachInfo) = Nothing)
            TenCK = TenCK_
            SL = SL_
            MepTrai = MepTrai_
            MepPhai = MepPhai_
            LoaiMCD = LoaiMCD_
            DamBangMep = DamBangMep_
            B = B_
            B1 = B1_
            H1 = H1_
            H2 = H2_
            HD = HD_
            BD = BD_
            CDCC = CDCC_
            CDTN = CDTN_
            CDM = CDM_
            Xcc = Xcc_
            X1cc = X1cc_
            Ycc = Ycc_
            HCC = HCC_
            Fi1 = Fi1_
            a1 = a1_
            Fi2 = Fi2_
            a2 = a2_
            sl3 = sl3_
            Fi3 = Fi3_
            sl4 = sl4_
            Fi4 = Fi4_
            sl5 = sl5_
            Fi5 = Fi5_
            sl6 = sl6_
            Fi6 = Fi6_
            sl7 = sl7_
            Fi7 = Fi7_
            Fi8 = Fi8_
            a8 = a8_
            FiDai = FiDai_
            aDai = aDai_
            Nhom5 = Nhom5_
            Nhom6 = Nhom6_
            Nhom78 = Nhom78_
            DaiKep = DaiKep_
            TietKiem3 = TietKiem3_
            TietKiem4 = TietKiem4_
            TietKiem5 = TietKiem5_
            TietKiem6 = TietKiem6_
            LoaiMCN = LoaiMCN_
            Loai_DamLatNguoc = Loai_DamLatNguoc_
            BoSungGoi = BoSungGoi_
            BoSungNhip = BoSungNhip_
            Moc_thep_de = Moc_thep_de_
            Kieu_bo_tri_dai = Kieu_bo_tri_dai_
            NoiSoLeCC = NoiSoLeCC_

            ' A null axis list becomes an empty one, so DanhSachTruc.Clear and Add elsewhere can
            ' run without a null check.
            DanhSachTruc = If(dsTruc, New List(Of DanhSachInfo))
            ' Every new foundation starts with no stubs; Them_MB fills this list after the stubs
            ' are created.
            DanhSachCoCot = New List(Of CoCot)()
        End Sub
    End Class

    ' ======================= CLASS MỚI: CoCot =======================
    <Serializable>
    Public Class CoCot
        ''' <summary>
        ''' Stubs generated from axes are named foundation name &amp; "_CC" &amp; STT, for example
        ''' "M1_CC3"; Sua_MB and Them_MB find a foundation's stubs only by this prefix.
        ''' </summary>
        Public Ten_CC As String
        Public Ten_MB As String ' the strip footing the stub was added to
        Public SL_CC As Double
        Public Xcc As Double
        Public Ycc As Double
        Public Hcc As Double
        Public SL_fa1 As Double
        Public DK_fa1 As Double
        Public SL_fa2 As Double
        Public SL_fa3 As Double
        Public DK_dai As Double
        Public A_dai As Double

        ''' <summary>
        ''' Ten_MB is not set here; Them_CC fills it from the selected foundation after the stub is
        ''' added.
        ''' </summary>
        Public Sub New(Ten_CC_ As String, SL_CC_ As Double, Xcc_ As Double, Ycc_ As Double, Hcc_ As Double, SL_fa1_ As Double, DK_fa1_ As Double, SL_fa2_ As Double, SL_fa3_ As Double, DK_dai_ As Double, A_dai_ As Double)
            Ten_CC = Ten_CC_
            SL_CC = SL_CC_
            Xcc = Xcc_
            Ycc = Ycc_
            Hcc = Hcc_
            SL_fa1 = SL_fa1_
            DK_fa1 = DK_fa1_
            SL_fa2 = SL_fa2_
            SL_fa3 = SL_fa3_
            DK_dai = DK_dai_
            A_dai = A_dai_
        End Sub
    End Class
#End Region

#Region "Quản Lý Móng (list box)"
    ''' <summary>
    ''' Adds a foundation after checking that its name is unique, then generates one stub per axis.
    ''' Before the stubs are generated, SYS_LIST_CC is pruned to stubs whose names start with TenCK
    ''' &amp; "_CC". Stubs of other foundations then remain only in those foundations' own
    ''' DanhSachCoCot lists.
    ''' </summary>
    Public Sub Them_MB(libmb As ListBox, lib_cc As ListBox,
                       TenCK As String, SL As Double, MepTrai As Double, MepPhai As Double, LoaiMCD As Double, DamBangMep As Double,
                       B As Double, B1 As Double, H1 As Double, H2 As Double, HD As Double, BD As Double,
                       CDCC As Double, CDTN As Double, CDM As Double, Xcc As Double, X1cc As Double, Ycc As Double, HCC As Double,
                       Fi1 As Double, a1 As Double, Fi2 As Double, a2 As Double, sl3 As Double, Fi3 As Double, sl4 As Double, Fi4 As Double,
                       sl5 As Double, Fi5 As Double, sl6 As Double, Fi6 As Double, sl7 As Double, Fi7 As Double, Fi8 As Double, a8 As Double,
                       FiDai As Double, aDai As Double, Nhom5 As Double, Nhom6 As Double, Nhom78 As Double, DaiKep As Double,
                       TietKiem3 As Double, TietKiem4 As Double, TietKiem5 As Double, TietKiem6 As Double, LoaiMCN As Double, Loai_DamLatNguoc As Double,
                       BoSungGoi As Double, BoSungNhip As Double, Moc_thep_de As Double, Kieu_bo_tri_dai As Double, NoiSoLeCC As Double,
                       dsTruc As List(Of DanhSachInfo))

        ' Kiểm tra tên móng trùng
        For Each mb In SYS_LIST_MB
            ' A duplicate name stops the whole add, so neither the foundation nor any stub is
            ' created.
            If mb.TenCK = TenCK Then
                MessageBox.Show("Tên cấu kiện đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        Next

        ' Thêm móng mới
        Dim newMB As New MongBangNew(TenCK, SL, MepTrai, MepPhai, LoaiMCD, DamBangMep, B, B1, H1, H2, HD, BD,
                              CDCC, CDTN, CDM, Xcc, X1cc, Ycc, HCC,
                              Fi1, a1, Fi2, a2, sl3, Fi3, sl4, Fi4, sl5, Fi5, sl6, Fi6, sl7, Fi7, Fi8, a8,
                              FiDai, aDai, Nhom5, Nhom6, Nhom78, DaiKep, TietKiem3, TietKiem4, TietKiem5, TietKiem6,
                              LoaiMCN, Loai_DamLatNguoc, BoSungGoi, BoSungNhip, Moc_thep_de, Kieu_bo_tri_dai, NoiSoLeCC, dsTruc)

        If dsTruc IsNot Nothing Then newMB.DanhSachTruc = dsTruc
        ' The foundation must be in SYS_LIST_MB before the stubs are generated, because Them_CC
        ' looks up the foundation named in the selected list box entry.
        SYS_LIST_MB.Add(newMB)


        HienThiDanhSach_MB(libmb)

        ' === Thêm CỔ CỘT tương ứng theo số lượng trục, giống với Sua_MB ===
        If dsTruc IsNot Nothing AndAlso dsTruc.Count > 0 Then
            ' Chỉ giữ lại cổ cột của tên cấu kiện này
            mdl_MongBangNew.SYS_LIST_CC.RemoveAll(Function(c) Not c.Ten_CC.StartsWith(TenCK & "_CC"))

            For Each truc In dsTruc
                ' For TenCK "M1" and an axis with STT 2 this gives "M1_CC2"; STT.ToString prints
                ' the number as stored.
                Dim Ten_CC_New As String = TenCK & "_CC" & truc.STT.ToString
                ' Lấy thông tin cột từ trục
                Dim RongCCotX As Double = truc.RongCCotX
                Dim RongCCotY As Double = truc.RongCCotY
                Dim CaoCcot As Double = truc.CaoCCot


                ' Default reinforcement for a generated stub: 4 bars of diameter 22, no second or
                ' third bar group, and ties of diameter 6 at spacing 200. Only the size comes from
                ' the axis.
                Dim SL_fa1 As Double = 4
                Dim DK_fa1 As Double = 22
                Dim SL_fa2 As Double = 0
                Dim SL_fa3 As Double = 0
                Dim DK_dai As Double = 6
                Dim A_dai As Double = 200

                ' Checking first avoids the duplicate-name message box that Them_CC would show for
                ' an existing stub.
                If Not mdl_MongBangNew.SYS_LIST_CC.Any(Function(c) c.Ten_CC = Ten_CC_New) Then
                    ' Them_CC attaches the stub to whichever foundation is selected in libmb,
                    ' which is not necessarily newMB.
                    Call Them_CC(lib_cc, libmb, Ten_CC_New, SL, RongCCotX, RongCCotY, CaoCcot, SL_fa1, DK_fa1, SL_fa2, SL_fa3, DK_dai, A_dai)
                End If
            Next
            ' The snapshot is the whole pruned SYS_LIST_CC, that is, only stubs with this
            ' foundation's prefix.
            newMB.DanhSachCoCot = mdl_MongBangNew.SYS_LIST_CC.ToList()

        End If

    End Sub


    ''' <summary>
    ''' Edits the foundation selected in libmb, renaming its stubs when the name changes, optionally
    ''' rebuilds its axes from liv_MB, then makes the stub list match dsTruc. Matching means
    ''' updating sizes, adding missing stubs and removing stubs whose STT no longer appears.
    ''' </summary>
    Public Sub Sua_MB(libmb As ListBox, libcc As ListBox,
                      TenCK_ As String, SL_ As Double, MepTrai_ As Double, MepPhai_ As Double, LoaiMCD_ As Double, DamBangMep_ As Double,
                      B_ As Double, B1_ As Double, H1_ As Double, H2_ As Double, HD_ As Double, BD_ As Double,
                      CDCC_ As Double, CDTN_ As Double, CDM_ As Double, Xcc_ As Double, X1cc_ As Double, Ycc_ As Double, HCC_ As Double,
                      Fi1_ As Double, a1_ As Double, Fi2_ As Double, a2_ As Double, sl3_ As Double, Fi3_ As Double, sl4_ As Double, Fi4_ As Double,
                      sl5_ As Double, Fi5_ As Double, sl6_ As Double, Fi6_ As Double, sl7_ As Double, Fi7_ As Double, Fi8_ As Double, a8_ As Double,
                      FiDai_ As Double, aDai_ As Double, Nhom5_ As Double, Nhom6_ As Double, Nhom78_ As Double, DaiKep_ As Double,
                      TietKiem3_ As Double, TietKiem4_ As Double, TietKiem5_ As Double, TietKiem6_ As Double, LoaiMCN_ As Double, Loai_DamLatNguoc_ As Double,
                      BoSungGoi_ As Double, BoSungNhip_ As Double, Moc_thep_de_ As Double, Kieu_bo_tri_dai_ As Double, NoiSoLeCC_ As Double,
                      liv_MB As ListView, dsTruc As List(Of DanhSachInfo))

        ' The old name is read from the list box before anything changes; it is needed both to
        ' find the foundation and to rename its stubs.
        Dim selected As String = CStr(libmb.SelectedItem)
        If selected Is Nothing Then
            MessageBox.Show("Vui lòng chọn cấu kiện để sửa.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Tìm móng hiện tại
        Dim targetMB As MongBangNew = Nothing
        For Each mb In mdl_MongBangNew.SYS_LIST_MB
            If mb.TenCK = selected Then
                targetMB = mb
                Exit For
            End If
        Next

        ' Nếu tìm thấy, gán thông tin
        If targetMB IsNot Nothing Then
            ' Excluding targetMB lets the foundation keep its own name while still blocking a
            ' rename onto another foundation's name.
            If mdl_MongBangNew.SYS_LIST_MB.Any(Function(m) m IsNot targetMB AndAlso m.TenCK = TenCK_) Then
                MessageBox.Show("Tên cấu kiện đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If selected <> TenCK_ Then
                For Each cc In mdl_MongBangNew.SYS_LIST_CC.Where(Function(x) x.Ten_CC.StartsWith(selected & "_CC"))
                    ' Only the prefix is swapped: renaming "M1" to "MB2" turns "M1_CC3" into "MB2"
                    ' & "_CC3" = "MB2_CC3", so the STT suffix and the link to the axis are kept.
                    cc.Ten_CC = TenCK_ & cc.Ten_CC.Substring(selected.Length)
                Next
            End If
            ' Every parameter overwrites its field on the existing object, so any reference to
            ' targetMB held elsewhere sees the new values.
            targetMB.TenCK = TenCK_
            targetMB.SL = SL_
            targetMB.MepTrai = MepTrai_
            targetMB.MepPhai = MepPhai_
            targetMB.LoaiMCD = LoaiMCD_
            targetMB.DamBangMep = DamBangMep_
            targetMB.B = B_
            targetMB.B1 = B1_
            targetMB.H1 = H1_
            targetMB.H2 = H2_
            targetMB.HD = HD_
            targetMB.BD = BD_
            targetMB.CDCC = CDCC_
            targetMB.CDTN = CDTN_
            targetMB.CDM = CDM_
            targetMB.Xcc = Xcc_
            targetMB.X1cc = X1cc_
            targetMB.Ycc = Ycc_
            targetMB.HCC = HCC_
            targetMB.Fi1 = Fi1_
            targetMB.a1 = a1_
            targetMB.Fi2 = Fi2_
            targetMB.a2 = a2_
            targetMB.sl3 = sl3_
            targetMB.Fi3 = Fi3_
            targetMB.sl4 = sl4_
            targetMB.Fi4 = Fi4_
            targetMB.sl5 = sl5_
            targetMB.Fi5 = Fi5_
            targetMB.sl6 = sl6_
            targetMB.Fi6 = Fi6_
            targetMB.sl7 = sl7_
            targetMB.Fi7 = Fi7_
            targetMB.Fi8 = Fi8_
            targetMB.a8 = a8_
            targetMB.FiDai = FiDai_
            targetMB.aDai = aDai_
            targetMB.Nhom5 = Nhom5_
            targetMB.Nhom6 = Nhom6_
            targetMB.Nhom78 = Nhom78_
            targetMB.DaiKep = DaiKep_
            targetMB.TietKiem3 = TietKiem3_
            targetMB.TietKiem4 = TietKiem4_
            targetMB.TietKiem5 = TietKiem5_
            targetMB.TietKiem6 = TietKiem6_
            targetMB.LoaiMCN = LoaiMCN_
            targetMB.Loai_DamLatNguoc = Loai_DamLatNguoc_
            targetMB.BoSungGoi = BoSungGoi_
            targetMB.BoSungNhip = BoSungNhip_
            targetMB.Moc_thep_de = Moc_thep_de_
            targetMB.Kieu_bo_tri_dai = Kieu_bo_tri_dai_
            targetMB.NoiSoLeCC = NoiSoLeCC_
        End If

        ' Cập nhật danh sách trục nếu listview được truyền
        If liv_MB IsNot Nothing AndAlso targetMB IsNot Nothing Then
            ' The axis list is cleared in place and refilled from the ListView rows, with the same
            ' column order as ChuyenListViewThanhDanhSach.
            targetMB.DanhSachTruc.Clear()
            For Each item As ListViewItem In liv_MB.Items
                Dim truc As New DanhSachInfo() With {
                .STT = Val(item.SubItems(0).Text),
                .L = Val(item.SubItems(1).Text),
                .ToaDo = Val(item.SubItems(2).Text),
                .RongCCotX = Val(item.SubItems(3).Text),
                .MepTraiDenTimX = Val(item.SubItems(4).Text),
                .RongCCotY = Val(item.SubItems(5).Text),
                .CaoCCot = Val(item.SubItems(6).Text)
            }
                targetMB.DanhSachTruc.Add(truc)
            Next
        End If

        ' === Thêm hoặc cập nhật CỔ CỘT theo số lượng trục ===
        For Each truc In dsTruc

            ' Uses the new name, so after a rename the lookup finds the stubs that were just
            ' renamed above.
            Dim Ten_CC_New As String = TenCK_ & "_CC" & truc.STT.ToString

            Dim ccExists = mdl_MongBangNew.SYS_LIST_CC.FirstOrDefault(Function(c) c.Ten_CC = Ten_CC_New)

            If ccExists IsNot Nothing Then
                ' An existing stub takes its width, depth and height from the axis row, while its
                ' count and reinforcement keep their current values.
                ccExists.Xcc = truc.RongCCotX
                ccExists.Ycc = truc.RongCCotY
                ccExists.Hcc = truc.CaoCCot
            Else
                ' Stubs missing for an axis are created with a count of 1 and the same default
                ' reinforcement as in Them_MB.
                Call Them_CC(libcc, libmb, Ten_CC_New, 1, truc.RongCCotX, truc.RongCCotY, truc.CaoCCot, 4, 22, 0, 0, 6, 200)
            End If

        Next

        ' XÓA CỔ CỘT DƯ KHÔNG CÒN TỒN TẠI TRONG DANH SÁCH TRỤC
        Dim currentCCNames = dsTruc.Select(Function(t) TenCK_ & "_CC" & t.STT.ToString).ToList()
        ' Axes with STT 1 and 2 give names "M1_CC1" and "M1_CC2", so a leftover "M1_CC3" is
        ' removed; stubs with another prefix are not touched.
        mdl_MongBangNew.SYS_LIST_CC.RemoveAll(Function(c) c.Ten_CC.StartsWith(TenCK_ & "_CC") AndAlso Not currentCCNames.Contains(c.Ten_CC))


        ' Snapshot of this foundation's own stubs only.
        targetMB.DanhSachCoCot = mdl_MongBangNew.SYS_LIST_CC.Where(Function(c) c.Ten_CC.StartsWith(TenCK_ & "_CC")).ToList()
        ' CẬP NHẬT LẠI LISTBOX
        HienThiDanhSach_MB(libmb)
        ' Both list boxes are rebuilt because both a name and the stub set may have changed.
        HienThiDanhSach_CC(libcc)

    End Sub

    ''' <summary>
    ''' Deletes every foundation selected in libmb together with the stubs listed in each one's
    ''' DanhSachCoCot. The matches are collected first so that SYS_LIST_MB is not changed while it
    ''' is being looped over.
    ''' </summary>
    Public Sub Xoa_MB(libmb As ListBox, lib_cc As ListBox)
        ' Tạo danh sách các móng cần xóa
        Dim danhSachCanXoa As New List(Of MongBangNew)

        ' Lấy danh sách các tên cấu kiện được chọn
        For Each tenCK As String In libmb.SelectedItems
            ' Tìm đối tượng móng tương ứng với tên được chọn
            For Each mb In mdl_MongBangNew.SYS_LIST_MB
                ' Names are unique, so the first match is the only one and the search stops there.
                If mb.TenCK = tenCK Then
                    danhSachCanXoa.Add(mb)
                    Exit For
                End If
            Next
        Next

        ' Xóa tất cả cổ cột của móng trong danh sách
        For Each mb In danhSachCanXoa
            If mb.DanhSachCoCot IsNot Nothing Then
                For Each cc In mb.DanhSachCoCot
                    ' Stubs are matched by name against whatever the snapshot holds; a snapshot
                    ' taken as a full copy of SYS_LIST_CC in Them_CC can list stubs with other
                    ' prefixes too.
                    Dim found = mdl_MongBangNew.SYS_LIST_CC.FirstOrDefault(Function(x) x.Ten_CC = cc.Ten_CC)
                    If found IsNot Nothing Then
                        mdl_MongBangNew.SYS_LIST_CC.Remove(found)
                    End If
                Next
                mb.DanhSachCoCot.Clear()
            End If

            ' Clearing the axis list also empties any caller list that was stored in it by
            ' reference.
            mb.DanhSachTruc.Clear()
            mdl_MongBangNew.SYS_LIST_MB.Remove(mb)
        Next

        HienThiDanhSach_MB(libmb)
        HienThiDanhSach_CC(lib_cc)
    End Sub
    ''' <summary>
    ''' After a Yes confirmation, empties every foundation's axis list and both shared lists, then
    ''' rebuilds both list boxes; any other answer changes nothing.
    ''' </summary>
    Public Sub XoaHet_MB(libmb As ListBox, lib_cc As ListBox)
        ' Hiển thị hộp thoại xác nhận
        Dim result As DialogResult = MessageBox.Show("Bạn có chắc chắn muốn xóa tất cả các cấu kiện?", "Xác nhận", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Nếu người dùng chọn Yes thì chạy lệnh xóa
        If result = DialogResult.Yes Then
            ' Xóa danh sách trục của từng móng
            For Each mb In SYS_LIST_MB
                mb.DanhSachTruc.Clear()
            Next
            ' Xóa tất cả móng và cổ cột
            mdl_MongBangNew.SYS_LIST_MB.Clear()
            ' All stubs go, including any that are not named after a foundation.
            mdl_MongBangNew.SYS_LIST_CC.Clear()
            HienThiDanhSach_MB(libmb)
            HienThiDanhSach_CC(lib_cc)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list box from SYS_LIST_MB in list order. A null list box is ignored, so callers
    ''' may pass Nothing when no UI is shown.
    ''' </summary>
    Public Sub HienThiDanhSach_MB(libmb As ListBox)
        ' Kiểm tra ListBox có được truyền vào không
        If libmb Is Nothing Then
            Exit Sub
        End If

        ' Xóa tất cả các mục hiện có trong ListBox
        libmb.Items.Clear()

        ' Thêm mục mới cho mỗi móng trong danh sách
        For Each mb In mdl_MongBangNew.SYS_LIST_MB
            libmb.Items.Add(mb.TenCK)
        Next
    End Sub
#End Region

#Region "Quản Lý Cổ Cột (List Box)"
    ''' <summary>
    ''' Creates a stub, rejects it if its name is already taken, appends it to SYS_LIST_CC, and
    ''' links it to the foundation selected in lb_MB when there is one.
    ''' </summary>
    Public Sub Them_CC(libcc As ListBox, lb_MB As ListBox, Ten_CC As String, SL_CC As Double, Xcc As Double, Ycc As Double, Hcc As Double, SL_fa1 As Double, DK_fa1 As Double, SL_fa2 As Double, SL_fa3 As Double, DK_dai As Double, A_dai As Double)

        ' Khởi tạo đối tượng cổ cột nhưng chưa thêm vào SYS_LIST_CC vội
        Dim newCC As New CoCot(Ten_CC, SL_CC, Xcc, Ycc, Hcc, SL_fa1, DK_fa1, SL_fa2, SL_fa3, DK_dai, A_dai)

        If newCC Is Nothing Then Exit Sub

        ' Kiểm tra tên cổ cột phải là duy nhất
        For Each cc In mdl_MongBangNew.SYS_LIST_CC
            ' On a duplicate name the method returns before adding or linking anything, so the new
            ' object is discarded.
            If cc.Ten_CC = Ten_CC Then
                MessageBox.Show("Tên cấu kiện cổ cột đã tồn tại.", "Thông báo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        Next

        ' Thêm cổ cột vào danh sách
        mdl_MongBangNew.SYS_LIST_CC.Add(newCC)

        ' Cập nhật hiển thị ListBox
        HienThiDanhSach_CC(libcc)

        ' Tiếp tục cập nhật quan hệ giữa móng và cổ cột
        Dim Ten_MB As String = lb_MB.SelectedItem?.ToString()
        ' With no foundation selected, the stub is still added globally but Ten_MB stays unset and
        ' no DanhSachCoCot is updated.
        If Not String.IsNullOrEmpty(Ten_MB) Then
            newCC.Ten_MB = Ten_MB
            Dim mb As MongBangNew = mdl_MongBangNew.SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = Ten_MB)
            If mb IsNot Nothing Then
                ' The selected foundation gets a copy of the entire global stub list; its drawings
                ' and schedule take only the stubs named after it (Ve_Mong_bang_CAD.Co_Cot_Cua).
                mb.DanhSachCoCot = mdl_MongBangNew.SYS_LIST_CC.ToList()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Overwrites every field of the stub selected in libcc, including its name, then refreshes the
    ''' list box and replaces the DanhSachCoCot of the first foundation whose snapshot holds a stub
    ''' with the old name.
    ''' </summary>
    Public Sub Sua_CC(libcc As ListBox, Ten_CC As String, SL_CC As Double, Xcc As Double, Ycc As Double, Hcc As Double, SL_fa1 As Double, DK_fa1 As Double, SL_fa2 As Double, SL_fa3 As Double, DK_dai As Double, A_dai As Double)

        Dim selected As String = CStr(libcc.SelectedItem)
        If selected Is Nothing Then
            MessageBox.Show("Vui lòng chọn cấu kiện để sửa.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Tìm cổ cột cần sửa
        Dim target As CoCot = Nothing
        For Each cc In mdl_MongBangNew.SYS_LIST_CC
            ' Stub names are unique by the check in Them_CC, so the first match is the selected
            ' stub.
            If cc.Ten_CC = selected Then
                target = cc
                Exit For
            End If
        Next

        ' Nếu tìm thấy, gán thông tin
        If target IsNot Nothing Then
            ' A stub whose name no longer follows the foundation's "_CC" prefix is treated by
            ' Sua_MB as not belonging to it.
            target.Ten_CC = Ten_CC
            target.SL_CC = SL_CC
            target.Xcc = Xcc
            target.Ycc = Ycc
            target.Hcc = Hcc
            target.SL_fa1 = SL_fa1
            target.DK_fa1 = DK_fa1
            target.SL_fa2 = SL_fa2
            target.SL_fa3 = SL_fa3
            target.DK_dai = DK_dai
            target.A_dai = A_dai
        End If
        HienThiDanhSach_CC(libcc)

        Dim targetMB As MongBangNew = Nothing
        For Each mb In mdl_MongBangNew.SYS_LIST_MB
            ' The search uses the old name from the list box, so it finds the foundation that held
            ' the stub under that name.
            If mb.DanhSachCoCot IsNot Nothing AndAlso mb.DanhSachCoCot.Any(Function(c) c.Ten_CC = selected) Then
                targetMB = mb
                Exit For
            End If
        Next

        If targetMB IsNot Nothing Then
            ' The foundation receives a copy of the whole SYS_LIST_CC, not only the stubs with its
            ' prefix.
            targetMB.DanhSachCoCot = mdl_MongBangNew.SYS_LIST_CC.ToList()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the stubs selected in libcc from the foundation selected in lb_MB. SYS_LIST_CC is
    ''' first replaced by a copy of that foundation's snapshot, so afterwards the shared list and
    ''' the list box show only this foundation's remaining stubs.
    ''' </summary>
    Public Sub Xoa_CC(libcc As ListBox, lb_MB As ListBox)
        Dim Ten_MB As String = lb_MB.SelectedItem?.ToString()
        If String.IsNullOrEmpty(Ten_MB) Then
            MessageBox.Show("Vui lòng chọn móng để xóa cổ cột.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim mb As MongBangNew = mdl_MongBangNew.SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = Ten_MB)
        If mb Is Nothing Then Exit Sub

        ' From here on, SYS_LIST_CC holds only this foundation's stubs; stubs of other foundations
        ' remain only in their own DanhSachCoCot.
        mdl_MongBangNew.SYS_LIST_CC = mb.DanhSachCoCot.ToList()

        ' Lấy danh sách tên cổ cột được chọn trong ListBox
        Dim selectedNames As New List(Of String)
        ' The selected names are copied out first because HienThiDanhSach_CC later clears the list
        ' box items, and with them its selection.
        For Each itemName As String In libcc.SelectedItems
            selectedNames.Add(itemName)
        Next

        ' Xóa các cổ cột đã được chọn
        For Each itemName In selectedNames
            Dim found = mdl_MongBangNew.SYS_LIST_CC.FirstOrDefault(Function(c) c.Ten_CC = itemName)
            If found IsNot Nothing Then
                mdl_MongBangNew.SYS_LIST_CC.Remove(found)
            End If
        Next
        ' The foundation gets a fresh copy, so its snapshot and SYS_LIST_CC are separate lists
        ' again.
        mb.DanhSachCoCot = mdl_MongBangNew.SYS_LIST_CC.ToList()
        HienThiDanhSach_CC(libcc)
    End Sub
    ''' <summary>
    ''' After a Yes confirmation and a valid foundation selection, clears that foundation's
    ''' DanhSachCoCot and then sets SYS_LIST_CC to a copy of the now empty list. The shared stub
    ''' list therefore ends up empty as a whole, not just for this foundation.
    ''' </summary>
    Public Sub XoaHet_CC(libcc As ListBox, lb_MB As ListBox)
        ' Hiển thị hộp thoại xác nhận
        Dim result As DialogResult = MessageBox.Show("Bạn có chắc chắn muốn xóa tất cả các cấu kiện?", "Xác nhận", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Nếu người dùng chọn Yes thì chạy lệnh xóa
        If result = DialogResult.Yes Then
            ' Lấy móng đang được chọn
            Dim Ten_MB As String = lb_MB.SelectedItem?.ToString()
            If String.IsNullOrEmpty(Ten_MB) Then
                MessageBox.Show("Vui lòng chọn móng để xóa cổ cột.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Tìm móng tương ứng
            Dim mb As MongBangNew = mdl_MongBangNew.SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = Ten_MB)
            If mb Is Nothing Then
                MessageBox.Show("Không tìm thấy móng đã chọn.", "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Xóa tất cả cổ cột trong móng
            mb.DanhSachCoCot.Clear()

            ' Gán lại danh sách cho SYS_LIST_CC 
            mdl_MongBangNew.SYS_LIST_CC = mb.DanhSachCoCot.ToList()
            ' Cập nhật lại listbox
            HienThiDanhSach_CC(libcc)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the stub list box from SYS_LIST_CC in list order; unlike HienThiDanhSach_MB it
    ''' needs a non-null list box.
    ''' </summary>
    Public Sub HienThiDanhSach_CC(libcc As ListBox)
        libcc.Items.Clear()
        For Each cc In mdl_MongBangNew.SYS_LIST_CC
            libcc.Items.Add(cc.Ten_CC) ' Hiển thị Ten_CC
        Next
    End Sub
#End Region


End Module
