' Builds a steel bar schedule for one element from its plan and height dimensions and a
' '$'-delimited settings string, and returns it as a CauKienInfor that holds the element name, the
' element count and the list of bar entries. ThongKeThep reads about twenty numeric fields from
' the string by fixed index and derives bar counts from clear lengths divided by spacings. It then
' adds SteelInfor rows in a fixed order: the cau bars, the giáp cường bars, and one TH.14 stirrup
' row. Every row's weight is its length times SLA times a fixed factor times the diameter squared.
' Each row is corrected by Hieu_Chinh_Chieu_Dai only after all rows are built and the document
' lock is released.
Imports ACadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Math
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.Windows
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows.Data
Imports vallavan.Mat_Bang_Dam


Partial Public Class cls_mongDonNew
    ''' <summary>
    ''' Builds the schedule for one element: B1..B3, L1..L3 and H1..H3 are summed per axis, SLA
    ''' scales every quantity and total, and TenCK and SLCauKien are copied onto the result
    ''' unchanged. The rows come out in a fixed order: two or four cau rows, one or two giáp cường
    ''' rows, then one stirrup row.
    ''' </summary>
    Public Shared Function ThongKeThep(x0 As Double, y0 As Double, Strings As String, B1 As Double, B2 As Double, B3 As Double, L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, V1 As Double, V2 As Double, V3 As Double, V4 As Double, SH As String, SL As Double, SLA As Double, TenCK As String, SLCauKien As Double) As CauKienInfor
        ' The result object is created before any parsing, so it already carries the name and
        ' count that the caller passed in.
        Dim ListCK As New CauKienInfor With {
            .TenCK = TenCK,
            .SoluongCK = SLCauKien
        }
        ' Collects every schedule row in the order it is added; the same list is assigned to
        ' ListCK.Steels at the end.
        Dim ls_TableThepCK As New List(Of SteelInfor)()
        ' Runs before the document lock is taken, so anything it does happens outside the lock.
        mdlCCrack.A1B2C3()
        ' The lock covers all parsing and row building. It is released before the length
        ' correction loop at the end of the method.
        Using doclock As DocumentLock = EDs.DOC.LockDocument
            ' Indices 1 to 40 are read below and index 0 never is, so the string must split into
            ' at least 41 fields; fewer makes the indexing throw IndexOutOfRangeException. An
            ' empty field is allowed.
            Dim arrData As String() = Strings.Split("$"c)
            Dim DK_ThepChanCot_Doc As Double, B1_Cot As Double, B2_Cot As Double, L1_Cot As Double, L2_Cot As Double
            Dim ChieuDaiGiaCuong As Double, SoLuongThepCauChu As Double, SoLuongLapTD2 As Double, ChieuDayBVCauNgang As Double, SoLuongLapTD1 As Double, SoLuongGC_Ngang As Double, DK_ThepChanCot_Ngang As Double, ChieuDayBVCauChu As Double
            Dim SoLuongThepGC_Chu As Double, SoLuongThepGC_Ngang As Double, DuongKinhThepGiaCuong As Double, DuongKinhThepCau As Double, khoangCachCauChu0 As Double, DuongKinhThepCauChu As Double, DuongKinhThepCauNgang As Double, khoangCachThep_B As Double, khoangCachThep_L As Double

            ' TryParse uses the current culture, and a field that fails to parse leaves its
            ' variable at 0 with no error raised. A zero spacing or diameter then flows silently
            ' into the counts and weights below.
            Double.TryParse(arrData(1), DK_ThepChanCot_Doc)
            Double.TryParse(arrData(6), B1_Cot)
            Double.TryParse(arrData(7), B2_Cot)
            Double.TryParse(arrData(11), L1_Cot)
            Double.TryParse(arrData(12), L2_Cot)
            Double.TryParse(arrData(20), ChieuDaiGiaCuong)
            Double.TryParse(arrData(21), SoLuongThepCauChu)
            Double.TryParse(arrData(22), SoLuongThepGC_Chu)
            Double.TryParse(arrData(23), SoLuongThepGC_Ngang)
            Double.TryParse(arrData(24), DuongKinhThepGiaCuong)
            Double.TryParse(arrData(25), DuongKinhThepCau)
            Double.TryParse(arrData(26), khoangCachCauChu0)
            Double.TryParse(arrData(27), DuongKinhThepCauChu)
            Double.TryParse(arrData(28), DuongKinhThepCauNgang)
            Double.TryParse(arrData(29), khoangCachThep_B)
            Double.TryParse(arrData(30), khoangCachThep_L)
            Double.TryParse(arrData(35), ChieuDayBVCauNgang)
            Double.TryParse(arrData(36), SoLuongLapTD2)
            Double.TryParse(arrData(37), SoLuongLapTD1)
            Double.TryParse(arrData(38), SoLuongGC_Ngang)
            Double.TryParse(arrData(39), DK_ThepChanCot_Ngang)
            Double.TryParse(arrData(40), ChieuDayBVCauChu)


            'Tính số hiệu thép chân Cột
            Dim number_thep_chan_cot_doc As Double = Math.Ceiling((H1 + H2 + H3 - ChieuDayBVCauChu - 150) / khoangCachCauChu0) + 1
            ' The vertical stirrup count computed just above works like this: total height 1500,
            ' cover 50 and spacing 200 give (1500-50-150)/200 = 6.5, which rounds up to 7, plus 1
            ' gives 8. A spacing of 0 makes the division infinite. The fixed 15 is subtracted
            ' twice from every giáp cường bar length further down.
            Dim chieu_dai_thep_tham_gia_neo As Double = 15
            ' Horizontal counts follow the same rule along each plan axis: clear length divided by
            ' spacing, rounded up, plus one bar. For example, B total 1200 with cover 50 and
            ' spacing 200 gives (1200-100)/200 = 5.5, which becomes 6, plus 1 gives 7. The _BC
            ' count is later used with the L-direction length and the _LG count with the
            ' B-direction length.
            Dim number_thep_chan_cot_ngang_BC As Double = Math.Ceiling((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) / khoangCachThep_B) + 1
            Dim number_thep_chan_cot_ngang_LG As Double = Math.Ceiling((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) / khoangCachThep_L) + 1

            ' A fixed factor that turns length times diameter squared into each row's TrongLuong
            ' and TL. It is a Decimal, so each product with Double operands is evaluated as Double
            ' before Math.Round.
            Dim DV_CHUYEN_DOI_kL As Decimal = 0.00000616537558266997D

            ' No object is read or written through this transaction in the shown code. It is
            ' disposed explicitly at the end of the block.
            Using ts As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim ls_BlockRef_ThepChanCot As New List(Of BlockReference) : If True Then
                    '=====================Thép Cau Dai=============================
                    If True Then
                        ' Picks the cau row set from the signs of the two counts. If both are
                        ' positive, or only SoLuongThepCauChu is positive, four rows are added:
                        ' straight TH.2 "1" and "2" plus bent TH.9 "1a" and "2a". If only
                        ' SoLuongGC_Ngang is positive, the two bent rows are added as "1" and "2".
                        ' Otherwise only the two straight rows are added.
                        If SoLuongGC_Ngang > 0 AndAlso SoLuongThepCauChu > 0 Then
                            ' Straight bar along L: the clear length is the L total minus cover at
                            ' both ends. For example, 1500 - 2*50 = 1400, so DAI is 1400 and
                            ' TongChieuDai is 1400*SLA. L2 is rounded to whole units and DAI to
                            ' two decimals.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "1",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })
                            ' Mirror of the L row for the B direction: it uses the B total,
                            ' DuongKinhThepCauNgang, and the _LG count.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "2",
                            .L2 = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })

                            ' Bent bar: the straight clear length plus two legs, each H1 minus
                            ' twice the cover. For example, with an L total of 1500, cover 50 and
                            ' H1 400, the length is 1400 + 2*300 = 2000. Both legs are stored in
                            ' L1 and L3.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "1a",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .L1 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .L3 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })

                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "2a",
                            .L2 = Math.Round(B1 + B2 + B3 - 2 * ChieuDayBVCauNgang, 0),
                            .L1 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .L3 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })
                        ElseIf SoLuongGC_Ngang > 0 AndAlso SoLuongThepCauChu <= 0 Then
                            ' Same bent geometry as the "1a" row of the first branch, but numbered
                            ' "1" because no straight bars are scheduled in this case.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "1",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .L1 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .L3 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })

                            ' B-direction bent bar numbered "2"; it matches the "2a" row of the
                            ' first branch apart from the mark.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "2",
                            .L2 = Math.Round(B1 + B2 + B3 - 2 * ChieuDayBVCauNgang, 0),
                            .L1 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .L3 = math.Round((H1 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })
                        ElseIf SoLuongGC_Ngang <= 0 AndAlso SoLuongThepCauChu > 0 Then
                            ' Produces the same four rows as the first branch; only the bracketing
                            ' of some expressions differs. The value of SoLuongGC_Ngang therefore
                            ' changes the output only when SoLuongThepCauChu is zero or negative.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "1",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })

                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "2",
                            .L2 = Math.Round(B1 + B2 + B3 - 2 * ChieuDayBVCauNgang, 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })

                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "1a",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .L1 = math.Round(H1 - 2 * ChieuDayBVCauNgang, 0),
                            .L3 = math.Round(H1 - 2 * ChieuDayBVCauNgang, 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })

                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.9",
                            .SH = "2a",
                            .L2 = Math.Round(B1 + B2 + B3 - 2 * ChieuDayBVCauNgang, 0),
                            .L1 = math.Round(H1 - 2 * ChieuDayBVCauNgang, 0),
                            .L3 = math.Round(H1 - 2 * ChieuDayBVCauNgang, 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang) + 2 * (H1 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })
                        Else
                            ' Reached when both counts are zero or negative, including when both
                            ' fields failed to parse and stayed at 0. Only the straight TH.2 rows
                            ' are produced.
                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "1",
                            .L2 = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 0),
                            .DK = DuongKinhThepCauChu,
                            .SL1 = number_thep_chan_cot_ngang_BC,
                            .SLA = SLA * number_thep_chan_cot_ngang_BC,
                            .DAI = Math.Round((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2),
                            .TL = Math.Round((((L1 + L2 + L3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauChu ^ 2), 2)
                        })

                            ls_TableThepCK.Add(New SteelInfor With {
                            .Block = "TH.2",
                            .SH = "2",
                            .L2 = Math.Round(B1 + B2 + B3 - 2 * ChieuDayBVCauNgang, 0),
                            .DK = DuongKinhThepCauNgang,
                            .SL1 = number_thep_chan_cot_ngang_LG,
                            .SLA = SLA * number_thep_chan_cot_ngang_LG,
                            .DAI = Math.Round((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang), 2),
                            .TongChieuDai = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA), 2),
                            .TrongLuong = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2),
                            .TL = Math.Round((((B1 + B2 + B3 - 2 * ChieuDayBVCauNgang)) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCauNgang ^ 2), 2)
                        })
                        End If
                    End If

                    '====================Thép Cau Giáp cường=================================
                    If True Then
                        ' The giáp cường rows use the sum of both directional counts. For example,
                        ' 3 + 3 gives 6 bars.
                        Dim SO_LUONG_THEP_GIAP_CUONG As Double = SoLuongThepGC_Chu + SoLuongThepGC_Ngang


                        'Thep Chan Cot
                        If SoLuongLapTD1 = 1 Then
                            ' SoLuongLapTD1 is tested first, so a value of exactly 1 here wins
                            ' even when SoLuongLapTD2 is also 1. The base length is the height
                            ' total minus one cover, minus twice the fixed 15, plus 10. For
                            ' example, 1500 - 50 - 30 + 10 = 1430. The row's DAI adds
                            ' thep_chan_Cot_MD to that length.
                            Dim ChieuDaiThep As Double = (-ChieuDayBVCauNgang - 2 * chieu_dai_thep_tham_gia_neo + 10 + H1 + H2 + H3)
                            ls_TableThepCK.Add(New SteelInfor With {
                                 .Block = "TH.6",
                                 .SH = "3",
                                 .L1 = Math.Round(mdl_setup_sxcad.thep_chan_Cot_MD, 0),
                                 .L2 = Math.Round(ChieuDaiThep, 0),
                                 .DK = DuongKinhThepGiaCuong,
                                 .SL1 = SO_LUONG_THEP_GIAP_CUONG,
                                 .SLA = SLA * SO_LUONG_THEP_GIAP_CUONG,
                                 .DAI = Math.Round((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep), 0),
                                 .TongChieuDai = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA), 2),
                                 .TrongLuong = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2),
                                 .TL = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2)
                             })

                        ElseIf SoLuongLapTD2 = 1 AndAlso SO_LUONG_THEP_GIAP_CUONG >= 4 Then
                            ' Taken only when SoLuongLapTD2 is exactly 1 and there are at least 4
                            ' bars; with fewer bars control falls to the last branch. One anchor
                            ' length is Neo_thep_MD times the diameter, rounded to a whole number.
                            ' ChieuDaiThep adds one anchor and ChieuDaiThep_Cach1 adds two.
                            Dim ChieuDaiThep As Double = (-ChieuDayBVCauNgang - 2 * chieu_dai_thep_tham_gia_neo + 10 + H1 + H2 + H3) + Math.Round((mdl_setup_sxcad.Neo_thep_MD * DuongKinhThepGiaCuong), 0)
                            Dim ChieuDaiThep_Cach1 As Double = (-ChieuDayBVCauNgang - 2 * chieu_dai_thep_tham_gia_neo + 10 + H1 + H2 + H3) + 2 * Math.Round((mdl_setup_sxcad.Neo_thep_MD * DuongKinhThepGiaCuong), 0)
                            'Lay toi da 4 thanh de neo cho moi dau 
                            Dim SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU As Double
                            ' At most 4 bars get the single-anchor length. Because this branch
                            ' needs at least 4 bars, the first case occurs only for exactly 4,
                            ' which gives 2. For example, 10 bars gives 4 here.
                            If SO_LUONG_THEP_GIAP_CUONG <= 4 Then
                                SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU = SO_LUONG_THEP_GIAP_CUONG / 2
                            Else
                                SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU = 4
                            End If
                            ' The remaining bars take the double-anchor length. For example, 10
                            ' bars splits into 4 with one anchor (row "3") and 6 with two anchors
                            ' (row "3a"); 4 bars splits 2 and 2.
                            Dim SO_LUONG_NEO_CACH_1 As Double = SO_LUONG_THEP_GIAP_CUONG - SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU
                            ls_TableThepCK.Add(New SteelInfor With {
                                 .Block = "TH.6",
                                 .SH = "3",
                                 .L1 = Math.Round(mdl_setup_sxcad.thep_chan_Cot_MD, 0),
                                 .L2 = Math.Round(ChieuDaiThep, 0),
                                 .DK = DuongKinhThepGiaCuong,
                                 .SL1 = SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU,
                                 .SLA = SLA * SO_LUONG_THEP_GIAP_CUONG_NEO_1_DAU,
                                 .DAI = Math.Round((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep), 0),
                                 .TongChieuDai = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA), 2),
                                 .TrongLuong = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2),
                                 .TL = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2)
                             })
                            ' The "3a" row is built the same way as the "3" row, but with the
                            ' longer ChieuDaiThep_Cach1 length and the remaining bar count.
                            ls_TableThepCK.Add(New SteelInfor With {
                                 .Block = "TH.6",
                                 .SH = "3a",
                                 .L1 = Math.Round(mdl_setup_sxcad.thep_chan_Cot_MD, 0),
                                 .L2 = Math.Round(ChieuDaiThep_Cach1, 0),
                                 .DK = DuongKinhThepGiaCuong,
                                 .SL1 = SO_LUONG_NEO_CACH_1,
                                 .SLA = SLA * SO_LUONG_NEO_CACH_1,
                                 .DAI = Math.Round((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep_Cach1), 0),
                                 .TongChieuDai = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep_Cach1) * SLA), 2),
                                 .TrongLuong = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep_Cach1) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2),
                                 .TL = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep_Cach1) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2)
                             })
                        Else
                            ' Every bar gets the single-anchor length and the whole summed count
                            ' goes into one "3" row. This covers SoLuongLapTD2 = 1 with fewer than
                            ' 4 bars, and any other values of the two flags.
                            Dim ChieuDaiThep As Double = (-ChieuDayBVCauNgang - 2 * chieu_dai_thep_tham_gia_neo + 10 + H1 + H2 + H3) + Math.Round((mdl_setup_sxcad.Neo_thep_MD * DuongKinhThepGiaCuong), 0)
                            ls_TableThepCK.Add(New SteelInfor With {
                                 .Block = "TH.6",
                                 .SH = "3",
                                 .L1 = Math.Round(mdl_setup_sxcad.thep_chan_Cot_MD, 0),
                                 .L2 = Math.Round(ChieuDaiThep, 0),
                                 .DK = DuongKinhThepGiaCuong,
                                 .SL1 = SO_LUONG_THEP_GIAP_CUONG,
                                 .SLA = SLA * SO_LUONG_THEP_GIAP_CUONG,
                                 .DAI = Math.Round((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep), 0),
                                 .TongChieuDai = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA), 2),
                                 .TrongLuong = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2),
                                 .TL = Math.Round(((mdl_setup_sxcad.thep_chan_Cot_MD + ChieuDaiThep) * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepGiaCuong ^ 2), 2)
                             })
                        End If

                    End If

                    '===============================Thep Cau=============================
                    Dim ChieuDaiThepBuoc As Double
                    ' Picks the extra stirrup length from an exact match on the parsed diameter: 6
                    ' gives 50, 8 gives 60, 10 gives 80. Any other value, including 0 from a
                    ' failed parse, gives 100.
                    If DuongKinhThepCau = 6 Then
                        ChieuDaiThepBuoc = 50
                    ElseIf DuongKinhThepCau = 8 Then
                        ChieuDaiThepBuoc = 60
                    ElseIf DuongKinhThepCau = 10 Then
                        ChieuDaiThepBuoc = 80
                    Else
                        ChieuDaiThepBuoc = 100
                    End If

                    ' Closed stirrup: twice the sum of both clear column sides plus the extra
                    ' length. For example, sides 300 and 400, cover 25 and diameter 8 give (250 +
                    ' 350 + 60)*2 = 1320. The count is the vertical count computed from the height
                    ' total.
                    ls_TableThepCK.Add(New SteelInfor With {
                        .Block = "TH.14",
                        .SH = "4",
                        .L1 = Math.Round(B1_Cot - 2 * ChieuDayBVCauChu, 0),
                        .L2 = Math.Round(B2_Cot - 2 * ChieuDayBVCauChu, 0),
                        .M = Math.Round(ChieuDaiThepBuoc, 0),
                        .DK = DuongKinhThepCau,
                        .SL1 = number_thep_chan_cot_doc,
                        .SLA = SLA * number_thep_chan_cot_doc,
                        .DAI = Math.Round(((B1_Cot - 2 * ChieuDayBVCauChu + (B2_Cot - 2 * ChieuDayBVCauChu) + ChieuDaiThepBuoc) * 2), 0),
                        .TongChieuDai = Math.Round(((B1_Cot - 2 * ChieuDayBVCauChu + (B2_Cot - 2 * ChieuDayBVCauChu) + ChieuDaiThepBuoc) * 2 * SLA), 2),
                        .TrongLuong = Math.Round(((B1_Cot - 2 * ChieuDayBVCauChu + (B2_Cot - 2 * ChieuDayBVCauChu) + ChieuDaiThepBuoc) * 2 * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCau ^ 2), 2),
                        .TL = Math.Round(((B1_Cot - 2 * ChieuDayBVCauChu + (B2_Cot - 2 * ChieuDayBVCauChu) + ChieuDaiThepBuoc) * 2 * SLA * (DV_CHUYEN_DOI_kL) * DuongKinhThepCau ^ 2), 2)
                    })

                    ' Ends the transaction without committing; nothing in the shown code writes
                    ' through it.
                    ts.Dispose()
                End If
            End Using
        End Using

        ' Runs after both Using blocks have closed, so the length correction on each row executes
        ' without the document lock. It runs once per row, in insertion order.
        For Each Data_Steel As SteelInfor In ls_TableThepCK
            Data_Steel.Hieu_Chinh_Chieu_Dai()
        Next
        ' The result holds the same list instance that was built above, rather than a copy of it.
        ListCK.Steels = ls_TableThepCK

        ' The returned object always holds at least four rows: two cau rows, one giáp cường row
        ' and the stirrup row. It holds at most eight.
        Return ListCK
    End Function

End Class
