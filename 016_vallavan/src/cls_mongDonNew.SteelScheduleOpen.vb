' Builds a reinforcement schedule for a group of identical rectangular footings and returns it as
' one component record holding a list of steel rows. No drawing objects are read or changed, but
' the arithmetic runs inside a document lock and an open transaction. The plan sizes Xm and Ym,
' less cover, set the bottom mesh. The three heights Hdm, Hcm and Hcom set the U-bar and
' starter-bar legs, and Xc and Yc set the tie loop. Flags choose which mesh shapes are listed and
' how starter bars are split, and DKdai picks the tie hook. Every row is scaled by SLMong, then
' each row's Hieu_Chinh_Chieu_Dai runs before the list is attached to the result.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Office.Interop

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal

Imports Autodesk.AutoCAD.Runtime
Partial Public Class cls_mongDonNew

    ''' <summary>
    ''' All inputs are Double, flags included. ThepDeCoNeo and HaiLopThep count as set when greater
    ''' than zero, while NhaCongNghiep and NoiThepSoLe must equal exactly 1. Dimensions and cover
    ''' values bv and bvc are added and subtracted directly, so they must share one unit.
    ''' thep_chan_Cot_MD and Neo_thep_MD are read from outside the parameter list.
    ''' </summary>
    Public Shared Function ThongKeThep_Open(ByVal x0 As Double, ByVal y0 As Double, ByVal TenCK As String, ByVal SLMong As Double, ByVal LoaiMong As Double, ByVal Xm As Double, ByVal Ym As Double, ByVal Xccot As Double, ByVal Yccot As Double, ByVal Xc As Double, ByVal Yc As Double, ByVal Hcom As Double, ByVal Hcm As Double, ByVal Hdm As Double, ByVal Xcc As Double, ByVal ycc As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal CDN As Double, ByVal CDTN As Double, ByVal Giang As Double, ByVal CDG As Double, ByVal Hg As Double, ByVal btl As Double, ByVal HaiLopThep As Double, ByVal NoiThepSoLe As Double, ByVal bv As Double, ByVal NhaCongNghiep As Double, ByVal ThepDeCoNeo As Double, ByVal ThepDuoiX As Double, ByVal bvc As Double, ByVal MongCuTram As Double, ByVal Lcu As Double, ByVal DKcu As Double, ByVal MatdoCu As Double, ByVal DayDemCat As Double, ByVal MongDemCat As Double, ByVal SLfaCX As Double, ByVal SLfaCY As Double, ByVal DKfaC As Double, ByVal DKdai As Double, ByVal Adai As Double, ByVal DKfaX As Double, ByVal DKfaY As Double, ByVal aFAx As Double, ByVal aFAy As Double) As Mat_Bang_Dam.CauKienInfor
        ' SoluongCK takes SLMong, and the same count is reused below as SoCuTram to scale every
        ' row's SLA, total length and weight.
        Dim infor As New Mat_Bang_Dam.CauKienInfor With {
                .TenCK = TenCK,
                .SoluongCK = SLMong
            }
        ' Rows are appended in a fixed order: bottom mesh, then column starter bars, then ties.
        ' That order is the order of infor.Steels.
        Dim LS2MX As New List(Of Mat_Bang_Dam.SteelInfor)

        ' The lock is held for all the row building below and is released before the length
        ' adjustment loop runs.
        Using lock As DocumentLock = EDs.DOC().LockDocument()
            ' XX1 + XX2 + XX3 always sums back to Xm, whatever X1 and Xccot are, so every X mesh
            ' length works out to Xm - 2*bv.
            Dim XX3 As Double = X1
            Dim XX2 As Double = Xccot
            Dim XX1 As Double = Xm - X1 - Xccot
            ' Likewise YY1 + YY2 + YY3 equals Ym, so every Y mesh length is Ym - 2*bv.
            Dim YY3 As Double = Y1
            Dim YY2 As Double = Yccot
            Dim YY1 As Double = Ym - Y1 - Yccot

            Dim Htdm As Double = Hdm
            Dim Htcm As Double = Hcm
            Dim Htcom As Double = Hcom

            Dim SoCuTram As Double = SLMong
            Dim SoLuongSoi As Double
            ' Tie count is the height left after bvc and a further 150, divided by spacing Adai,
            ' rounded up, plus one end tie. Example: 500 + 300 + 700 = 1500, minus 50 minus 150
            ' gives 1300; 1300 / 200 = 6.5, ceiling 7, so 8 ties. An Adai of zero gives an
            ' infinite Double count rather than an error.
            SoLuongSoi = Math.Ceiling(((Htdm + Htcm + Htcom) - bvc - 150) / Adai) + 1
            ' Fixed value; twice it (30) is subtracted from every starter-bar leg below.
            Dim NgangSoi As Double = 15
            ' Bars along X are spread across the Y width, so their count uses the Y extent.
            ' Example: Ym 2000, bv 50, aFAx 200 gives 1900 / 200 = 9.5, rounded up to 10, plus
            ' one, so 11 bars.
            Dim SL_DungX As Double = Math.Ceiling((YY1 + YY2 + YY3 - 2 * bv) / aFAx) + 1
            ' Mirror of the line above: bars along Y are spread across the Xm width at spacing
            ' aFAy.
            Dim SL_DungY As Double = Math.Ceiling((XX1 + XX2 + XX3 - 2 * bv) / aFAy) + 1

            ' Each row's weight is its single-bar length times SoCuTram times this factor times
            ' the diameter squared. Mesh and tie rows convert it to Double first; starter-bar rows
            ' multiply the Decimal directly, and the product widens to Double.
            Dim TrongLuongThepTron As Decimal = 0.00000616537558266997D

            ' No object is opened, read or written through this transaction, and it ends without a
            ' Commit.
            Dim TR As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Using TR

                Dim BRLS As New List(Of BlockReference)

                ' ThepDeCoNeo and HaiLopThep give four cases. With both set, or only HaiLopThep
                ' set, the list gets straight TH.2 bars 1 and 2 plus U bars TH.9 1a and 2a. With
                ' only ThepDeCoNeo set, U bars alone are listed as marks 1 and 2. With neither
                ' set, only straight bars 1 and 2 are listed.
                If ThepDeCoNeo > 0 AndAlso HaiLopThep > 0 Then
                    ' Straight X bar. L2 is the cover-trimmed length rounded to whole units, and
                    ' DAI is the same length kept to two decimals. Example: Xm 2000, bv 50 gives
                    ' 1900. SLA is the per-footing count times SoCuTram, e.g. 11 × 3 = 33.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                 .Block = "TH.2", 'ok
                                                  .SH = "1",
                                                  .L2 = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 0),
                                                  .DK = DKfaX,
                                                  .SL1 = SL_DungX,
                                                  .SLA = SoCuTram * SL_DungX,
                                                  .DAI = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 2),
                                                  .TongChieuDai = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram, 2),
                                                  .TrongLuong = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                  .TL = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' Y counterpart: length from the Y extent, diameter DKfaY, count SL_DungY.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                 .Block = "TH.2", 'ok
                                                  .SH = "2",
                                                  .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                  .DK = DKfaY,
                                                  .SL1 = SL_DungY,
                                                  .SLA = SoCuTram * SL_DungY,
                                                  .DAI = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 2),
                                                  .TongChieuDai = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram, 2),
                                                  .TrongLuong = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                  .TL = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                    ' U bar: a base of Xm - 2*bv plus two legs of Hdm - 2*bv, recorded as L2, L1
                    ' and L3. Example: Xm 2000, Hdm 500, bv 50 gives 1900 + 2 × 400 = 2700.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                     .SH = "1a",
                                                     .L2 = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 0),
                                                     .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                     .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                     .DK = DKfaX,
                                                     .SL1 = SL_DungX,
                                                     .SLA = SoCuTram * SL_DungX,
                                                     .DAI = Math.Round((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2, 2),
                                                     .TongChieuDai = Math.Round((XX3 + XX2 + XX1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram, 2),
                                                     .TrongLuong = Math.Round((XX3 + XX2 + XX1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                     .TL = Math.Round((XX3 + XX2 + XX1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' Same U shape across the Y extent, using DKfaY and SL_DungY.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                      .SH = "2a",
                                                      .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                      .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                      .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                      .DK = DKfaY,
                                                      .SL1 = SL_DungY,
                                                      .SLA = SoCuTram * SL_DungY,
                                                      .DAI = Math.Round((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2, 2),
                                                      .TongChieuDai = Math.Round((YY3 + YY2 + YY1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram, 2),
                                                      .TrongLuong = Math.Round((YY3 + YY2 + YY1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                      .TL = Math.Round((YY3 + YY2 + YY1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                ElseIf ThepDeCoNeo > 0 AndAlso HaiLopThep <= 0 Then
                    '-- Thep day x
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                     .SH = "1",
                                                     .L2 = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 0),
                                                     .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                     .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                     .DK = DKfaX,
                                                     .SL1 = SL_DungX,
                                                     .SLA = SoCuTram * SL_DungX,
                                                     .DAI = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2), 2),
                                                     .TongChieuDai = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram, 2),
                                                     .TrongLuong = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                     .TL = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' Same formula as the 2a U bar, but labelled mark 2 because no straight bar
                    ' uses that mark in this case.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                      .SH = "2",
                                                      .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                      .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                      .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                      .DK = DKfaY,
                                                      .SL1 = SL_DungY,
                                                      .SLA = SoCuTram * SL_DungY,
                                                      .DAI = Math.Round(((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2), 2),
                                                      .TongChieuDai = Math.Round((((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram), 2),
                                                      .TrongLuong = Math.Round(((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                      .TL = Math.Round(((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                ElseIf ThepDeCoNeo <= 0 AndAlso HaiLopThep > 0 Then

                    ' This case builds the same four rows, in the same order and with the same
                    ' values, as the first case.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                 .Block = "TH.2", 'ok
                                                  .SH = "1",
                                                  .L2 = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 0),
                                                  .DK = DKfaX,
                                                  .SL1 = SL_DungX,
                                                  .SLA = SoCuTram * SL_DungX,
                                                  .DAI = Math.Round((XX3 + XX2 + XX1 - 2 * bv), 2),
                                                  .TongChieuDai = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram, 2),
                                                  .TrongLuong = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                  .TL = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' Straight Y bar for this case, identical to mark 2 of the first case.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                         .Block = "TH.2", 'ok
                                                          .SH = "2",
                                                          .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                          .DK = DKfaY,
                                                          .SL1 = SL_DungY,
                                                          .SLA = SoCuTram * SL_DungY,
                                                          .DAI = Math.Round((YY3 + YY2 + YY1 - 2 * bv), 2),
                                                          .TongChieuDai = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram, 2),
                                                          .TrongLuong = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                          .TL = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                    'thep ke chu U
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                     .SH = "1a",
                                                     .L2 = Math.Round((XX3 + XX2 + XX1) - 2 * bv, 0),
                                                     .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                     .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                     .DK = DKfaX,
                                                     .SL1 = SL_DungX,
                                                     .SLA = SoCuTram * SL_DungX,
                                                     .DAI = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2), 2),
                                                     .TongChieuDai = Math.Round((XX3 + XX2 + XX1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram, 2),
                                                     .TrongLuong = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                     .TL = Math.Round(((XX3 + XX2 + XX1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' U bar along Y for this case, identical to mark 2a of the first case.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.9",
                                                      .SH = "2a",
                                                      .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                      .L1 = Math.Round(Htdm - 2 * bv, 0),
                                                      .L3 = Math.Round(Htdm - 2 * bv, 0),
                                                      .DK = DKfaY,
                                                      .SL1 = SL_DungY,
                                                      .SLA = SoCuTram * SL_DungY,
                                                      .DAI = Math.Round((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2, 2),
                                                      .TongChieuDai = Math.Round((YY3 + YY2 + YY1 - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram, 2),
                                                      .TrongLuong = Math.Round(((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                      .TL = Math.Round(((YY3 + YY2 + YY1) - 2 * bv + (Htdm - 2 * bv) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                Else
                    '-- Thep day x
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.2",
                                                     .SH = "1",
                                                     .L2 = Math.Round(XX3 + XX2 + XX1 - 2 * bv, 0),
                                                     .DK = DKfaX,
                                                     .SL1 = SL_DungX,
                                                     .SLA = SoCuTram * SL_DungX,
                                                     .DAI = Math.Round(XX3 + XX2 + XX1 - 2 * bv, 2),
                                                     .TongChieuDai = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram, 2),
                                                     .TrongLuong = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2),
                                                     .TL = Math.Round(((XX3 + XX2 + XX1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaX ^ 2), 2)})

                    ' Straight Y bar; this case adds no U bars, so the mesh contributes only two
                    ' rows.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                                                     .Block = "TH.2",
                                                      .SH = "2",
                                                      .L2 = Math.Round((YY3 + YY2 + YY1) - 2 * bv, 0),
                                                      .DK = DKfaY,
                                                      .SL1 = SL_DungY,
                                                      .SLA = SoCuTram * SL_DungY,
                                                      .DAI = Math.Round((YY3 + YY2 + YY1 - 2 * bv), 2),
                                                      .TongChieuDai = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram, 2),
                                                      .TrongLuong = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2),
                                                      .TL = Math.Round(((YY3 + YY2 + YY1) - 2 * bv) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKfaY ^ 2), 2)})

                End If

                '--- thep chan cot

                '-- Thep chu L
                Dim Chuoi_DK As Double = SLfaCX + SLfaCY
                ' Vertical leg of the starter bars. Every branch starts from Hdm + Hcm + Hcom
                ' minus bv, minus 2 × NgangSoi, plus 10, and the branches differ only in how much
                ' lap length is added.
                Dim Chuoi_DK_hai_thanh_1_gia_cong_1_sx As Double
                ' NhaCongNghiep = 1 adds no lap, so all Chuoi_DK bars (SLfaCX + SLfaCY) go in one
                ' row. Example: heights totalling 1500 with bv 50 give 1500 - 50 - 30 + 10 = 1430.
                If NhaCongNghiep = 1 Then
                    Chuoi_DK_hai_thanh_1_gia_cong_1_sx = -bv - 2 * NgangSoi + 10 + Htdm + Htcm + Htcom

                    ' TH.6 row: L1 is thep_chan_Cot_MD and L2 is the vertical leg. DAI is their
                    ' sum rounded to whole units, whereas the mesh rows keep two decimals.
                    LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                        .Block = "TH.6", 'ok
                        .SH = "3",
                        .L1 = Math.Round(thep_chan_Cot_MD, 0),
                        .L2 = Math.Round(Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                        .DK = DKfaC,
                        .SL1 = Chuoi_DK,
                        .SLA = SoCuTram * Chuoi_DK,
                        .DAI = Math.Round(thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                        .TongChieuDai = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram, 2),
                        .TrongLuong = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2),
                        .TL = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2)
                        })

                Else
                    ' Staggered splicing applies only when NoiThepSoLe = 1 and there are at least
                    ' four bars. Otherwise every bar takes the single-lap length in the Else
                    ' branch.
                    If NoiThepSoLe = 1 AndAlso Chuoi_DK >= 4 Then
                        ' The first group gets one lap of Math.Round(Neo_thep_MD * DKfaC) and the
                        ' second gets two, so splices in neighbouring bars end at different
                        ' heights.
                        Chuoi_DK_hai_thanh_1_gia_cong_1_sx = -bv - 2 * NgangSoi + 10 + Htdm + Htcm + Htcom + Math.Round(Neo_thep_MD * DKfaC, 0)
                        Dim Chuoi_DK_hai_thanh_1_gia_cong_2_sx As Double = -bv - 2 * NgangSoi + 10 + Htdm + Htcm + Htcom + 2 * Math.Round(Neo_thep_MD * DKfaC, 0)

                        ' Here Chuoi_DK is at least 4, so the test is true only at exactly 4,
                        ' giving a 2 and 2 split. Above 4 the first group is capped at 4 and the
                        ' rest go to the second group: 6 gives 4 and 2, and 12 gives 4 and 8.
                        Dim DimsoChuoi_DK_hai_thanh_1_gia_cong_1_sx As Double = If(Chuoi_DK <= 4, Chuoi_DK / 2, 4)
                        ' The two group counts always add back to Chuoi_DK, so no bar is lost or
                        ' doubled between marks 3 and 3a.
                        Dim DimsoChuoi_DK_hai_thanh_1_gia_cong_2_sx As Double = Chuoi_DK - DimsoChuoi_DK_hai_thanh_1_gia_cong_1_sx

                        ' Mark 3 uses the one-lap leg and the first group's count.
                        LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                            .Block = "TH.6", 'ok
                            .SH = "3",
                            .L1 = Math.Round(thep_chan_Cot_MD, 0),
                            .L2 = Math.Round(Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                            .DK = DKfaC,
                            .SL1 = DimsoChuoi_DK_hai_thanh_1_gia_cong_1_sx,
                            .SLA = SoCuTram * DimsoChuoi_DK_hai_thanh_1_gia_cong_1_sx,
                            .DAI = Math.Round(thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                            .TongChieuDai = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram, 2),
                            .TrongLuong = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2),
                            .TL = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2)
                            })
                        ' Mark 3a uses the two-lap leg and the remaining count.
                        LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                            .Block = "TH.6", 'ok
                            .SH = "3a",
                            .L1 = Math.Round(thep_chan_Cot_MD, 0),
                            .L2 = Math.Round(Chuoi_DK_hai_thanh_1_gia_cong_2_sx, 0),
                            .DK = DKfaC,
                            .SL1 = DimsoChuoi_DK_hai_thanh_1_gia_cong_2_sx,
                            .SLA = SoCuTram * DimsoChuoi_DK_hai_thanh_1_gia_cong_2_sx,
                            .DAI = Math.Round(thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_2_sx, 0),
                            .TongChieuDai = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_2_sx) * SoCuTram, 2),
                            .TrongLuong = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_2_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2),
                            .TL = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_2_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2)
                            })
                    Else
                        ' Without staggering, every bar gets one lap, the same leg as mark 3 in
                        ' the staggered case, and is listed with the full Chuoi_DK count.
                        Chuoi_DK_hai_thanh_1_gia_cong_1_sx = -bv - 2 * NgangSoi + 10 + Htdm + Htcm + Htcom + Math.Round(Neo_thep_MD * DKfaC, 0)

                        LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                            .Block = "TH.6", 'ok
                            .SH = "3",
                            .L1 = Math.Round(thep_chan_Cot_MD, 0),
                            .L2 = Math.Round(Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                            .DK = DKfaC,
                            .SL1 = Chuoi_DK,
                            .SLA = SoCuTram * Chuoi_DK,
                            .DAI = Math.Round(thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx, 0),
                            .TongChieuDai = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram, 2),
                            .TrongLuong = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2),
                            .TL = Math.Round((thep_chan_Cot_MD + Chuoi_DK_hai_thanh_1_gia_cong_1_sx) * SoCuTram * TrongLuongThepTron * (DKfaC ^ 2), 2)
                            })
                    End If

                End If

                'Thep Ep cu
                Dim Chieudaithepep As Double
                ' Hook length comes from the tie diameter by exact Double equality: 6 gives 50, 8
                ' gives 60, 10 gives 80. Any other value, larger or fractional, gets 100.
                If DKdai = 6 Then
                    Chieudaithepep = 50
                ElseIf DKdai = 8 Then
                    Chieudaithepep = 60
                ElseIf DKdai = 10 Then
                    Chieudaithepep = 80
                Else
                    Chieudaithepep = 100
                End If
                ' Closed tie TH.14 mark 4: both inner sides (Xc and Yc less twice bvc) plus the
                ' hook, doubled. Example: Xc 400, Yc 300, bvc 25, DKdai 8 gives (350 + 250 + 60) ×
                ' 2 = 1320. The per-footing count is SoLuongSoi.
                LS2MX.Add(New Mat_Bang_Dam.SteelInfor With {
                    .Block = "TH.14",
                    .SH = "4",
                    .L1 = Math.Round(Xc - 2 * bvc, 0),
                    .L2 = Math.Round(Yc - 2 * bvc, 0),
                    .M = Math.Round(Chieudaithepep, 0),
                    .DK = DKdai,
                    .SL1 = SoLuongSoi,
                    .SLA = SoCuTram * SoLuongSoi,
                    .DAI = Math.Round(((Xc - 2 * bvc) + (Yc - 2 * bvc) + Chieudaithepep) * 2, 0),
                    .TongChieuDai = Math.Round((((Xc - 2 * bvc) + (Yc - 2 * bvc) + Chieudaithepep) * 2 * SoCuTram), 2),
                    .TrongLuong = Math.Round((((Xc - 2 * bvc) + (Yc - 2 * bvc) + Chieudaithepep) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKdai ^ 2), 2),
                    .TL = Math.Round((((Xc - 2 * bvc) + (Yc - 2 * bvc) + Chieudaithepep) * 2) * SoCuTram * Convert.ToDouble(TrongLuongThepTron) * (DKdai ^ 2), 2)})

                ' Ends the transaction with no commit. The rows built above are plain objects and
                ' stay valid after it closes.
                TR.Dispose()
            End Using
        End Using


        ' Runs after the lock and transaction are released, once on every row in list order, so
        ' changes it makes to a row's lengths are what the caller receives.
        For Each item As Mat_Bang_Dam.SteelInfor In LS2MX
            item.Hieu_Chinh_Chieu_Dai()
        Next

        ' Steels is assigned only after the adjustment loop has finished, so callers never see
        ' unadjusted rows.
        infor.Steels = LS2MX

        ' The returned record has TenCK, SoluongCK and Steels set by this method; it assigns no
        ' other field.
        Return infor
    End Function

End Class
