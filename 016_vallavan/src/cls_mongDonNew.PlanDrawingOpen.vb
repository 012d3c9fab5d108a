' Draws the plan view of one pad footing into the active AutoCAD document while holding a document
' lock. It draws the footing and lean-concrete pad as tagged solids, then the column starter bars
' and their stirrup, the axis lines and dimension chains, the bottom mesh bars with their labels,
' the A/B section markers and the title. Every point is computed relative to the footing's
' lower-left corner and passed with (x0, y0) to helpers that offset it. The returned ObjectId is
' the Null value it starts with.
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Partial Public Class cls_mongDonNew
    ''' <summary>
    ''' Lengths are in drawing units. Flag-style arguments such as NhaCongNghiep and NoiThepSoLe are
    ''' tested against 1.
    ''' </summary>
    Public Shared Function VeMongMB_Open(ByVal x0 As Double, _
                          ByVal y0 As Double, _
                          TenCK As String, _
                          ByVal SLMong As Double, _
                          ByVal LoaiMong As Double, _
                          ByVal Xm As Double, _
                          ByVal Ym As Double, _
                          ByVal Xccot As Double, _
                          ByVal Yccot As Double, _
                          ByVal Xc As Double, _
                          ByVal Yc As Double, _
                          ByVal Hcom As Double, _
                          ByVal Hcm As Double, _
                          ByVal Hdm As Double, _
                          ByVal Xcc As Double, _
                          ByVal ycc As Double, _
                          ByVal X1 As Double, _
                          ByVal Y1 As Double, _
                          ByVal CDN As Double, _
                          ByVal CDTN As Double, _
                          ByVal Giang As Double, _
                          ByVal CDG As Double, _
                          ByVal Hg As Double, _
                          ByVal btl As Double, _
                          ByVal HaiLopThep As Double, _
                          ByVal NoiThepSoLe As Double, _
                          ByVal bv As Double, _
                          ByVal NhaCongNghiep As Double, _
                          ByVal ThepDeCoNeo As Double, _
                          ByVal ThepDuoiX As Double,
                          ByVal bvc As Double, _
                          ByVal MongCuTram As Double, _
                          ByVal Lcu As Double, _
                          ByVal DKcu As Double, _
                          ByVal MatdoCu As Double, _
                          ByVal DayDemCat As Double, _
                          ByVal MongDemCat As Double, _
                          ByVal SLfaCX As Double, ByVal SLfaCY As Double, ByVal DKfaC As Double, _
                          ByVal DKdai As Double, ByVal Adai As Double, _
                          ByVal DKfaX As Double, ByVal DKfaY As Double, _
                          ByVal aFAx As Double, ByVal aFAy As Double) As AcDb.ObjectId
        Dim objId As AcDb.ObjectId = AcDb.ObjectId.Null
        ' All four lean-concrete margins equal btl. They are written into the block name and gate
        ' the margin dimensions further down.
        Dim BT1 As Double = btl
        Dim BT2 As Double = btl
        Dim BT3 As Double = btl
        Dim BT4 As Double = btl
        Using EDs.DOC.LockDocument

            ' Joins the inputs with "$" in a fixed order to form the name passed to HinhMongDon.
            ' Reordering or adding fields changes that name; SLMong is not included.
            Dim TEN_BL As String = TenCK & "$" & LoaiMong & "$" & Xm & "$" & Ym & "$" & Xccot & "$" & Yccot & "$" & Xc & "$" & Yc & "$" & Hcom & "$" & Hcm & "$" & Hdm & "$" & Xcc & "$" & ycc & "$" & X1 & "$" & Y1 & "$" & CDN & "$" & CDTN & "$" & Giang & "$" & CDG & "$" & Hg & "$" & btl & "$" & HaiLopThep & "$" & SLfaCX & "$" & SLfaCY & "$" & DKfaC & "$" & DKdai & "$" & Adai & "$" & DKfaX & "$" & DKfaY & "$" & aFAx & "$" & aFAy & "$" & BT1 & "$" & BT2 & "$" & BT3 & "$" & BT4 & "$" & bv & "$" & NoiThepSoLe & "$" & NhaCongNghiep & "$" & ThepDeCoNeo & "$" & ThepDuoiX & "$" & bvc & "$" & MongCuTram & "$" & Lcu & "$" & DKcu & "$" & MatdoCu & "$" & DayDemCat & "$" & MongDemCat
            ' Splits the plan width into three segments: offset X1, neck width Xccot, and the
            ' remainder, so the segments always sum to Xm. For example, Xm=2000, X1=800 and
            ' Xccot=400 give Xm3=800. The Y split works the same way.
            Dim Xm1 As Double = X1
            Dim Xm2 As Double = Xccot
            Dim Xm3 As Double = Xm - X1 - Xccot
            Dim Ym1 As Double = Y1
            Dim Ym2 As Double = Yccot
            Dim Ym3 As Double = Ym - Y1 - Yccot
            ' The three heights are added together later to give the total depth used for bar
            ' counts and bar lengths.
            Dim Do1 As Double = Hdm
            Dim Do2 As Double = Hcm
            Dim Do3 As Double = Hcom
            Dim SoChanMD As Double = SLMong
            Dim SL1Khoi As Double = SLMong
            Dim LoaiKhoi As String = "VMD"
            Dim HVM As Double = SLMong
            Dim b1 As Double = 50
            Dim kv1 As Double = 50
            Dim b2 As Double = 50
            Dim kv2 As Double = 50
            cmd_Khoi3D.HinhMongDon(x0, y0, TEN_BL, LA_BT, Ym1, Ym2, Ym3, Xm1, Xm2, Xm3, Do1, Do2, Do3, b1, kv1, b2, kv2, "MB", Khoi3dMongDon, HVM, SL1Khoi * HVM, TenCK, SoChanMD)
            ' The lean-concrete rectangle starts BT1/BT3 left of and below the footing corner and
            ' is enlarged by all four margins. Like HinhMongDon, it takes the Y extent before the
            ' X extent, and its thickness is btl.
            cmd_Khoi3D.HinhHopChuNhat(x0 - BT1, y0 - BT3, "", LA_KHAC, BT3 + Ym1 + Ym2 + Ym3 + BT4, BT1 + Xm1 + Xm2 + Xm3 + BT2, btl, "MB", Khoi3dBeTongLot, HVM, SL1Khoi * HVM, TenCK, SoChanMD)

            ' The column section Xc is centred in the neck Xm2 and then inset by cover bvc. For
            ' example, Xm1=800, Xm2=400, Xc=300 and bvc=25 give X0ct=875 and X1ct=1125.
            Dim X0ct As Double = Xm1 + (Xm2 - Xc) / 2 + bvc
            Dim X1ct As Double = Xm1 + Xm2 - (Xm2 - Xc) / 2 - bvc
            Dim Y0ct As Double = Ym1 + (Ym2 - Yc) / 2 + bvc
            Dim Y1ct As Double = Ym1 + Ym2 - (Ym2 - Yc) / 2 - bvc
            ' Stirrup count is the depth less cover and 150, divided by the spacing, rounded up,
            ' plus one. For example, depth 1200, bvc=25 and Adai=200 give ceil(5.125)+1=7.
            Dim SoLuongFaD As Double = Math.Ceiling((Do1 + Do2 + Do3 - bvc - 150) / Adai) + 1
            AddTH14(x0, y0, X0ct, Y0ct, X1ct, Y1ct, 0, TenCK, SoChanMD, "4", DKdai, SoLuongFaD, "MIVELIA.MBD.TCT.MB")

            ' Bar centres sit Lthep inside the cage line. Lthep is also subtracted twice from the
            ' starter-bar length.
            Dim Lthep As Double = 15
            '*****************NOI THEP**********************************
            Dim DS As Double
            Dim DS2 As Double
            Dim LoaiTH3MD As String = "3"
            ' DS is the starter-bar length: total depth minus cover bv and 2*Lthep, plus 10.
            ' Outside the industrial case, one anchorage length, rounded Neo_thep_MD*DKfaC, is
            ' added. With staggered splices, DS2 carries twice that anchorage and the mark becomes
            ' "3a", so DS2 exceeds DS by one rounded anchorage length.
            If NhaCongNghiep = 1 Then 'neu la nha cong nghiep quyet dinh thep ko noi su dung
                DS = -bv - 2 * Lthep + 10 + Do1 + Do2 + Do3
                DS2 = DS
            Else
                If NoiThepSoLe = 1 Then
                    DS = -bv - 2 * Lthep + 10 + Do1 + Do2 + Do3 + Math.Round(Neo_thep_MD * DKfaC, 0)
                    DS2 = -bv - 2 * Lthep + 10 + Do1 + Do2 + Do3 + 2 * Math.Round(Neo_thep_MD * DKfaC, 0)
                    LoaiTH3MD = "3a"
                Else
                    DS = -bv - 2 * Lthep + 10 + Do1 + Do2 + Do3 + Math.Round(Neo_thep_MD * DKfaC, 0)
                    DS2 = DS
                    LoaiTH3MD = "3"
                End If
            End If
            '******************chan cot X***********************
            Dim SLchanX As Double = (SLfaCX - 0) / 2
            Dim KX As Double = (Xc - 2 * bvc - 2 * Lthep) / (SLchanX - 1)
            For i As Integer = 1 To SLchanX - 2
                Dim KCtX As Double = i * KX
                AddTH6MB(x0 + X0ct + Lthep + KCtX, y0 + Y0ct + Lthep, thep_chan_Cot_MD, DS2, TenCK, SL1Khoi, LoaiTH3MD, DKfaC, 1, "MIVELIA.MBD.TCT.MC")
            Next
            ' On the Y faces, four is added before halving. For example, SLfaCY=4 gives 4 bars per
            ' face, two of them intermediate.
            Dim SLchanY As Double = (SLfaCY + 4) / 2
            Dim KY As Double = (Yc - 2 * bvc - 2 * Lthep) / (SLchanY - 1)
            For i As Integer = 1 To SLchanY - 2
                Dim KCtY As Double = i * KY
                AddTH6MB(x0 + X0ct + Lthep, y0 + Y0ct + Lthep + KCtY, thep_chan_Cot_MD, DS2, TenCK, SL1Khoi, LoaiTH3MD, DKfaC, 1, "MIVELIA.MBD.TCT.MC")
            Next

            '*******************************************************
            Dim SLct As Double = 2
            ' With SLct=2 the spacing is the whole clear span, so i and j each take 0 and 1 and
            ' the loop places exactly the four corner bars.
            Dim KcotX As Double = (Xc - 2 * bvc - 2 * Lthep) / (SLct - 1)
            Dim KcotY As Double = (Yc - 2 * bvc - 2 * Lthep) / (SLct - 1)
            For i As Integer = 0 To SLct - 1
                For j As Integer = 0 To SLct - 1
                    Dim KCtX As Double = i * KcotX
                    Dim KCtY As Double = j * KcotY
                    Dim ds1 As Double
                    Dim LoaiTH3a As String
                    ' For staggered splices, only the upper row (j=1) gets the longer DS2 and mark
                    ' "3a". The lower corners keep DS and mark "3".
                    If NoiThepSoLe = 1 AndAlso j = 1 Then
                        ds1 = DS2
                        LoaiTH3a = "3a"
                    Else
                        ds1 = DS
                        LoaiTH3a = "3"
                    End If
                    AddTH6MB(x0 + X0ct + Lthep + KCtX, y0 + Y0ct + Lthep + KCtY, thep_chan_Cot_MD, ds1, TenCK, SL1Khoi, LoaiTH3a, DKfaC, 1, "MIVELIA.MBD.TCT.MC")
                Next
            Next
            '******************************************
            For i As Integer = 1 To SLchanX - 2
                Dim KCtX As Double = i * KX
                AddTH6MB(x0 + X0ct + Lthep + KCtX, y0 + Y1ct - Lthep, thep_chan_Cot_MD, DS2, TenCK, SL1Khoi, LoaiTH3MD, DKfaC, 1, "MIVELIA.MBD.TCT.MC")
            Next
            For i As Integer = 1 To SLchanY - 2
                Dim KCtY As Double = i * KY
                AddTH6MB(x0 + X1ct - Lthep, y0 + Y0ct + Lthep + KCtY, thep_chan_Cot_MD, DS2, TenCK, SL1Khoi, LoaiTH3MD, DKfaC, 1, "MIVELIA.MBD.TCT.MC")
            Next
            '******************************************************
            Dim DZ As Double = 4 * caochu_MD
            ' Axis lines pass through (Xcc, ycc) and extend DZ beyond both edges of the footing.
            Addline3(Xcc, -DZ, Xcc, Ym1 + Ym2 + Ym3 + DZ, LA_TRUC, "ByLayer", 5, x0, y0)
            Addline3(-DZ, ycc, Xm1 + Xm2 + Xm3 + DZ, ycc, LA_TRUC, "ByLayer", 5, x0, y0)
            ' The lower chain dimensions the left margin and the two parts on either side of the
            ' axis. Each part appears only when it has positive length, so an axis on an edge
            ' gives one segment. The overall width sits one row further out.
            If BT1 > 0 Then AddDimSXC(-btl, -DZ, 0, -DZ, 0, -DZ - kc2dim, 0, x0, y0, 0)
            If Xcc > 0 Then AddDimSXC(0, -DZ, Xcc, -DZ, 0, -DZ - kc2dim, 0, x0, y0, 0)
            If Xcc < Xm1 + Xm2 + Xm3 Then AddDimSXC(Xcc, -DZ, Xm1 + Xm2 + Xm3, -DZ, 0, -DZ - kc2dim, 0, x0, y0, 0)
            If BT2 > 0 Then AddDimSXC(Xm1 + Xm2 + Xm3, -DZ, Xm1 + Xm2 + Xm3 + btl, -DZ, 0, -DZ - kc2dim, 0, x0, y0, 0)
            AddDimSXC(0, -DZ, Xm1 + Xm2 + Xm3, -DZ, 0, -DZ - 2 * kc2dim, 0, x0, y0, 0)

            ' Vertical chains are rotated 90 degrees and mirror the horizontal logic. The top
            ' margin is measured from the outer edge down to the footing edge.
            If BT3 > 0 Then AddDimSXC(-DZ, -BT3, -DZ, 0, -DZ - kc2dim, 0, 90, x0, y0, 0)
            If ycc > 0 Then AddDimSXC(-DZ, 0, -DZ, ycc, -DZ - kc2dim, 0, 90, x0, y0, 0)
            If ycc < Ym1 + Ym2 + Ym3 Then AddDimSXC(-DZ, ycc, -DZ, Ym1 + Ym2 + Ym3, -DZ - kc2dim, 0, 90, x0, y0, 0)
            If BT4 > 0 Then AddDimSXC(-DZ, Ym1 + Ym2 + Ym3 + BT4, -DZ, Ym1 + Ym2 + Ym3, -DZ - kc2dim, 0, 90, x0, y0, 0)
            AddDimSXC(-DZ, Ym1 + Ym2 + Ym3, -DZ, 0, -DZ - 2 * kc2dim, 0, 90, x0, y0, 0)

            ' Two diagonals drawn across the bar cage mark the column section in plan.
            Addline3(X0ct + Lthep, Y0ct + Lthep, X1ct - Lthep, Y1ct - Lthep, LA_TRUC, "ByLayer", 0, x0, y0)
            Addline3(X0ct + Lthep, Y1ct - Lthep, X1ct - Lthep, Y0ct + Lthep, LA_TRUC, "ByLayer", 0, x0, y0)
            ' The stirrup label shows diameter and spacing under mark "4". The column bar label
            ' shows the total SLfaCX+SLfaCY with its diameter under mark "3".
            mdl_MongDonNew.KyHieuFaR((X0ct + X1ct) / 2, Y0ct, -250, 50, "%%c" & DKdai & ky_hieu_rai_thep_MD & Adai, "4", x0, y0, -1)
            mdl_MongDonNew.KyHieuFaL((X0ct + X1ct) / 2, (Y0ct + Y1ct) / 2, 0, 150, (SLfaCX + SLfaCY) & "%%c" & DKfaC, "3", x0, y0, -1)
            ' Dimensions the neck width Xm2 above the neck and its depth Ym2 to the right of it.
            AddDimSXC(Xm1, Ym1 + Ym2 + kc2dim, Xm1 + Xm2, Ym1 + Ym2 + kc2dim, 0, Ym1 + Ym2 + 2 * kc2dim, 0, x0, y0, 0)
            AddDimSXC(Xm1 + Xm2 + kc2dim, Ym1, Xm1 + Xm2 + kc2dim, Ym1 + Ym2, Xm1 + Xm2 + 2 * kc2dim, 0, 90, x0, y0, 0)
            '*****************bo thep chan it*******************************************
            Dim ChanLT As Double = Math.Ceiling((Ym1 + Ym2 + Ym3 - 2 * bv) / aFAx) + 1
            Dim ChanRC As Double = Math.Ceiling((Xm1 + Xm2 + Xm3 - 2 * bv) / aFAy) + 1

            ' Draws one representative bar per direction, each 150 inside the top or right edge
            ' and running cover to cover. The bar counts go to AddTH2 as marks "1" and "2".
            AddTH2(x0, y0, bv, Ym1 + Ym2 + Ym3 - 150, Xm1 + Xm2 + Xm3 - bv, Ym1 + Ym2 + Ym3 - 150, "T", TenCK, SL1Khoi, "1", DKfaX, ChanLT, "MIVELIA.MBD.TCT.MB")
            AddTH2(x0, y0, Xm1 + Xm2 + Xm3 - 150, bv, Xm1 + Xm2 + Xm3 - 150, Ym1 + Ym2 + Ym3 - bv, "R", TenCK, SL1Khoi, "2", DKfaY, ChanRC, "MIVELIA.MBD.TCT.MB")
            mdl_MongDonNew.KyHieuFaR(Xm1 + Xm2 + Xm3 - 400, Ym1 + Ym2 + Ym3 - 150, 350, 50, "%%c" & DKfaX & ky_hieu_rai_thep_MD & aFAx, "1", x0, y0, -1)
            mdl_MongDonNew.KyHieuFaR(Xm1 + Xm2 + Xm3 - 150, Ym1 + Ym2 + Ym3 - 400, 0, 200, "%%c" & DKfaY & ky_hieu_rai_thep_MD & aFAy, "2", x0, y0, -1)
            ' The title sits below the outermost dimension row and shows the footing name and
            ' quantity SL1Khoi.
            AddTextSXC((Xm1 + Xm2 + Xm3) / 2 - 700, -DZ - 2 * kc2dim - 5 * Neo_thep_MD, "%%uMẶT BẰNG MÓNG " & TenCK & "(SL:" & SL1Khoi & ")", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
            ' Section markers A cross horizontally just below the neck's upper edge, and B
            ' vertically just left of its right edge. The fixed text offsets place each letter
            ' beside its tick.
            AddPL2(-150, Ym1 + Ym2 - 80, -300, Ym1 + Ym2 - 80, LA_KHAC, 2, x0, y0)
            AddTextSXC(-150 - 109, Ym1 + Ym2 - 80 + 15, "A", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
            AddPL2(Xm1 + Xm2 + Xm3 + 150, Ym1 + Ym2 - 80, Xm1 + Xm2 + Xm3 + 300, Ym1 + Ym2 - 80, LA_KHAC, 2, x0, y0)
            AddTextSXC(Xm1 + Xm2 + Xm3 + 150 + 42, Ym1 + Ym2 - 80 + 15, "A", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
            AddPL2(Xm1 + Xm2 - 80, Ym1 + Ym2 + Ym3 + 150, Xm1 + Xm2 - 80, Ym1 + Ym2 + Ym3 + 300, LA_KHAC, 2, x0, y0)
            AddTextSXC(Xm1 + Xm2 - 80, Ym1 + Ym2 + Ym3 + 150 + 20, "B", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
            AddPL2(Xm1 + Xm2 - 80, -150, Xm1 + Xm2 - 80, -300, LA_KHAC, 2, x0, y0)
            AddTextSXC(Xm1 + Xm2 - 80, -285, "B", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
            ' Axis bubble blocks "TX" and "TY" are placed at the outer ends of the two axis lines.
            Insert_Block1(Xm1 + Xm2 + Xm3 + DZ, ycc, "TX", x0, y0)
            Insert_Block1(Xcc, Ym1 + Ym2 + Ym3 + DZ + 220, "TY", x0, y0)
        End Using
        Return objId
    End Function
End Class
