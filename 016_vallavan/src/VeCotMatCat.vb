' Draws cross sections of reinforced concrete columns, rectangular and round, into model space,
' and attaches steel schedule data to every stirrup and bar it adds. For a rectangular section,
' bwn draws the outline, a stirrup, leaders with bar marks (through KyhieuThepXdata), dimensions
' and a title, and places the bars through ThepTron_MatCatCot, which hands the inner rectangle to
' one of the AddTH*_MB_ARRAY_SC grid routines. For a round section, VeCotMatCatTron draws the
' outline and stirrup circles with Thep_DAI_tron and AddTH16_MB, and spaces the bars on a circle
' with the Thep*_MatCatCot_Tron routines. Each bar shape is scheduled under a block name: straight
' is TH.2, two anchored ends is TH.9 and one anchored end is TH.6. With staggering on, every other
' bar is lengthened by a lap length and gets an "a" suffix on its mark. ChenThepDai inserts
' stirrups between two picked points, and the routines that add entities each open and commit
' their own transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep
Imports vallavan.Mat_Bang_Dam

Public Module VeCotMatCat



    ''' <summary>
    ''' Inserts a run of stirrups between two picked points. The count comes from the column height
    ''' and spacing, and cl.LoaiDaiBS chooses the routine. The diameter passed on as capThep comes
    ''' from steel data on an entity found at the first point, and it stays 0 when none is found
    ''' there.
    ''' </summary>
    Sub ChenThepDai(cl As CotMatCat)
        Using docLock = EDs.DOC.LockDocument()

            ' The sub leaves quietly when fewer than two points come back, for example when the
            ' pick is cancelled.
            Dim _ChenThep = cls_ChenThep.GetTwoPoints()
            If _ChenThep Is Nothing OrElse _ChenThep.Count < 2 Then Exit Sub
            Dim p1 As Point3d = _ChenThep(0)
            Dim p2 As Point3d = _ChenThep(1)

            Dim capThep As Double
            Dim _cachthep As Double
            Dim _socay As Double
            ' 1. Khởi tạo đối tượng
            Using tr As Transaction = Curs.Start()
                Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
                ' A crossing window 0.02 units square around p1 picks whatever lies at the first
                ' point. Only the X and Y of p1 are used, and Z is set to 0.
                Dim res = ed.SelectCrossingWindow(New Point3d(p1.X - 0.01, p1.Y - 0.01, 0), New Point3d(p1.X + 0.01, p1.Y + 0.01, 0))
                If res.Status = PromptStatus.OK Then
                    For Each obj As SelectedObject In res.Value
                        Dim ent As Entity = tr.GetObject(obj.ObjectId, OpenMode.ForWrite, False, True)
                        ' The first entity carrying MIVELIA.VHH.TTH data gives its diameter to
                        ' capThep. If none is found, capThep stays 0.
                        If ent.IsNN Then
                            Dim data As ResultBuffer = ent.GetXDataForApplication("MIVELIA.VHH.TTH")
                            If data.IsNN Then
                                Dim dt = Tao_Thep.SteelInfor.ReadFrom(ent)
                                capThep = dt.DK
                                Exit For
                            End If
                        End If

                    Next
                End If
                tr.Commit()
            End Using

            ' Turns the Boolean drawing option into the 1/0 flag that both insertion routines take
            ' as their last argument.
            If cl.cachvedaiBS = True Then
                _cachthep = 1
            Else
                _cachthep = 0
            End If

            ' One stirrup per spacing along the height, plus one for the end. H = 3000 and ADai =
            ' 200 give Ceiling(15) + 1 = 16. H = 3100 gives Ceiling(15.5) + 1 = 17.
            _socay = Math.Ceiling(cl.H / cl.ADai) + 1
            ' 0 calls ChenThepDaiVuong and 1 calls ChenThepDaiMoc, both with mark "2a". Values 2
            ' to 4, and any other value, insert nothing.
            Select Case cl.LoaiDaiBS
                Case 0
                    cls_ChenThep.ChenThepDaiVuong(p1, p2, cl.TenCK, cl.SoLuongCK, "2a", cl.DKDai, _socay, cl.NorlazoVeThep, capThep, _cachthep)
                Case 1
                    cls_ChenThep.ChenThepDaiMoc(p1, p2, cl.TenCK, cl.SoLuongCK, "2a", cl.DKDai, _socay, cl.NorlazoVeThep, capThep, _cachthep)
                Case 2
                Case 3
                Case 4

            End Select
        End Using

    End Sub

    ''' <summary>
    ''' Draws a rectangular column section at a point the user picks. The order is: document lock,
    ''' Khoi_Tao_sxcad, transaction, dimension style at the drawing scale, and then the pick. After
    ''' that come the stirrup, the bar grid, the outline, the leaders, two dimensions and the title.
    ''' Every position is relative to the picked point pt.
    ''' </summary>
    Sub bwn(cl As CotMatCat)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using docLock = doc.LockDocument
            Khoi_Tao_sxcad()


            ' === 2. Bắt đầu Transaction ===
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' === 5. Tạo và cấu hình dim style ===
                Khoi_Tao_Dim_Style(cl.Tylebanve)
                ' dim offset distance
                Dim offset_dim_1 As Double = cl.Tylebanve * 5
                ' Offsets scale with the drawing scale. Tylebanve = 20 gives 100 for the dimension
                ' line offset, and 50 for the text height and the leader steps.
                Dim offset_dim_2 As Double = cl.Tylebanve * 2.5
                Dim Dientichthep As Double = offset_dim_2 / 300


                ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt mặt cắt cột..."})
                ' If the pick was abandoned, the sub returns before anything is drawn, and the
                ' transaction is disposed without a commit.
                If SYS_GET_OUT2 = True Then Return

                'Dinh nghia bien day du
                Dim Socay As Double = cl.SoLuongCK
                Dim H As Double = cl.H
                Dim Cx As Double = cl.Cx
                Dim Cy As Double = cl.Cy
                Dim NorlazoVe As Double = cl.NorlazoVeThep
                Dim SLCx As Double = cl.SLCx
                Dim SLCy As Double = cl.SLCy
                Dim DK As Double = cl.DK

                Dim DKBT As Double = cl.DKBS
                Dim DKDai As Double = cl.DKDai
                Dim ADai As Double = cl.ADai
                Dim MocThep As Double = cl.MocThep
                Dim Lnoi As Double = cl.Lnoi
                Dim TiLe As Double = cl.Tylebanve

                Dim TenCK As String = cl.TenCK
                Dim cCotVuong As Boolean = cl.cCotVuong
                Dim cCotTron As Boolean = cl.cCotTron
                Dim cDKBS As Boolean = cl.cDKBS


                Dim Thepthang As Boolean = cl.ThepThang
                Dim motdauneo As Boolean = cl.motdauneo
                Dim haidauneo As Boolean = cl.haidauneo
                ' So_Le picks the bar shape for ThepTron_MatCatCot: 0 is straight, 2 is one
                ' anchored end and 1 is two anchored ends. The first flag that is set wins, and
                ' with none set the value stays 1.
                Dim So_Le As Double = 1
                If Thepthang = True Then
                    So_Le = 0
                ElseIf motdauneo = True Then
                    So_Le = 2
                ElseIf haidauneo = True Then
                    So_Le = 1
                End If

                ' So_LeBS is the stagger switch. It is 1 when cDKBS is set, and then alternate
                ' bars get a lap length added and use the DKBS diameter.
                Dim So_LeBS As Double = 1
                If cDKBS = True Then
                    So_LeBS = 1

                Else
                    So_LeBS = 0

                End If


                ' Stirrup count, worked the same way as in ChenThepDai: H = 3000 and ADai = 200
                ' give 16.
                Dim socayBT As Double = Math.Ceiling(H / ADai) + 1
                ' Mark "1" labels the longitudinal bars and "2" labels the stirrups. The round
                ' section uses the same values.
                Dim Meo_Layer As String = "1"
                Dim Meo_Layerdai As String = "2"
                Dim pt3d1 As Point3d
                Dim pt3d2 As Point3d
                've dai beton cot


                pt3d1 = New Point3d(pt.X - Cx / 2, pt.Y - Cy / 2, 0)
                ' These are opposite corners of the concrete outline, centred on pt. Cx = 400 and
                ' Cy = 300 at pt (1000, 500) give (800, 350) and (1200, 650).
                pt3d2 = New Point3d(pt.X + Cx / 2, pt.Y + Cy / 2, 0)
                ' The stirrup spans the outline corners. DK goes into the slot where ChenThepDai
                ' passes capThep, and 1 goes into the drawing-option flag.
                cls_ChenThep.ChenThepDaiVuong(pt3d1, pt3d2, TenCK, Socay, Meo_Layerdai, DKdai, socayBT, NorlazoVe, DK, 1)
                've thep cot
                ThepTron_MatCatCot(pt3d1, pt3d2, TenCK, Meo_Layer, Socay, H, So_Le, DK, DKBT, So_LeBS, SLCx, SLCy, ADai, NorlazoVe, MocThep, Lnoi)

                ' The closed outline is given as five vertices relative to pt, and the last vertex
                ' repeats the first.
                AddPlines(LA_BT, pt.X, pt.Y, New Double() {-Cx / 2, -Cy / 2, -Cx / 2, Cy / 2, Cx / 2, Cy / 2, Cx / 2, -Cy / 2, -Cx / 2, -Cy / 2})

                ' %%c is the AutoCAD diameter symbol code. DKdai = 8 with ADai = 200 gives the
                ' label %%c8a200.
                Dim kyhieuthep As String = "%%c" & DKdai & "a" & ADai
                ' The stirrup leader runs horizontally from the inside face of the right side
                ' (Cx/2 less cover) out to 5.5 text steps beyond the outline. Its last two points
                ' are equal, so KyhieuThepXdata takes its rightward case.
                KyhieuThepXdata(Cx / 2 - NorlazoVe, 0, Cx / 2 + 5.5 * offset_dim_2, 0, Cx / 2 + 5.5 * offset_dim_2, 0, kyhieuthep, Meo_Layerdai, offset_dim_2, pt.X, pt.Y)
                ' The label counts the perimeter bars of an SLCx by SLCy grid, with each corner
                ' counted once. SLCx = 4, SLCy = 3 and DK = 20 give "10%%c20".
                Dim noidungDai As String = (SLCx + SLCy) * 2 - 4 & "%%c" & DK
                ' ve mui ten thép sau
                Dim xd As Double = NorlazoVe + (DK / 2) + 3
                ' xd puts the arrow at the centre of the top-right corner bar: cover, plus half a
                ' bar, plus 3, which is the same inset ThepTron_MatCatCot uses. The leader rises
                ' 2.5 text steps and then turns right. The call that follows draws a second
                ' leader, from the top-left bar, to the same end point with empty texts.
                KyhieuThepXdata(Cx / 2 - xd, Cy / 2 - xd, Cx / 2 - xd, Cy / 2 - xd + 2.5 * offset_dim_2, Cx / 2 + 3.5 * offset_dim_2, Cy / 2 - xd + 2.5 * offset_dim_2, noidungDai, Meo_Layer, offset_dim_2, pt.X, pt.Y)
                ' ve them mui ten thep truoc

                KyhieuThepXdata(-Cx / 2 + xd, Cy / 2 - xd, -Cx / 2 + xd, Cy / 2 - xd + 2.5 * offset_dim_2, Cx / 2 + 3.5 * offset_dim_2, Cy / 2 - xd + 2.5 * offset_dim_2, "", "", offset_dim_2, pt.X, pt.Y)
                ' 1. Dim dọc (bên trái cột)
                AddDimSXC(-Cx / 2 - offset_dim_1, -Cy / 2, -Cx / 2 - offset_dim_1, Cy / 2, -Cx / 2 - 2 * offset_dim_1, 0, 90, pt.X, pt.Y, cl.Tylebanve)

                ' 2. Dim ngang (dưới cột)
                AddDimSXC(-Cx / 2, -Cy / 2 - offset_dim_1, Cx / 2, -Cy / 2 - offset_dim_1, 0, -Cy / 2 - 2 * offset_dim_1, 0, pt.X, pt.Y, cl.Tylebanve)


                tr.Commit()
                ' %%u underlines the title. The title reads the section caption, then TenCK, then
                ' the element count in brackets. It is placed 250 units left of pt and below the
                ' horizontal dimension.
                Dim TieuDeMatCatCot As String = "%%uMẶT CẮT CỘT " & cl.TenCK & "(SL:" & cl.SoLuongCK & ")"
                AddTextSXC(-250, -Cy / 2 - 2 * offset_dim_1 - 3 * offset_dim_2, TieuDeMatCatCot, offset_dim_2, LA_TEXT_MC, 0.7, 0, pt.X, pt.Y, False)
            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Draws a round column section at a picked point, all under one document lock. It draws the
    ''' outline and stirrup circles, then bars spaced on a circle in the chosen shape, then the
    ''' leaders, two dimensions and the title, all relative to pt.
    ''' </summary>
    Sub VeCotMatCatTron(cl As CotMatCat)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pt As Point3d

        Using docLock = doc.LockDocument
            Khoi_Tao_sxcad()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' === 5. Tạo và cấu hình dim style ===

                Khoi_Tao_Dim_Style(cl.Tylebanve)
                Dim offset_dim_1 As Double = cl.Tylebanve * 5
                Dim offset_dim_2 As Double = cl.Tylebanve * 2.5
                Dim Dientichthep As Double = offset_dim_2 / 300

                ' Despite the swapped variable names, mark "2" goes to the stirrup and "1" to the
                ' bars, the same as in bwn.
                Dim Meo_Layer As String = "2"
                Dim Meo_Layerdai As String = "1"
                ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt mặt cắt cột TRÒN..."})
                If SYS_GET_OUT2 = True Then Return

                've thep cot
                Dim Cx As Double = cl.Cx
                Dim SLCx As Integer = cl.SLCx

                Dim DK As Double = cl.DK
                Dim NorlazoVe As Double = cl.NorlazoVeThep
                Dim DKdai As Double = cl.DKDai
                Dim ADai As Double = cl.ADai
                ' Outline circle of diameter Cx, centred on pt, on layer LA_BT.
                Thep_DAI_tron(0, 0, Cx / 2, LA_BT, pt.X, pt.Y)
                ' Stirrup radius lies inside the cover. Cx = 500 with NorlazoVe = 30 gives 220.
                Dim Bankinh_Dai As Double = Cx / 2 - NorlazoVe
                ' Same count as for the rectangle: H = 3000 and ADai = 200 give 16 stirrups per
                ' element.
                Dim socay_Dai As Double = Math.Ceiling(cl.H / ADai) + 1
                ' The stirrup circle has radius Bankinh_Dai, and AddTH16_MB records socay_Dai
                ' pieces per element for it.
                AddTH16_MB(pt.X, pt.Y, 0, 0, Bankinh_Dai, "2", cl.TenCK, cl.SoLuongCK, cl.DKDai, socay_Dai, "MIVELIA.MBD.TCT.MC")
                Dim cdkb As Double = 0
                ' cdkb is the stagger flag and is sent as SoLe. cDTT picks the shape: 0 is
                ' straight, 1 is two anchored ends and 2 is one anchored end. It stays 1 when none
                ' of the three flags is set.
                Dim cDTT As Double = 1
                If cl.cDKBS = True Then
                    cdkb = 1
                Else
                    cdkb = 0
                End If
                If cl.ThepThang = True Then

                    cDTT = 0
                ElseIf cl.motdauneo = True Then
                    cDTT = 2
                ElseIf cl.haidauneo = True Then
                    cDTT = 1

                End If

                If cDTT = 0 Then '  Chọn thép thẳng
                    've thep cot
                    ThepThang_MatCatCot_Tron(pt, Cx, SLCx, DK, NorlazoVe, DKdai, Meo_Layerdai, cl.TenCK, cl.SoLuongCK, cl.H, cl.DKBS, cdkb, cl.Lnoi, "MIVELIA.MBD.TCT.MC")
                ElseIf cDTT = 1 Then '  Chọn thép hai đầu neo
                    've thep cot
                    ThepU_MatCatCot_Tron(pt, Cx, SLCx, DK, NorlazoVe, DKdai, Meo_Layerdai, cl.TenCK, cl.SoLuongCK, cl.H, cl.DKBS, cdkb, cl.Lnoi, cl.MocThep, "MIVELIA.MBD.TCT.MC")
                ElseIf cDTT = 2 Then '  Chọn thép một đầu neo
                    ThepL_MatCatCot_Tron(pt, Cx, SLCx, DK, NorlazoVe, DKdai, Meo_Layerdai, cl.TenCK, cl.SoLuongCK, cl.H, cl.DKBS, cdkb, cl.Lnoi, cl.MocThep, "MIVELIA.MBD.TCT.MC")
                End If
                ' Stirrup label. Its leader starts at the top of the stirrup circle (Cx/2 less
                ' cover), rises 2.5 text steps and then turns right, which is KyhieuThepXdata's
                ' rightward case.
                Dim CuocKH23 As String = "%%c" & DKdai & "a" & ADai

                ' dim thep

                KyhieuThepXdata(0, cl.Cx / 2 - cl.NorlazoVeThep, 0, cl.Cx / 2 + 2.5 * offset_dim_2, cl.Cx / 2 + 4.5 * offset_dim_2, cl.Cx / 2 + 2.5 * offset_dim_2, CuocKH23, Meo_Layer, offset_dim_2, pt.X, pt.Y)

                ' Bar 0 sits on the +X axis at Cx/2 less cover less half a bar. Cx/2 - xd lands
                ' the arrow 3 units inside that bar's centre. SLCx = 8 with DK = 20 labels
                ' "8%%c20".
                Dim xd As Double = cl.NorlazoVeThep + DK / 2 + 3
                Dim CuocKH2 As String = SLCx & "%%c" & DK
                ' ve them mui ten thep truoc
                KyhieuThepXdata(cl.Cx / 2 - xd, 0, cl.Cx / 2 + 5.5 * offset_dim_2, 0, cl.Cx / 2 + 5.5 * offset_dim_2, 0, CuocKH2, Meo_Layerdai, offset_dim_2, pt.X, pt.Y)
                ' 1. Dim dọc (bên trái cột)
                AddDimSXC(-cl.Cx / 2 - offset_dim_1, -cl.Cx / 2, -cl.Cx / 2 - offset_dim_1, cl.Cx / 2, -cl.Cx / 2 - 2 * offset_dim_1, 0, 90, pt.X, pt.Y, cl.Tylebanve)

                ' 2. Dim ngang (dưới cột)
                AddDimSXC(-Cx / 2, -Cx / 2 - offset_dim_1, Cx / 2, -Cx / 2 - offset_dim_1, 0, -Cx / 2 - 2 * offset_dim_1, 0, pt.X, pt.Y, cl.Tylebanve)
                ' === 13. Ghi tiêu đề ===

                Dim TieuDeMatCatCot As String = "%%uMẶT CẮT CỘT " & cl.TenCK & "(SL:" & cl.SoLuongCK & ")"
                ' Title is placed 300 units left of pt and is 1.2 times the height of the
                ' rectangular section's title.
                AddTextSXC(-300, -Cx / 2 - 2 * offset_dim_1 - 3 * offset_dim_2, TieuDeMatCatCot, offset_dim_2 * 1.2, LA_TEXT_MC, 0.7, 0, pt.X, pt.Y, False)

                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Places SoThanh bar blocks evenly on a circle inside the cover, and schedules each one as a
    ''' straight TH.2 bar. If a block definition is missing, it shows a message and adds nothing.
    ''' Errors are shown in a message box.
    ''' </summary>
    Sub ThepThang_MatCatCot_Tron(
        ByVal centerPt As Point3d,
        ByVal D_Cot As Double,
        ByVal SoThanh As Integer,
        ByVal Dk As Double,
        ByVal NorlazoVe As Double,
        ByVal DKDai As Double,
        ByVal KHThep As String,
        ByVal TenCK As String,
        ByVal SoLuongCK As Double,
        ByVal H As Double,
        ByVal DKBS As Double,
        ByVal SoLe As Double,
        ByVal Lnoi As Double,
        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MC"
    )
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' With staggering (SoLe = 1), odd bars use BLOCK.TC_1. Otherwise both ids resolve
                ' to BLOCK.TC, so every bar uses the same block.
                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC") ' block thép thẳng trên/cuối

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)

                ' When either block is missing, the sub returns before any bar is added, and the
                ' transaction is disposed without a commit.
                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                ' Radius of the circle through bar centres: half the diameter less cover and half
                ' a bar. D_Cot = 500, NorlazoVe = 30 and Dk = 20 give 210.
                Dim bankinh As Double = D_Cot / 2 - NorlazoVe - 0 - Dk / 2 ' Bán kính đường tròn đặt thép
                ' Angular step between bars. SoThanh = 8 gives π/4 (45°). Bar 0 is at angle 0 on
                ' the +X axis, and the count runs counterclockwise.
                Dim octhep As Double = 2 * Math.PI / SoThanh ' Góc phân đều

                For thepCounter = 0 To SoThanh - 1
                    Dim currentBlkId As ObjectId = If(thepCounter Mod 2 = 0, blockMainId, blockAltId)
                    Dim L2 As Double
                    Dim SH As String
                    Dim SoThanh2 As Double
                    Dim Dk1 As Double

                    ' Even-numbered bars keep height H, mark KHThep and diameter Dk. When
                    ' staggered, odd bars are lengthened by Lnoi bar diameters, get the mark
                    ' suffix "a" and use diameter DKBS. H = 3000, Lnoi = 40 and Dk = 20 give 3800.
                    ' With an odd SoThanh, the first and last bars are both even and so are of the
                    ' same kind.
                    If SoLe = 1 Then
                        SoThanh2 = SoThanh / 2
                        If thepCounter Mod 2 = 0 Then
                            L2 = H
                            SH = KHThep
                            Dk1 = Dk
                        Else
                            L2 = H + Lnoi * Dk
                            SH = KHThep & "a"
                            Dk1 = DKBS
                        End If
                    Else
                        L2 = H
                        SH = KHThep
                        SoThanh2 = SoThanh
                        Dk1 = Dk
                    End If

                    Dim goc As Double = octhep * thepCounter
                    Dim x As Double = centerPt.X + bankinh * Math.Cos(goc)
                    Dim y As Double = centerPt.Y + bankinh * Math.Sin(goc)
                    Dim pt3d As New Point3d(x, y, 0)

                    ' Block scale follows the main diameter only: Dk = 20 gives 1 and Dk = 25
                    ' gives 1.25. This holds even for odd bars scheduled at DKBS.
                    Dim blkRef As New BlockReference(pt3d, currentBlkId) With {
                        .ScaleFactors = New Scale3d(Dk / 20)
                    }
                    btr.AppendEntity(blkRef)
                    tr.AddNewlyCreatedDBObject(blkRef, True)
                    Dim dt As Tao_Thep.SteelInfor

                    ' A TH.2 record holds one straight length L2, which is also its total DAI. SLA
                    ' is one bar per position times SoLuongCK elements.
                    dt = New Tao_Thep.SteelInfor With {
                           .Block = "TH.2",
                           .L2 = L2,
                           .DAI = L2,
                           .CauKien = TenCK,
                           .SLA = SoLuongCK * 1,
                           .SH = SH,
                           .DK = Dk1,
                           .SL1 = 1
                        }
                    If dt.IsNN Then dt.SaveTo(blkRef)
                    ' The extra xdata tag (MIVELIA.MBD.TCT.MC by default) is added with an empty
                    ' value.
                    If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same circular layout, staggering and block choice as ThepThang_MatCatCot_Tron, but each bar
    ''' is scheduled as TH.9 with a hook of length Moc at both ends.
    ''' </summary>
    Sub ThepU_MatCatCot_Tron(
        ByVal centerPt As Point3d,
        ByVal D_Cot As Double,
        ByVal SoThanh As Integer,
        ByVal Dk As Double,
        ByVal NorlazoVe As Double,
        ByVal DKDai As Double,
        ByVal KHThep As String,
        ByVal TenCK As String,
        ByVal SoLuongCK As Double,
        ByVal H As Double,
        ByVal DKBS As Double,
        ByVal SoLe As Double,
        ByVal Lnoi As Double,
        ByVal Moc As Double,
        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MC"
    )
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC") ' block thép thẳng trên/cuối

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)

                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                Dim bankinh As Double = D_Cot / 2 - NorlazoVe - 0 - Dk / 2 ' Bán kính đường tròn đặt thép
                Dim octhep As Double = 2 * Math.PI / SoThanh ' Góc phân đều

                For thepCounter = 0 To SoThanh - 1
                    Dim currentBlkId As ObjectId = If(thepCounter Mod 2 = 0, blockMainId, blockAltId)
                    Dim L2 As Double
                    Dim SH As String
                    Dim SoThanh2 As Double
                    Dim Dk1 As Double

                    If SoLe = 1 Then
                        SoThanh2 = SoThanh / 2
                        If thepCounter Mod 2 = 0 Then
                            L2 = H
                            SH = KHThep
                            Dk1 = Dk
                        Else
                            L2 = H + Lnoi * Dk
                            SH = KHThep & "a"
                            Dk1 = DKBS
                        End If
                    Else
                        L2 = H
                        SH = KHThep
                        SoThanh2 = SoThanh
                        Dk1 = Dk
                    End If

                    Dim goc As Double = octhep * thepCounter
                    Dim x As Double = centerPt.X + bankinh * Math.Cos(goc)
                    Dim y As Double = centerPt.Y + bankinh * Math.Sin(goc)
                    Dim pt3d As New Point3d(x, y, 0)

                    Dim blkRef As New BlockReference(pt3d, currentBlkId) With {
                        .ScaleFactors = New Scale3d(Dk / 20)
                    }
                    btr.AppendEntity(blkRef)
                    tr.AddNewlyCreatedDBObject(blkRef, True)
                    Dim dt As Tao_Thep.SteelInfor

                    ' The total length adds both hooks: Moc = 200 and L2 = 3000 give DAI = 3400.
                    dt = New Tao_Thep.SteelInfor With {
                           .Block = "TH.9",
                           .L1 = Moc,
                           .L2 = L2,
                           .L3 = Moc,
                           .DAI = Moc + L2 + Moc,
                           .CauKien = TenCK,
                           .SLA = SoLuongCK * 1,
                           .SH = SH,
                           .DK = Dk1,
                           .SL1 = 1
                        }
                    If dt.IsNN Then dt.SaveTo(blkRef)
                    If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same circular layout and staggering as ThepThang_MatCatCot_Tron, but each bar is scheduled
    ''' as TH.6 with one hook of length Moc.
    ''' </summary>
    Sub ThepL_MatCatCot_Tron(
        ByVal centerPt As Point3d,
        ByVal D_Cot As Double,
        ByVal SoThanh As Integer,
        ByVal Dk As Double,
        ByVal NorlazoVe As Double,
        ByVal DKDai As Double,
        ByVal KHThep As String,
        ByVal TenCK As String,
        ByVal SoLuongCK As Double,
        ByVal H As Double,
        ByVal DKBS As Double,
        ByVal SoLe As Double,
        ByVal Lnoi As Double,
        ByVal Moc As Double,
        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MC"
    )
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC") ' block thép thẳng trên/cuối

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)

                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                Dim bankinh As Double = D_Cot / 2 - NorlazoVe - 0 - Dk / 2 ' Bán kính đường tròn đặt thép
                Dim octhep As Double = 2 * Math.PI / SoThanh ' Góc phân đều

                For thepCounter = 0 To SoThanh - 1
                    Dim currentBlkId As ObjectId = If(thepCounter Mod 2 = 0, blockMainId, blockAltId)
                    Dim L2 As Double
                    Dim SH As String
                    Dim SoThanh2 As Double
                    Dim Dk1 As Double

                    If SoLe = 1 Then
                        SoThanh2 = SoThanh / 2
                        If thepCounter Mod 2 = 0 Then
                            L2 = H
                            SH = KHThep
                            Dk1 = Dk
                        Else
                            L2 = H + Lnoi * Dk
                            SH = KHThep & "a"
                            Dk1 = DKBS
                        End If
                    Else
                        L2 = H
                        SH = KHThep
                        SoThanh2 = SoThanh
                        Dk1 = Dk
                    End If

                    Dim goc As Double = octhep * thepCounter
                    Dim x As Double = centerPt.X + bankinh * Math.Cos(goc)
                    Dim y As Double = centerPt.Y + bankinh * Math.Sin(goc)
                    Dim pt3d As New Point3d(x, y, 0)

                    Dim blkRef As New BlockReference(pt3d, currentBlkId) With {
                        .ScaleFactors = New Scale3d(Dk / 20)
                    }
                    btr.AppendEntity(blkRef)
                    tr.AddNewlyCreatedDBObject(blkRef, True)
                    Dim dt As Tao_Thep.SteelInfor

                    ' Only one hook is added: Moc = 200 with a staggered L2 of 3800 gives DAI =
                    ' 4000.
                    dt = New Tao_Thep.SteelInfor With {
                           .Block = "TH.6",
                           .L1 = Moc,
                           .L2 = L2,
                           .DAI = Moc + L2,
                           .CauKien = TenCK,
                           .SLA = SoLuongCK * 1,
                           .SH = SH,
                           .DK = Dk1,
                           .SL1 = 1
                        }
                    If dt.IsNN Then dt.SaveTo(blkRef)
                    If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Draws a bar-mark callout: a three-point leader, a circle at the end holding TextKyHieu, and
    ''' the note TextNoiDung beside it. Every coordinate is relative to (x0, y0). The direction of
    ''' the last leg, from (x2, y2) to (x3, y3), decides where the circle and the note go.
    ''' </summary>
    Sub KyhieuThepXdata(ByVal x1 As Double, ByVal y1 As Double, _
                            ByVal x2 As Double, ByVal y2 As Double, _
                            ByVal x3 As Double, ByVal y3 As Double, _
                            ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal caoTextGhiChu As Double, ByVal x0 As Double, ByVal y0 As Double, Optional ByVal Id As ObjectId = Nothing)
        Dim dtx1 As Double, dty1 As Double, dtx2 As Double, dty2 As Double, _quay As Double
        ' Rightward case, which also covers a zero-length leg. The circle centre sits one text
        ' height beyond the end, and the note starts 4.5 heights back and h/4.5 above. With h =
        ' 50, that is 50 right for the circle and 225 left, 11.1 up for the note. The left case
        ' mirrors this with the note half a height right. The up and down cases do the same along
        ' Y with rotation value 90. A slanted leg matches no case, so every offset stays 0.
        If x3 >= x2 AndAlso y3 = y2 Then
            dtx1 = caoTextGhiChu : dty1 = 0 : dtx2 = -4.5 * caoTextGhiChu : dty2 = caoTextGhiChu / 4.5
            _quay = 0
        ElseIf x3 < x2 AndAlso y3 = y2 Then
            dtx1 = -caoTextGhiChu : dty1 = 0 : dtx2 = 0.5 * caoTextGhiChu : dty2 = caoTextGhiChu / 4.5
            _quay = 0
        ElseIf y3 > y2 AndAlso x3 = x2 Then
            dtx1 = 0 : dty1 = caoTextGhiChu : dtx2 = -caoTextGhiChu / 4.5 : dty2 = -4.5 * caoTextGhiChu
            _quay = 90
        ElseIf y3 < y2 AndAlso x3 = x2 Then
            dtx1 = 0 : dty1 = -caoTextGhiChu : dtx2 = -caoTextGhiChu / 4.5 : dty2 = 0.5 * caoTextGhiChu
            _quay = 90
        End If
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tran As Transaction = db.TransactionManager.StartTransaction()
                Dim BlockModelSpace As BlockTableRecord = DirectCast(tran.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForWrite), BlockTableRecord)
                Dim dimTab As DimStyleTable = DirectCast(tran.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                ' The SDIM25 dimension style and STEXT text style are used when they exist.
                ' Otherwise ObjectId.Null is passed on.
                Dim dimId As ObjectId = If(dimTab.Has("SDIM25"), dimTab("SDIM25"), ObjectId.Null)
                Dim textTab As TextStyleTable = DirectCast(tran.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                Dim textID As ObjectId = If(textTab.Has("STEXT"), textTab("STEXT"), ObjectId.Null)
                cls_ChenThep.AddLeader_Fa(BlockModelSpace, tran, x1 + x0, y1 + y0, x2 + x0, y2 + y0, x3 + x0, y3 + y0, dimId)
                ' The circle radius equals the text height, and the circle shares its centre with
                ' the mark text. Id goes to the circle and both texts, each text with its own tag
                ' string.
                cls_ChenThep.AddCircle_Fa_Xdata(BlockModelSpace, tran, x3 + dtx1 + x0, y3 + dty1 + y0, caoTextGhiChu, Id)
                cls_ChenThep.AddTextMID_Fa_Xdata(BlockModelSpace, tran, TextKyHieu, x3 + dtx1 + x0, y3 + dty1 + y0, textID, caoTextGhiChu, Id, "SH")
                cls_ChenThep.AddText_Fa_Xdata(BlockModelSpace, tran, TextNoiDung, x3 + dtx2 + x0, y3 + dty2 + y0, textID, _quay, caoTextGhiChu, Id, "1SL1DK")

                tran.Commit()
            End Using
        Catch ex As System.Exception
            ' Any failure is reported on the command line, and the transaction is not committed.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Lỗi: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sorts the two corners, insets them to the bar centres, and passes the inner rectangle to the
    ''' array routine for LoaiThep: 0 is TH.2, 1 is TH.9 and 2 is TH.6. Any other value draws
    ''' nothing. SoLe is passed through as the stagger flag, and the function returns ObjectId.Null.
    ''' </summary>
    Function ThepTron_MatCatCot(StartP As Point3d, EndP As Point3d, ByVal TenCK As String, ByVal KHThep As String, ByVal SLCK As Double, ByVal H As Double, LoaiThep As Double, ByVal DK As Double, ByVal DKBS As Double, SoLe As Double, ByVal SLX As Double, ByVal SLY As Double, ByVal A As Double, ByVal bv As Double, ByVal MocThep As Double, ByVal Lnoi As Double) As ObjectId
        Dim Thep_Tron As ObjectId = ObjectId.Null
        Using docLock = EDs.DOC.LockDocument()
            '----------------------------------------TRÍ TOẠ ĐỘ TÂM CỘT---------------------------------------
            Dim CT_x As Double = Point3d.Origin.X
            ' The origin's coordinates are 0, so the positions below are the lower-left corner
            ' plus the inset.
            Dim CT_y As Double = Point3d.Origin.Y

            Dim P1x As Double = StartP.X
            Dim P1y As Double = StartP.Y
            Dim P2x As Double = EndP.X
            Dim P2y As Double = EndP.Y
            Dim t As Double
            ' After the swaps, (P1x, P1y) is the lower-left corner and (P2x, P2y) the upper-right,
            ' whichever order the points came in.
            If P2x < P1x Then
                t = P1x
                P1x = P2x
                P2x = t
            End If
            If P2y < P1y Then
                t = P1y
                P1y = P2y
                P2y = t
            End If

            ' Block scale is relative to a bar diameter of 20: DK = 25 gives 1.25.
            Dim dk1 As Double = DK / 20
            ' Inset from the outline to the bar centres is cover, plus half a bar, plus 3. With bv
            ' = 30 and DK = 20 that is 43, so a 400 by 300 outline leaves Cdai = 314 and Cngan =
            ' 214.
            Dim lm_thep As Double = bv + DK / 2 + 3
            Dim Cdai As Double = P2x - P1x - 2 * lm_thep
            Dim Cngan As Double = P2y - P1y - 2 * lm_thep

            If LoaiThep = 0 Then 'Thẳng
                AddTH2_MB_ARRAY_SC(CT_x + P1x + lm_thep, CT_y + P1y + lm_thep, H, Cdai, Cngan, TenCK, SLCK, SLX, SLY, KHThep, DK, DKBS, 1, dk1, SoLe, Lnoi, "MIVELIA.MBD.TCT.MC")
            ElseIf LoaiThep = 1 Then 'Hai đầu neo
                AddTH9_MB_ARRAY_SC(CT_x + P1x + lm_thep, CT_y + P1y + lm_thep, MocThep, H, MocThep, Cdai, Cngan, TenCK, SLCK, SLX, SLY, KHThep, DK, DKBS, 1, dk1, SoLe, Lnoi, "MIVELIA.MBD.TCT.MC")
            ElseIf LoaiThep = 2 Then 'Một đầu neo
                AddTH6_MB_ARRAY_SC(CT_x + P1x + lm_thep, CT_y + P1y + lm_thep, MocThep, H, Cdai, Cngan, TenCK, SLCK, SLX, SLY, KHThep, DK, DKBS, 1, dk1, SoLe, Lnoi, "MIVELIA.MBD.TCT.MC")

            End If

        End Using
        Return Thep_Tron
    End Function

    ''' <summary>
    ''' Lays an SLX by SLY grid of bar blocks from corner (x0, y0) across spans Lx and Ly, keeps
    ''' only the perimeter, and schedules each bar as TH.2. If a block definition is missing, it
    ''' shows a message and adds nothing.
    ''' </summary>
    Sub AddTH2_MB_ARRAY_SC(x0 As Double, y0 As Double, L As Double, Lx As Double, Ly As Double, TENCK As String, SLCK As Double, SLX As Integer, SLY As Integer, SH As String, DK As Double, DKBS As Double, SL As Double, scale As Double, SoLe As Double, ByVal Lnoi As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)
                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                ' Each span is split into SLX - 1 gaps: Lx = 314 with SLX = 4 gives 104.67. Each
                ' side needs at least two bars.
                Dim spacingX As Double = Lx / (SLX - 1)
                Dim spacingY As Double = Ly / (SLY - 1)
                Dim D_dungTuDat As New List(Of ObjectId)
                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        ' The parity of i + j alternates like a checkerboard, so neighbouring bars
                        ' along each side differ in block, length and mark when staggering is on.
                        Dim currentBlkId As ObjectId = If((i + j) Mod 2 = 0, blockMainId, blockAltId)

                        Dim L2 As Double
                        Dim Dk1 As Double
                        Dim SH1 As String
                        Dim SLThep As Double
                        If SoLe = 1 Then
                            ' SLThep counts the perimeter bars, and with staggering each of the
                            ' two kinds counts half. SLX = 4 and SLY = 3 give 10, or 5 each.
                            SLThep = ((SLX + SLY) * 2 - 4) / 2
                            If (i + j) Mod 2 = 0 Then
                                L2 = L
                                SH1 = SH
                                Dk1 = DK
                            Else

                                L2 = L + Lnoi * DK
                                SH1 = SH & "a"
                                Dk1 = DKBS
                            End If
                        Else
                            L2 = L
                            SH1 = SH
                            SLThep = (SLX + SLY) * 2 - 4
                            Dk1 = DK

                        End If

                        ' The grid point is the bar centre, and the block is inserted there.
                        Dim pt3d As New Point3d(x0 + i * spacingX, y0 + j * spacingY, 0)
                        Dim blkRef As New BlockReference(pt3d, currentBlkId)
                        blkRef.ScaleFactors = New Scale3d(scale)
                        btr.AppendEntity(blkRef)
                        tr.AddNewlyCreatedDBObject(blkRef, True)

                        Dim dt As Tao_Thep.SteelInfor
                        dt = New Tao_Thep.SteelInfor With {
                       .Block = "TH.2",
                       .L2 = L2,
                       .DAI = L2,
                       .CauKien = TenCK,
                       .SLA = SLCK * SL,
                       .SH = SH1,
                       .DK = Dk1,
                       .SL1 = SL
                    }
                        If dt.IsNN Then dt.SaveTo(blkRef)
                        If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                        ' The perimeter count is stored under sxCAD.SLXY, followed by a second
                        ' value of 0.
                        Xdatas.AddXdata(blkRef, "sxCAD.SLXY", SLThep, 0)

                        ' Interior cells (i from 1 to SLX-2, j from 1 to SLY-2) are collected for
                        ' erasing. A 4 by 3 grid has 12 cells and 2 interior ones, which leaves 10
                        ' bars and matches SLThep.
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            D_dungTuDat.Add(blkRef.ObjectId)
                        End If
                    Next
                Next

                ' Xoá block bên trong
                For Each blkId In D_dungTuDat
                    ' Interior blocks are erased only after both loops finish, within the same
                    ' transaction, so they are gone once it commits.
                    Dim obj As DBObject = tr.GetObject(blkId, OpenMode.ForWrite)
                    obj.Erase()
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
    ''' <summary>
    ''' Same grid, checkerboard staggering and interior erasing as AddTH2_MB_ARRAY_SC. Each bar is
    ''' scheduled as TH.9 with hooks L1 and L3, and DAI = L1 + L2sua + L3.
    ''' </summary>
    Sub AddTH9_MB_ARRAY_SC(x0 As Double, y0 As Double, L1 As Double, L2 As Double, L3 As Double, Lx As Double, Ly As Double, TENCK As String, SLCK As Double, SLX As Integer, SLY As Integer, SH As String, DK As Double, DKBS As Double, SL As Double, scale As Double, SoLe As Double, ByVal Lnoi As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)
                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                Dim spacingX As Double = Lx / (SLX - 1) ' Khoảng cách giữa các block
                Dim spacingY As Double = Ly / (SLY - 1) ' Khoảng cách giữa các block
                Dim D_dungTuDat As New List(Of ObjectId)
                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        Dim currentBlkId As ObjectId = If((i + j) Mod 2 = 0, blockMainId, blockAltId)

                        Dim L2sua As Double
                        Dim Dk1 As Double
                        Dim SH1 As String
                        Dim SLThep As Double
                        If SoLe = 1 Then
                            SLThep = ((SLX + SLY) * 2 - 4) / 2
                            If (i + j) Mod 2 = 0 Then
                                L2sua = L2
                                SH1 = SH
                                Dk1 = DK
                            Else
                                L2sua = L2 + Lnoi * DK
                                SH1 = SH & "a"
                                Dk1 = DKBS
                            End If
                        Else
                            L2sua = L2
                            SH1 = SH
                            SLThep = (SLX + SLY) * 2 - 4
                            Dk1 = DK

                        End If

                        Dim pt3d As New Point3d(x0 + i * spacingX, y0 + j * spacingY, 0)
                        Dim blkRef As New BlockReference(pt3d, currentBlkId)
                        blkRef.ScaleFactors = New Scale3d(scale)
                        btr.AppendEntity(blkRef)
                        tr.AddNewlyCreatedDBObject(blkRef, True)

                        Dim dt As Tao_Thep.SteelInfor
                        ' L1 = 200, a staggered L2sua of 3800 and L3 = 200 give DAI = 4200.
                        dt = New Tao_Thep.SteelInfor With {
                       .Block = "TH.9",
                       .L1 = L1,
                       .L2 = L2sua,
                       .L3 = L3,
                       .DAI = L1 + L2sua + L3,
                       .CauKien = TenCK,
                       .SLA = SLCK * SL,
                       .SH = SH1,
                       .DK = Dk1,
                       .SL1 = SL
                    }
                        If dt.IsNN Then dt.SaveTo(blkRef)
                        If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                        Xdatas.AddXdata(blkRef, "sxCAD.SLXY", SLThep, 0)
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            D_dungTuDat.Add(blkRef.ObjectId)
                        End If
                    Next
                Next

                ' Xoá block bên trong
                For Each blkId In D_dungTuDat
                    Dim obj As DBObject = tr.GetObject(blkId, OpenMode.ForWrite)
                    obj.Erase()
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
    ''' <summary>
    ''' Same grid, staggering and interior erasing as AddTH2_MB_ARRAY_SC. Each bar is scheduled as
    ''' TH.6 with one hook L1, and DAI = L1 + L2sua.
    ''' </summary>
    Sub AddTH6_MB_ARRAY_SC(x0 As Double, y0 As Double, L1 As Double, L2 As Double, Lx As Double, Ly As Double, TENCK As String, SLCK As Double, SLX As Integer, SLY As Integer, SH As String, DK As Double, DKBS As Double, SL As Double, scale As Double, SoLe As Double, ByVal Lnoi As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blockMainId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blockAltId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkName, Tbls.TBType.Block)
                If blockMainId = ObjectId.Null Or blockAltId = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Return
                End If

                Dim spacingX As Double = Lx / (SLX - 1) ' Khoảng cách giữa các block
                Dim spacingY As Double = Ly / (SLY - 1) ' Khoảng cách giữa các block
                Dim D_dungTuDat As New List(Of ObjectId)
                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        Dim currentBlkId As ObjectId = If((i + j) Mod 2 = 0, blockMainId, blockAltId)

                        Dim L2sua As Double
                        Dim Dk1 As Double
                        Dim SH1 As String
                        Dim SLThep As Double
                        If SoLe = 1 Then
                            SLThep = ((SLX + SLY) * 2 - 4) / 2
                            If (i + j) Mod 2 = 0 Then
                                L2sua = L2
                                SH1 = SH
                                Dk1 = DK
                            Else
                                L2sua = L2 + Lnoi * DK
                                SH1 = SH & "a"
                                Dk1 = DKBS
                            End If
                        Else
                            L2sua = L2
                            SH1 = SH
                            SLThep = (SLX + SLY) * 2 - 4
                            Dk1 = DK

                        End If

                        Dim pt3d As New Point3d(x0 + i * spacingX, y0 + j * spacingY, 0)
                        Dim blkRef As New BlockReference(pt3d, currentBlkId)
                        blkRef.ScaleFactors = New Scale3d(scale)
                        btr.AppendEntity(blkRef)
                        tr.AddNewlyCreatedDBObject(blkRef, True)

                        Dim dt As Tao_Thep.SteelInfor
                        dt = New Tao_Thep.SteelInfor With {
                       .Block = "TH.6",
                       .L1 = L1,
                       .L2 = L2sua,
                       .DAI = L1 + L2sua,
                       .CauKien = TenCK,
                       .SLA = SLCK * SL,
                       .SH = SH1,
                       .DK = Dk1,
                       .SL1 = SL
                    }
                        If dt.IsNN Then dt.SaveTo(blkRef)
                        If xmb.IsNN Then Xdatas.AddXdata(blkRef, xmb, "")
                        Xdatas.AddXdata(blkRef, "sxCAD.SLXY", SLThep, 0)
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            D_dungTuDat.Add(blkRef.ObjectId)
                        End If
                    Next
                Next

                ' Xoá block bên trong
                For Each blkId In D_dungTuDat
                    Dim obj As DBObject = tr.GetObject(blkId, OpenMode.ForWrite)
                    obj.Erase()
                Next

                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one plain circle on the given layer, centred at (x1 + x0, y1 + y0). Any exception is
    ''' caught with no message, so a failure simply draws nothing.
    ''' </summary>
    Sub Thep_DAI_tron(ByVal x1 As Double, ByVal y1 As Double, ByVal Bankinh As Double, ByVal Layer As String, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim vongTron As New Circle()
                vongTron.SetDatabaseDefaults()
                vongTron.Center = New Point3d(x1 + x0, y1 + y0, 0)
                vongTron.Radius = Bankinh
                vongTron.Layer = Layer
                btr.AppendEntity(vongTron)
                tr.AddNewlyCreatedDBObject(vongTron, True)

                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws a circular stirrup on the LA_TD() layer and schedules it as TH.16. D is twice R, and
    ''' SLA is SL pieces per element times SLCK elements.
    ''' </summary>
    Sub AddTH16_MB(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal R As Double, ByVal SH As String, ByVal TENCK As String, ByVal SLCK As Double, DK As Double, ByVal SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim vongTron As New Circle()
                vongTron.SetDatabaseDefaults()
                vongTron.Center = New Point3d(x1 + x0, y1 + y0, 0)
                vongTron.Radius = R
                vongTron.Layer = LA_TD()
                btr.AppendEntity(vongTron)
                tr.AddNewlyCreatedDBObject(vongTron, True)
                ' Hook allowance by stirrup diameter: 6 gives 50, 8 gives 60, 10 gives 80, and any
                ' other diameter gives 100.
                Dim M As Double
                If DK = 6 Then
                    M = 50
                ElseIf DK = 8 Then
                    M = 60
                ElseIf DK = 10 Then
                    M = 80
                Else
                    M = 100
                End If
                ' Length is the circumference rounded to whole units, plus two hooks. R = 220
                ' gives 1382.3, rounded to 1382. With DK = 8, DAI = 1382 + 120 = 1502.
                Dim dai As Double = Math.PI * 2 * R
                dai = Math.Round(dai, 0)
                Dim dt As Tao_Thep.SteelInfor
                dt = New Tao_Thep.SteelInfor With {
                    .Block = "TH.16",
                    .D = R * 2,
                    .M = M,
                    .DAI = dai + (2 * M),
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                If dt.IsNN Then dt.SaveTo(vongTron)
                If xmb.IsNN Then Xdatas.AddXdata(vongTron, xmb, "")
                tr.Commit()

            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ đai tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
End Module
