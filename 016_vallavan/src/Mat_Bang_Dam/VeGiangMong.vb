' Draws reinforced beam cross-sections into the AutoCAD drawing and builds a steel schedule row
' for each beam. Extent_Giang_mong is meant to run first: it refreshes every beam and lengthens
' each top-level beam by its Delta. Draw_Giang_mong(list) then takes one base point and calls the
' per-beam overload for each beam inside a single transaction. Each call places its section on a
' grid through CalculateLocation and draws the concrete, bars, leaders, elevation marks, the
' layers below the beam and the width dimensions, then returns a CauKienInfor with its bar list.
' The module-level PickLocation is shared: it is handed to the point prompt, read back as the grid
' base, and overwritten by every per-beam call.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.xData
Imports vallavan.Mat_Bang_Dam.DrawDimDamGiaThem
Imports vallavan.Mat_Bang_Dam.GiangMong
Imports vallavan.Mat_Bang_Dam.MatBangDam
Imports sxcad.sapTable
Imports sxcad.TabTool_TinhThep

Namespace Mat_Bang_Dam
Module VeGiangMong
    ''' <summary>
    ''' Each beam and each beam in its BMS list has UpdateFrom called first, so the values read
    ''' afterwards are current. Only the top-level beams in allbeams get a Delta and a longer L. L
    ''' grows on every call, so running this twice on the same beams adds Delta twice.
    ''' </summary>
    Sub Extent_Giang_mong(ByVal allbeams As List(Of GiangMong))

        Dim dx As Double = 30
        Dim listGiangMong As List(Of GiangMong) = New List(Of GiangMong)
        For Each gm In allbeams
            gm.UpdateFrom()
            listGiangMong.Add(gm)
            ' Child beams in BMS are refreshed here but are neither given a Delta nor lengthened.
            For Each g In gm.BMS

                g.UpdateFrom()
                listGiangMong.Add(g)
            Next
        Next

        ' Delta is the sum GetBP + GetBT scaled by 1000. Every Delta is stored in this loop before
        ' the next loop changes any L.
        For Each gm In allbeams
            gm.Delta = 1000 * (gm.GetBP + gm.GetBT)
        Next
        ' L keeps its previous value plus Delta. For example, L = 4500 and Delta = 200 give L =
        ' 4700, which the drawing later rounds to a whole number for Length.
        For Each gm In allbeams
            gm.L += gm.Delta
        Next
    End Sub
    ''' <summary>
    ''' Runs the whole batch. It draws every beam in gms in list order, keeps only the results that
    ''' carry steel, and draws one schedule table for them at the end.
    ''' </summary>
    Sub Draw_Giang_mong(gms As List(Of GiangMong))
        Dim rs As List(Of CauKienInfor) = New List(Of CauKienInfor)


        ' The document lock is held from the point prompt to the end of the transaction. DrawTable
        ' runs only after the lock has been released.
        Using doc.LockDocument

            Khoi_Tao_sxcad()
            ChonDiemChen(Point3d.Origin, PickLocation, "Chọn vị trí đặt giằng móng")

            Using Trans As Transaction = StartTransaction(HostApplicationServices.WorkingDatabase)

                ' p is copied from PickLocation right after the prompt and stays the grid origin
                ' for the whole loop. It has to be copied because every per-beam call overwrites
                ' PickLocation with its own cell position.
                Dim p As Point3d = PickLocation.Move(0, 0, 0)
                Dim i As Integer = 0
                For Each gm In gms
                    ' i is the beam's position in gms. CalculateLocation turns it into a grid
                    ' cell, and total = gms.Count sets how many beams go on each grid line.
                    Dim row = Draw_Giang_mong(gm, p, i, gms.Count)
                    i += 1
                    ' A result is left out of the table when it is Nothing or has an empty Steels
                    ' list.
                    If row IsNot Nothing AndAlso row.Steels.Any() Then
                        rs.Add(row)
                    End If
                Next
                ' Everything the per-beam calls add to the drawing is committed together, once the
                ' whole loop has finished.
                Trans.Commit()
            End Using


        End Using

        ' DrawTable is skipped when no beam produced any steel rows.
        If rs.Any Then
            DrawTable(rs)
        End If

    End Sub
    ''' <summary>
    ''' Shared position state. Before the loop it is the picked base point. After each per-beam call
    ''' it is that beam's cell origin, which the elevation dimensions read back through
    ''' PickLocation.Y.
    ''' </summary>
    Public Property PickLocation As Point3d = Point3d.Origin
    ''' <summary>
    ''' Width of the lower layer to the left of the beam. GetB1 + B + GetB2 always adds up to W. For
    ''' example, W = 600, B = 220 and DWx - Dx = 100 give B1 = 280 and B2 = 100.
    ''' </summary>
    Public Function GetB1(gm As GiangMong) As Double
        Return gm.W - gm.B - (gm.DWx - gm.Dx)

    End Function
    ''' <summary>
    ''' Width of the lower layer to the right of the beam. It can be zero or negative, and the
    ''' dimension branches near the end of Draw_Giang_mong depend on its sign.
    ''' </summary>
    Public Function GetB2(gm As GiangMong) As Double
        Return gm.DWx - gm.Dx
    End Function
    ''' <summary>
    ''' Maps a running index to a grid cell. The cells fill one line of cols cells at a time, and a
    ''' page holds rows × cols cells. Each page is shifted down by blocky and each line by spacey.
    ''' Example: index 23, rows = 10, cols = 4 gives indexInPage 23, page 0, xIndex 3 and yIndex 5,
    ''' so the cell is at (X + 3·spacex, Y − 5·spacey).
    ''' </summary>
    Function CalculateLocation(ByVal bspt As Point3d, index As Integer, rows As Integer, cols As Integer, spacex As Double,
                               spacey As Double, blocky As Double) As Point3d
        Dim Location As Point3d

        Dim indexInPage As Integer = index Mod (rows * cols)
        ' Integer division done as Floor of a Double quotient. For non-negative indexes this
        ' matches ordinary integer division.
        Dim Page As Integer = Math.Floor(index / (rows * cols))
        Dim xIndex As Integer = indexInPage Mod cols
        Dim yIndex As Integer = Math.Floor(indexInPage / cols)

        Location = New Point3d(bspt.X + xIndex * spacex,
                               bspt.Y - yIndex * spacey - Page * blocky,
                               0)

        Return Location
    End Function
    ''' <summary>
    ''' Draws one beam section at its grid cell and returns that beam's schedule row. The name, the
    ''' count and the list of bars come from gm. The drawing branch is chosen from the bar counts
    ''' ThanhSo1 and ThanhSo7, and the table branch further down follows the same choice, so both
    ''' stay in step. n is only read here; the caller advances its own counter.
    ''' </summary>
    Public Function Draw_Giang_mong(gm As GiangMong, p0 As Point3d, ByRef n As Integer, total As Integer) As CauKienInfor

        ' The function-name variable holds the result object, and Steels is filled only as the
        ' last step.
        Draw_Giang_mong = New CauKienInfor() With {.TenCK = gm.Name, .SoluongCK = gm.Count}
        Draw_Giang_mong.Steels = New List(Of SteelInfor)
        Dim s As List(Of SteelInfor) = New List(Of SteelInfor)
        ' From here on, any runtime error in this function skips the failing statement and
        ' execution carries on with the next one.
        On Error Resume Next
        Dim col As Integer = 10
        Dim rows As Integer
        ' Beams per grid line: 10 when there are more than 20 beams, otherwise half the total
        ' rounded up. For example, 7 beams give Ceiling(3.5) = 4 and 1 beam gives 1.
        If total > 20 Then
            rows = 10
        Else
            rows = Math.Ceiling(0.5 * total)

        End If
        Dim spaceX As Double = 2000
        Dim spaceY As Double = 2000 + 500

        ' col fills the rows parameter and rows fills the cols parameter, so rows here is the
        ' number of beams per line. With total = 7 that is 4 per line and 10 lines per page. The
        ' page step is one full page of lines (col × spaceY).
        PickLocation = CalculateLocation(p0, n, col, rows, spaceX, spaceY, col * spaceY)
        ' bv is taken once and subtracted from each face in all the bar geometry and bar lengths
        ' below.
        Dim bv As Double = bv_thep()
        'Vẽ giằng móng
        Dim ghi_chu As String
        Dim sokygiang As Double
        Dim Length As Double
        Dim B0 As Double
        Dim B1 As Double
        Dim B2 As Double
        Dim H As Double
        Dim H1 As Double
        Dim Htong As Double
        Dim Caodo As Double
        Dim ThanhSo1 As Double
        Dim ThanhSo1D As Double
        Dim ThanhSo2D As Double
        Dim ThanhSo2A As Double
        Dim ThanhSo3 As Double
        Dim ThanhSo3D As Double
        Dim ThanhSo4D As Double
        Dim ThanhSo4A As Double
        Dim ThanhSo5 As Double
        Dim ThanhSo5D As Double
        Dim ThanhSo6 As Double
        Dim ThanhSo6D As Double
        Dim ThanhSo7 As Double
        Dim ThanhSo7D As Double
        ghi_chu = gm.Name
        sokygiang = gm.Count
        Length = Math.Round(gm.L, 0)
        B0 = gm.B
        B1 = GetB1(gm)
        B2 = GetB2(gm)
        H = gm.H1
        H1 = gm.H2
        ' The first two foundation types add H2 into Htong, and every other type uses H1 only.
        ' Htong is used only for the lower elevation text CTCaoDo.
        If gm.LoaiMong = TaoGMWPF.CacLoaiMong(0) Then
            Htong = gm.H1 + gm.H2
        ElseIf gm.LoaiMong = TaoGMWPF.CacLoaiMong(1) Then
            Htong = gm.H1 + gm.H2
        Else

            Htong = gm.H1
        End If


        ' CaoDo is compared in its own units while Htong is divided by 1000 first. Example: CaoDo
        ' = -0.5, H1 = 300, H2 = 200 give Htong = 500, Cd = -1.0 and the text "- 1.00". Exactly 0
        ' is written with the %%p plus/minus code.
        Dim Cd As Double = gm.CaoDo - Htong / 1000
        Dim CTCaoDo As String
        If Cd = 0 Then
            CTCaoDo = "%%p 0.00"
        ElseIf Cd > 0 Then
            CTCaoDo = "+ " & Cd.ToString("F2")
        Else
            CTCaoDo = "- " & Math.Abs(Cd).ToString("F2")
        End If
        ThanhSo1 = gm.ThanhSo1SL
        ThanhSo1D = gm.ThanhSo1D
        ThanhSo2D = gm.ThanhSo2D
        ThanhSo2A = gm.ThanhSo2A
        ThanhSo3 = gm.ThanhFaSL
        ThanhSo3D = gm.ThanhFaD
        ThanhSo4D = gm.ThanhDaiD
        ThanhSo4A = gm.ThanhDaiA
        ThanhSo5 = gm.ThanhSo3SL
        ThanhSo5D = gm.ThanhSo3D
        ThanhSo6 = gm.ThanhSo4SL
        ThanhSo6D = gm.ThanhSo4D
        ThanhSo7 = gm.ThanhSo5SL
        ThanhSo7D = gm.ThanhSo5D
        ' Bar callouts as count, %%c diameter symbol and diameter, for example "3%%c16". The AD
        ' forms put the spacing after "a", for example "%%c8a200".
        Dim Mota0 As String = ThanhSo1 & "%%c" & ThanhSo1D
        Dim MotaSo2 As String = ThanhSo7 & "%%c" & ThanhSo7D
        Dim MotaSo3 As String = ThanhSo5 & "%%c" & ThanhSo5D
        Dim MotaSo4 As String = ThanhSo6 & "%%c" & ThanhSo6D
        Dim MotaSo2AD As String = "%%c" & ThanhSo2D & "a" & ThanhSo2A
        Dim MotaSo3AD As String = ThanhSo3 & "%%c" & ThanhSo3D
        Dim MotaSo4AD As String = "%%c" & ThanhSo4D & "a" & ThanhSo4A

        ' All section geometry is drawn at offsets from this cell origin. The $-joined context_1
        ' below packs the beam's name, cover, count, sizes and bar data in a fixed order and is
        ' passed unchanged to every HinhHopChuNhat call for this beam.
        Dim pWx As Double = PickLocation.X + 0.0
        Dim pWy As Double = PickLocation.Y + 0.0
        'Vẽ giằng móng
        Dim context_1 As String = ghi_chu & "$" & bv & "$" & sokygiang & "$" & Length & "$" & B0 & "$" & B1 & "$" & B2 & "$" &
                  H & "$" & H1 & "$" & Htong & "$" & ThanhSo1 & "$" & ThanhSo1D & "$" & ThanhSo5 & "$" & ThanhSo5D & "$" &
                  ThanhSo6 & "$" & ThanhSo6D & "$" & ThanhSo7 & "$" & ThanhSo7D & "$" & ThanhSo2D & "$" & ThanhSo2A & "$" &
                  ThanhSo3 & "$" & ThanhSo3D & "$" & ThanhSo4D & "$" & ThanhSo4A
        Dim soThanh As Double
        Dim ThanhSo8 As Double
        Dim ThanhSo9 As Double
        Dim ThanhSo10 As Double
        Dim ThanhSo11 As Double
        ' Assigns the mark numbers for the optional bars. Marks 1 and 2 are the main bars and
        ' soThanh (3) is the stirrup. The extra top bars (ThanhSo8), extra bottom bars (ThanhSo9)
        ' and the reinforcing pair (ThanhSo10 and ThanhSo11) take the next numbers in that order,
        ' and only bars that exist get one. Example: no extra top bars, 2 extra bottom bars and
        ' ThepTangCuong on give ThanhSo9 = 4, ThanhSo10 = 5, ThanhSo11 = 6. Any mark left
        ' unassigned stays 0.
        If ThanhSo5 > 0 And ThanhSo6 > 0 And gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo8 = 4
            ThanhSo9 = 5
            ThanhSo10 = 6
            ThanhSo11 = 7
        ElseIf ThanhSo5 > 0 And ThanhSo6 > 0 And Not gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo8 = 4
            ThanhSo9 = 5
        ElseIf ThanhSo5 > 0 And ThanhSo6 = 0 And gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo8 = 4
            ThanhSo10 = 5
            ThanhSo11 = 6
        ElseIf ThanhSo5 > 0 And ThanhSo6 = 0 And Not gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo8 = 4
        ElseIf ThanhSo5 = 0 And ThanhSo6 > 0 And gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo9 = 4
            ThanhSo10 = 5
            ThanhSo11 = 6
        ElseIf ThanhSo5 = 0 And ThanhSo6 > 0 And Not gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo9 = 4
        ElseIf ThanhSo5 = 0 And ThanhSo6 = 0 And gm.ThepTangCuong Then
            soThanh = 3
            ThanhSo10 = 4
            ThanhSo11 = 5
        Else
            soThanh = 3
        End If


        ' Draws the beam's own concrete body with width B0, length Length and height H, with its
        ' lower-left corner at the cell origin.
        HinhHopChuNhat(pWx, pWy, context_1, LA_BT, B0, Length, H, "MC", KH:=Khoi3dGiang,
                       SL:=1, SLA:=sokygiang, TenCauKien:=ghi_chu, SLCauKien:=sokygiang)

        ' Extra inset beyond the cover bv, used to place the bar centre lines.
        Dim vitrithep As Double = 15
        ' Spacing between the bars of one layer across the clear width B0 − 2·bv, divided into
        ' count − 1 gaps. Example: B0 = 220, bv = 25, 3 bars give 170 / 2 = 85. A count of 1 makes
        ' the divisor zero, which in Double arithmetic gives infinity rather than an error. S3, S4
        ' and S5 are only used under the ThanhSo5 > 0, ThanhSo6 > 0 and ThepTangCuong tests
        ' further down.
        Dim S1 As Double = (B0 - 2 * bv) / (ThanhSo1 - 1)
        Dim S2 As Double = (B0 - 2 * bv) / (ThanhSo7 - 1)
        Dim S3 As Double = (B0 - 2 * bv) / (ThanhSo5 - 1)
        Dim S4 As Double = (B0 - 2 * bv) / (ThanhSo6 - 1)
        Dim S5 As Double = (B0 - 2 * bv) / (ThanhSo3 - 1)
        ' Stirrup count along the beam is the rounded Length / spacing plus one. Example: 5000 /
        ' 200 gives 26. Math.Round rounds halves to even, so 2.5 becomes 2.
        Dim soluongthepngang As Double = Math.Round(Length / ThanhSo2A, 0) + 1
        ' With no bottom bar count this is the single-layer layout. Bar 1 is drawn as an array at
        ' the bottom and bar 2 as straight ties across the width. Leaders with numbered bubbles
        ' put label 1 on the left and label 2 on the right.
        If ThanhSo7 = 0 Then
            AddTH2MC_Ar(pWx + vitrithep + bv, pWy + bv + vitrithep, Length - 2 * bv, B0 - 2 * (bv + vitrithep),
                        S1, ghi_chu, sokygiang, "1", ThanhSo1D, 1, xmb:="MIVELIA.MBD.TCT.MC")
            AddTH3M(pWx, pWy, B0, bv + vitrithep, 0, bv + vitrithep, B0 - 2 * bv, bv, "B", ghi_chu,
                    sokygiang, 2, ThanhSo2D, Math.Round(Length / ThanhSo2A, 0) + 1, xmb:="MIVELIA.MBD.TCT.MB")
            Addline1(B0 - (bv + vitrithep), bv + vitrithep, B0 - (bv + vitrithep), 50 * 3, LA_KHAC, pWx, pWy, Nothing)
            Addline1(bv + vitrithep, bv + vitrithep, bv + vitrithep, 50 * 3, LA_KHAC, pWx, pWy, Nothing)
            Addline1(B0 - (bv + vitrithep), 50 * 3, -50 * 5, 50 * 3, LA_KHAC, pWx, pWy, Nothing)
            AddCircle(pWx - 50 * 5 - 50 * 1, pWy + 50 * 3, 50, LA_KHAC)
            Addtext(pWx - 50 * 5 + 50 * 0.6, pWy + 50 * 3 + 50 * 0.3, caochu_MD(), ThanhSo1 & "%%C" & ThanhSo1D, LA_TEXT, 0.7)
            Addtext(pWx - 50 * 5 - 50 * 2 + 50 * 0.6, pWy + 50 * 3 - 50 * 0.6, caochu_MD(), "1", LA_TEXT, 0.7)
            Addline1(B0 / 2, 200, B0 + 50 * 5, 200, LA_KHAC, pWx, pWy, Nothing)
            Addline1(B0 / 2, bv + vitrithep + 10, B0 / 2, 200, LA_KHAC, pWx, pWy, Nothing)
            AddCircle(pWx + B0 + 50 * 5 + 50 * 1, pWy + 200, 50, LA_KHAC)
            Addtext(pWx + B0 + 50 * 0.6, pWy + 200 + 50 * 0.3, caochu_MD(), "%%C" & ThanhSo2D & ky_hieu_rai_thep_MD() & ThanhSo2A, LA_TEXT, 0.7)
            Addtext(pWx + B0 + 50 * 5 + 50 * 0.6, pWy + 200 - 50 * 0.6, caochu_MD(), "2", LA_TEXT, 0.7)
        Else
            ' Layout for one top bar and one bottom bar. The top bar is bent down at both ends
            ' (legs H − 2·bv), the bottom bar is a single straight bar, and the ties drawn as mark
            ' 3 run upright through the middle of the section.
            If ThanhSo1 = 1 AndAlso ThanhSo7 = 1 Then
                AddTH9MC(pWx + B0 / 2, pWy + H - bv - vitrithep, H - 2 * bv, Length - 2 * bv, H - 2 * bv, ghi_chu,
                         sokygiang, "1", ThanhSo1D, 1, xmb:="MIVELIA.MBD.TCT.MC")
                AddTH2MC(pWx + B0 / 2, pWy + bv + vitrithep, Length - 2 * bv, ghi_chu, sokygiang, "2", ThanhSo7D,
                         1, xmb:="MIVELIA.MBD.TCT.MC")
                AddTH3M(pWx, pWy, B0 / 2, 0, B0 / 2, H, H - 2 * bv, bv, "R", ghi_chu, sokygiang,
                        "3", ThanhSo2D, soluongthepngang, xmb:="MIVELIA.MBD.TCT.MB")
                Addline1(B0 / 2, H - bv - vitrithep, -50 * 5, H - bv - vitrithep, LA_KHAC, pWx, pWy, Nothing)
                AddCircle(pWx - 50 * 5 - 50 * 1, pWy + H - bv - vitrithep, 50, LA_KHAC)
                Addtext(pWx - 50 * 5 + 50 * 0.6, pWy + H - bv - vitrithep + 50 * 0.3, caochu_MD(), ThanhSo1 & "%%C" & ThanhSo1D, LA_TEXT, 0.7)
                Addtext(pWx - 50 * 5 - 50 * 2 + 50 * 0.6, pWy + H - bv - vitrithep - 50 * 0.6, caochu_MD(), "1", LA_TEXT, 0.7)
                Addline1(B0 / 2, bv + vitrithep, -50 * 5, bv + vitrithep, LA_KHAC, pWx, pWy, Nothing)
                AddCircle(pWx - 50 * 5 - 50 * 1, pWy + bv + vitrithep, 50, LA_KHAC)
                Addtext(pWx - 50 * 5 + 50 * 0.6, pWy + bv + vitrithep + 50 * 0.3, caochu_MD(), ThanhSo7 & "%%C" & ThanhSo7D, LA_TEXT, 0.7)
                Addtext(pWx - 50 * 5 - 50 * 2 + 50 * 0.6, pWy + bv + vitrithep - 50 * 0.6, caochu_MD(), "2", LA_TEXT, 0.7)

                Addline1(B0 / 2 - 10, H / 2, B0 + 50 * 5, H / 2, LA_KHAC, pWx, pWy, Nothing)
                AddCircle(pWx + B0 + 50 * 5 + 50 * 1, pWy + H / 2, 50, LA_KHAC)
                Addtext(pWx + B0 + 50 * 0.6, pWy + H / 2 + 50 * 0.3, caochu_MD(),
                        "%%C" & ThanhSo2D & ky_hieu_rai_thep_MD() & ThanhSo2A, LA_TEXT, 0.7)
                Addtext(pWx + B0 + 50 * 5 + 50 * 0.6, pWy + H / 2 - 50 * 0.6, caochu_MD(), "3", LA_TEXT, 0.7)
            Else

                ' General layout. The top bars are bent at both ends and laid as an array at
                ' spacing S1, the bottom bars are straight at spacing S2, and the closed stirrup
                ' takes mark soThanh. Leaders run up above the section to H + 100 and down below
                ' it to −100, with their bubbles placed to the left at x = −250.
                AddTH9MC_Ar(pWx + vitrithep + bv, pWy + H - bv - vitrithep, H - 2 * bv, Length - 2 * bv, H - 2 * bv,
                            B0 - 2 * (bv + vitrithep), S1, ghi_chu, sokygiang, "1", ThanhSo1D, 1,
                            xmb:="MIVELIA.MBD.TCT.MC")
                AddTH2MC_Ar(pWx + vitrithep + bv, pWy + bv + vitrithep, Length - 2 * bv, B0 - 2 * (bv + vitrithep),
                            S2, ghi_chu, sokygiang, "2", ThanhSo7D, 1, xmb:="MIVELIA.MBD.TCT.MC")
                AddTH14(pWx, pWy, 0, 0, B0, H, bv, ghi_chu, sokygiang, soThanh, ThanhSo2D, soluongthepngang,
                        xmb:="MIVELIA.MBD.TCT.MB")
                Addline1(bv + 15, H - bv - 15, bv + 15, H + 50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Addline1(B0 - bv - 15, H - bv - 15, B0 - bv - 15, H + 50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Addline1(B0 - bv - 15, H + 50 * 2, -50 * 5, H + 50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Duong_Tron(-50 * 5 - 50 * 1.25, H + (50 * 2), pWx, pWy, caochu_MD, LA_KHAC)
                AddTextSXC(-331, H + 50 * 2 - 31, "1", caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                AddTextSXC(-50 * 5 + 15, H + 50 * 2 + 50 * 0.3, Mota0, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)

                Addline1(bv + 15, bv + 15, bv + 15, -50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Addline1(B0 - bv - 15, bv + 15, B0 - bv - 15, -50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Addline1(B0 - bv - 15, -50 * 2, -50 * 5, -50 * 2, LA_KHAC, pWx, pWy, Nothing)
                Duong_Tron(-50 * 5 - 50 * 1.25, 0 - 50 * 2, pWx, pWy, caochu_MD, LA_KHAC)
                AddTextSXC(-331, -50 * 2 - 31, "2", caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                AddTextSXC(-50 * 5 + 15, -50 * 2 + 50 * 0.3, MotaSo2, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                ' The stirrup callout goes to the right of the section, level with y = 90.
                Addline1(B0 - bv, 30 * 3, B0 + 50 * 5, 30 * 3, LA_KHAC, pWx, pWy, Nothing)
                Duong_Tron(B0 + 50 * 5 + 50 * 1.25, 30 * 3, pWx, pWy, caochu_MD, LA_KHAC)
                AddTextSXC(B0 + 50 * 5 + 39, 30 * 3 - 31, soThanh, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                AddTextSXC(B0 + 15, 30 * 3 + 50 * 0.3, MotaSo2AD, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                ' Extra top layer, drawn 40 below the main top bars at spacing S3. Its leader and
                ' its mark ThanhSo8 go to the right.
                If ThanhSo5 > 0 Then

                    AddTH9MC_Ar(pWx + vitrithep + bv, pWy + H - bv - vitrithep - 40, H - 2 * bv, Length - 2 * bv,
                                H - 2 * bv, B0 - 2 * (bv + vitrithep), S3, ghi_chu, sokygiang, ThanhSo8,
                                ThanhSo5D, 1, xmb:="MIVELIA.MBD.TCT.MC")
                    Addline1(bv + 15, H - bv - 55, bv + 15, H - bv - 55 - 50, LA_KHAC, pWx, pWy, Nothing)
                    Addline1(B0 - bv - 15, H - bv - 55, B0 - bv - 15, H - bv - 55 - 50, LA_KHAC, pWx, pWy, Nothing)

                    Addline1(bv + 15, H - bv - 55 - 50, B0 + 50 * 5, H - bv - 55 - 50, LA_KHAC, pWx, pWy, Nothing)
                    Duong_Tron(B0 + 50 * 5 + 50 * 1.25, H - bv - 55 - 50, pWx, pWy, caochu_MD, LA_KHAC)
                    AddTextSXC(B0 + 50 * 5 + 39, H - bv - 55 - 50 - 31, ThanhSo8, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                    AddTextSXC(B0 + 15, H - bv - 55 - 50 + 15, MotaSo3, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                End If
                ' Extra bottom layer, drawn 40 above the main bottom bars at spacing S4. Its
                ' leader and its mark ThanhSo9 go to the left.
                If ThanhSo6 > 0 Then
                    AddTH2MC_Ar(pWx + vitrithep + bv, pWy + bv + vitrithep + 40, Length - 2 * bv, B0 - 2 * (bv + vitrithep),
                                S4, ghi_chu, sokygiang, ThanhSo9, ThanhSo6D, 1, xmb:="MIVELIA.MBD.TCT.MC")
                    Addline1(bv + 15, bv + 55, bv + 15, bv + 55 + 50, LA_KHAC, pWx, pWy, Nothing)
                    Addline1(B0 - bv - 15, bv + 55, B0 - bv - 15, bv + 55 + 50, LA_KHAC, pWx, pWy, Nothing)

                    Addline1(B0 - bv - 15, bv + 55 + 50, -50 * 5, bv + 55 + 50, LA_KHAC, pWx, pWy, Nothing)
                    Duong_Tron(-50 * 5 - 50 * 1.25, bv + 55 + 50, pWx, pWy, caochu_MD, LA_KHAC)
                    AddTextSXC(-331, bv + 55 + 50 - 31, ThanhSo9, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                    AddTextSXC(-50 * 5 + 15, bv + 55 + 50 + 15, MotaSo4, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                End If

                ' Reinforcing bars are drawn at mid-height at spacing S5, with straight ties
                ' across the width whose count uses their own spacing ThanhSo4A. Both marks share
                ' one bubble placed further left at x = −500, with the label
                ' "ThanhSo10,ThanhSo11".
                If gm.ThepTangCuong Then
                    AddTH2MC_Ar(pWx + vitrithep + bv, pWy + H / 2, Length - 2 * bv, B0 - 2 * (bv + vitrithep), S5,
                                ghi_chu, sokygiang, ThanhSo10, ThanhSo3D, 1, xmb:="MIVELIA.MBD.TCT.MC")
                    AddTH3M(pWx, pWy, B0, H / 2, 0, H / 2, B0 - 2 * bv, bv, "B", ghi_chu, sokygiang,
                            ThanhSo11, ThanhSo4D, Math.Round(Length / ThanhSo4A, 0) + 1, xmb:="MIVELIA.MBD.TCT.MB")

                    Addline1(bv + 15, H / 2, bv + 15, H / 2 + 50, LA_KHAC, pWx, pWy, Nothing)
                    Addline1(B0 - bv - 15, H / 2, B0 - bv - 15, H / 2 + 50, LA_KHAC, pWx, pWy, Nothing)
                    Addline1(B0 - bv - 15, H / 2 + 50, -50 * 10, H / 2 + 50, LA_KHAC, pWx, pWy, Nothing)
                    Duong_Tron(-50 * 10 - 50 * 1.25, H / 2 + 50, pWx, pWy, caochu_MD, LA_KHAC)
                    AddTextSXC(-601, H / 2 + 50 - 31, ThanhSo10 & "," & ThanhSo11, caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                    AddTextSXC(-50 * 10 + 15, H / 2 + 50 + 15, MotaSo3AD & "(" & MotaSo4AD & ")", caochu_MD, LA_TEXT, 0.7, 0, pWx, pWy, False)
                End If
            End If
        End If

        'Vẽ cao độ
        mdl_ve.Insert_Blog(New Point3d(pWx + B0 + B2 + 320, pWy + H, 0), "CAODO_SXC")

        Dim db1 As Double
        Caodo = gm.CaoDo
        ' Writes the top-of-beam elevation from gm.CaoDo with two decimals. Zero uses the
        ' plus/minus code, and the sign is written apart from the absolute value, so -0.35 becomes
        ' "- 0.35".
        Select Case Caodo
            Case 0
                Addtext(pWx + B0 + B2 + 320 + 150, pWy + H + 50 * 1.3, caochu_MD(), "%%p" & " " & "0.00", LA_TEXT, 0.7)
            Case Is > 0
                Addtext(pWx + B0 + B2 + 320 + 150, pWy + H + 50 * 1.3, caochu_MD(), "+" & " " & Caodo.ToString("F2"), LA_TEXT, 0.7)
            Case Else
                Addtext(pWx + B0 + B2 + 320 + 150, pWy + H + 50 * 1.3, caochu_MD(), "-" & " " & Math.Abs(Caodo).ToString("F2"), LA_TEXT, 0.7)
        End Select
        ' Vertical dimension for the beam height H, placed to the right of B0 + B2.
        AddDimSXCB_D(pWx + B0 + B2 + 270, pWy + H, pWx + B0 + B2 + 270, pWy, pWx + B0 + B2 + 370, PickLocation.Y, 90)

        ' Each foundation type decides what is drawn under the beam and sets db1, the depth below
        ' the beam bottom that the dimensions and titles are shifted down by. The first two types
        ' draw an H1-deep hatched layer and a 3D block, then a 100-deep AR-CONC layer under it, so
        ' db1 = H1 + 100. Every other type draws only the 100-deep layer, so db1 = 100.
        If gm.LoaiMong = TaoGMWPF.CacLoaiMong(0) Then
            db1 = H1 + 50 * 2
            HacthHCN(-B1, 0, B0 + B2, -H1, LA_BT, LA_KHAC, TenVatLieuHacth:="GRAVEL", XoaPoly:=True, scale_hacth:=3 * 100,
                     x0:=pWx, y0:=pWy)
            HinhHopChuNhat(pWx - B1, pWy - H1, context_1, LA_BT, B1 + B2 + B0, Length, H1, "MC", KH:=Khoi3dDa, SL:=1,
                           SLA:=sokygiang, TenCauKien:=ghi_chu, SLCauKien:=sokygiang)
            HacthHCN(-B1 - 50 * 2, -H1, B0 + B2 + 50 * 2, -H1 - 50 * 2, LA_BT, LA_KHAC, TenVatLieuHacth:="AR-CONC",
                     XoaPoly:=True, scale_hacth:=10, x0:=pWx, y0:=pWy)
            HinhHopChuNhat(pWx - B1 - 50 * 2, pWy - H1 - 50 * 2, context_1, LA_BT, B1 + B2 + B0 + 50 * 4, Length, 50 * 2,
                           "MC", KH:=Khoi3dBeTongLot, SL:=1, SLA:=sokygiang, TenCauKien:=ghi_chu, SLCauKien:=sokygiang)
            mdl_ve.Insert_Blog(New Point3d(pWx + B0 + B2 + 320, pWy - H1, 0), "CAODO_SXC")

            Addtext(pWx + B0 + B2 + 320 + 150, pWy - H1 + 50 * 1.3, caochu_MD(), CTCaoDo, LA_TEXT, 0.7)
            AddDimSXCB_D(pWx + B0 + B2 + 270, pWy, pWx + B0 + B2 + 270, pWy - H1, pWx + B0 + B2 + 370, PickLocation.Y, 90)
            AddDimSXCB_D(pWx + B0 + B2 + 270, pWy - H1, pWx + B0 + B2 + 270, pWy - H1 - 50 * 2, pWx + B0 + B2 + 370, PickLocation.Y, 90)
        Else

            If gm.LoaiMong = TaoGMWPF.CacLoaiMong(1) Then
                db1 = H1 + 50 * 2
                HacthHCN(-B1, 0, B0 + B2, -H1, LA_BT, LA_KHAC, TenVatLieuHacth:="ANSI31", XoaPoly:=True, scale_hacth:=3 * 100,
                         x0:=pWx, y0:=pWy)
                HinhHopChuNhat(pWx - B1, pWy - H1, context_1, LA_BT, B1 + B2 + B0, Length, H1, "MC", KH:=Khoi3dGach,
                               SL:=1, SLA:=sokygiang, TenCauKien:=ghi_chu, SLCauKien:=sokygiang)
                HacthHCN(-B1 - 50 * 2, -H1, B0 + B2 + 50 * 2, -H1 - 50 * 2, LA_BT, LA_KHAC, TenVatLieuHacth:="AR-CONC",
                         XoaPoly:=True, scale_hacth:=10, x0:=pWx, y0:=pWy)
                HinhHopChuNhat(pWx - B1 - 50 * 2, pWy - H1 - 50 * 2, context_1, LA_BT, B1 + B2 + B0 + 50 * 4, Length,
                               50 * 2, "MC", KH:=Khoi3dBeTongLot, SL:=1, SLA:=sokygiang, TenCauKien:=ghi_chu,
                               SLCauKien:=sokygiang)

                mdl_ve.Insert_Blog(New Point3d(pWx + B0 + B2 + 320, pWy - H1, 0), "CAODO_SXC")

                Addtext(pWx + B0 + B2 + 320 + 150, pWy - H1 + 50 * 1.3, caochu_MD(), CTCaoDo, LA_TEXT, 0.7)
                AddDimSXCB_D(pWx + B0 + B2 + 270, pWy, pWx + B0 + B2 + 270, pWy - H1,
                             pWx + B0 + B2 + 370, PickLocation.Y, 90)

                AddDimSXCB_D(pWx + B0 + B2 + 270, pWy - H1, pWx + B0 + B2 + 270, pWy - H1 - 50 * 2,
                             pWx + B0 + B2 + 370, PickLocation.Y, 90)
            Else
                db1 = 50 * 2
                HacthHCN(-B1, 0, B0 + B2, -db1, LA_BT, LA_KHAC, TenVatLieuHacth:="AR-CONC", XoaPoly:=True, scale_hacth:=hatch_bt_MD,
                         x0:=pWx, y0:=pWy)
                HinhHopChuNhat(pWx - B1, pWy - db1, context_1, LA_BT, B1 + B2 + B0, Length, db1, "MC",
                               KH:=Khoi3dBeTongLot, SL:=1, SLA:=sokygiang, TenCauKien:=ghi_chu, SLCauKien:=sokygiang)
                mdl_ve.Insert_Blog(New Point3d(pWx + B0 + B2 + 320, pWy, 0), "CAODO_SXC")

                Addtext(pWx + B0 + B2 + 320 + 150, pWy + 50 * 1.3, caochu_MD(), CTCaoDo, LA_TEXT, 0.7)
                AddDimSXCB_D(pWx + B0 + B2 + 270, pWy, pWx + B0 + B2 + 270, pWy - 50 * 2,
                             pWx + B0 + B2 + 370, PickLocation.Y, 90)
            End If
        End If
        ' Width dimensions under the layers. Each non-zero part among B1, B0 and B2 gets its own
        ' dimension, and one more row below gives the overall B1 + B0 + B2. Example: db1 = 300
        ' puts the first row at y = −400. If B1 or B2 is negative, none of the branches match and
        ' no width dimension is drawn.
        If B1 = 0 And B2 > 0 Then
            AddDimSXC(0, -db1 - 50 * 2, B0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
            AddDimSXC(B0, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
            AddDimSXC(-B1, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0,
                      -db1 - 50 * 2 - 50 * 2 - 50 * 3, Goc:=0, pWx, pWy, 0)
        Else
            If B2 = 0 And B1 > 0 Then
                AddDimSXC(-B1, -db1 - 50 * 2, 0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
                AddDimSXC(0, -db1 - 50 * 2, B0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
                AddDimSXC(-B1, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0,
                          -db1 - 50 * 2 - 50 * 2 - 50 * 3, Goc:=0, pWx, pWy, 0)
            Else
                If B1 = 0 And B2 = 0 Then
                    AddDimSXC(0, -db1 - 50 * 2, B0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
                    AddDimSXC(-B1, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2 - 50 * 3, Goc:=0,
                              pWx, pWy, 0)
                Else
                    If B1 > 0 And B2 > 0 Then
                        AddDimSXC(-B1, -db1 - 50 * 2, 0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
                        AddDimSXC(0, -db1 - 50 * 2, B0, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx, pWy, 0)
                        AddDimSXC(B0, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0, -db1 - 50 * 2 - 50 * 2, Goc:=0, pWx,
                                  pWy, 0)
                        AddDimSXC(-B1, -db1 - 50 * 2, B0 + B2, -db1 - 50 * 2, 0,
                                  -db1 - 50 * 2 - 50 * 2 - 50 * 3, Goc:=0, pWx, pWy, 0)
                    End If
                End If
            End If
        End If
        ' The title and the "(L=…, SL=…)" line sit below everything drawn, moved down by db1 so
        ' they stay clear of the lower layers. %%u underlines them.
        Addtext(pWx - 50 * 3.4, pWy - 50 * 10.8 - db1, caochu_MD(), "%%uGIẰNG MÓNG" & " " & ghi_chu,
                LA_TEXT, 0.7)
        Addtext(pWx - 50 * 2, pWy - 50 * 10.8 - db1 - 50 * 2.8, caochu_MD(),
                "%%u" & "(L=" & Length & "," & " " & "SL=" & sokygiang & ")", LA_TEXT, 0.7)


        ' sl1 is the number of identical beams. Every SLA value below is the per-beam count times
        ' sl1.
        Dim sl1 As Decimal = sokygiang
        ' Each row's weight is total length × this factor × diameter², rounded to 2 decimals, with
        ' the lengths in the same units as Length and B0.
        Dim dai_ngam As Decimal = 0.00000616537558266997D
        Using Trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim brs As List(Of BlockReference) = New List(Of BlockReference)
            ' The table branches repeat the drawing branches (no bottom bars, one-and-one,
            ' general), so the marks and bar shapes in the table match what was drawn.
            If ThanhSo7 = 0 Then
                Dim dai_ngang As Decimal = Length - 2 * bv
                Dim d As Decimal = ThanhSo1D
                Dim dai_canh As Decimal = dai_ngang
                Dim sl2 As Decimal = ThanhSo1
                Dim sl_c As Decimal = sl2 * sl1
                Dim dai_dam As Decimal = dai_canh * sl_c
                Dim tl As Decimal = Math.Round(dai_dam * dai_ngam * d ^ 2, 2)
                s.Add(New SteelInfor() With {.Block = "TH.2", .SH = 1, .SL1 = ThanhSo1, .DK = ThanhSo1D,
                                             .SLA = sl1 * ThanhSo1,
                                             .DAI = dai_ngang, .TongChieuDai = dai_ngang * ThanhSo1,
                                             .TrongLuong = tl, .TL = tl, .L2 = dai_ngang})

                ' The tie's cut length is the clear width plus two hooks from Moc. Its count
                ' divides the bar length Length − 2·bv by the spacing. Example: 4950 / 200 = 24.75
                ' rounds to 25, plus one gives 26.
                Dim dai_bo As Decimal = B0 - 2 * bv
                Dim moc1 As Decimal = Moc(ThanhSo2D)
                Dim d2 As Decimal = ThanhSo2D
                Dim dai_canh2 As Decimal = dai_bo + 2 * moc1
                Dim sl3 As Decimal = Math.Round(dai_ngang / ThanhSo2A, 0) + 1
                Dim sl_c2 As Decimal = sl3 * sl1
                Dim dai_dam2 As Decimal = dai_canh2 * sl_c2

                s.Add(New SteelInfor() With {.Block = "TH.3", .SH = 2, .SL1 = Math.Round(dai_ngang / ThanhSo2A, 0) + 1,
                                             .DK = ThanhSo2D,
                                             .SLA = sl1 * (Math.Round(dai_ngang / ThanhSo2A, 0) + 1),
                                             .DAI = dai_canh2,
                                             .TongChieuDai = dai_canh2 * sl_c2,
                                             .TrongLuong = Math.Round(dai_dam2 * dai_ngam * (ThanhSo2D ^ 2), 2),
                                             .TL = Math.Round(dai_dam2 * dai_ngam * ThanhSo2D ^ 2, 2), .L2 = dai_bo,
                                             .M = moc1})

            Else
                Dim dai_ngang As Decimal
                Dim dai_bo As Decimal
                Dim d As Decimal
                Dim sl2 As Decimal
                Dim sl_c As Decimal
                Dim dai_canh As Decimal
                Dim dai_dam As Decimal
                Dim tl As Decimal
                ' The bent top bar's cut length is the straight run plus two legs. Example: Length
                ' = 5000, H = 300, bv = 25 give 4950 + 2·250 = 5450, stored as L1, L2 and L3.
                If ThanhSo1 = 1 AndAlso ThanhSo7 = 1 Then
                    dai_ngang = Length - 2 * bv
                    dai_bo = (H - 2 * bv)
                    d = ThanhSo1D
                    dai_canh = dai_ngang + 2 * dai_bo
                    sl2 = ThanhSo1
                    sl_c = sl2 * sl1
                    dai_dam = dai_canh * sl_c
                    tl = Math.Round(dai_dam * dai_ngam * d ^ 2, 2)
                    s.Add(New SteelInfor() With {.Block = "TH.9", .SH = 1, .SL1 = ThanhSo1, .DK = ThanhSo1D,
                                                 .SLA = sl1 * ThanhSo1,
                                                 .DAI = dai_ngang + (2 * dai_bo),
                                                 .TongChieuDai = (dai_ngang + (2 * dai_bo)) * ThanhSo1,
                                                 .TrongLuong = tl, .TL = tl, .L1 = dai_bo, .L2 = dai_ngang, .L3 = dai_bo})

                    dai_ngang = Length - 2 * bv
                    Dim d_2 As Decimal = ThanhSo7D
                    Dim dai_canh2 As Decimal = dai_ngang
                    Dim sl3 As Decimal = ThanhSo7
                    Dim sl_c4 As Decimal = sl3 * sl1
                    Dim dai_dam4 As Decimal = dai_canh2 * sl_c4
                    Dim tl_2 As Decimal = Math.Round(dai_dam4 * dai_ngam * (d_2 ^ 2), 2)
                    s.Add(New SteelInfor() With {.Block = "TH.2", .SH = 2, .SL1 = ThanhSo7, .DK = ThanhSo7D,
                                                 .SLA = ThanhSo7 * sl1, .DAI = Length - 2 * bv,
                                                 .TongChieuDai = (Length - 2 * bv) * ThanhSo7, .TrongLuong = tl_2,
                                                 .TL = tl_2, .L2 = Length - 2 * bv})

                    ' In this layout the upright ties span the clear height H − 2·bv plus two
                    ' hooks, and their count comes from dai_ngang.
                    Dim dai_bo5 As Decimal = H - 2 * bv
                    Dim moc5 As Decimal = Moc(ThanhSo2D)
                    Dim d5 As Decimal = ThanhSo2D
                    Dim dai_cat5 As Decimal = dai_bo5 + 2 * moc5
                    Dim sl6 As Decimal = Math.Round(dai_ngang / ThanhSo2A, 0) + 1

                    Dim sl_c5 As Decimal = sl6 * sl1
                    Dim dai_dam5 As Decimal = dai_cat5 * sl_c5
                    s.Add(New SteelInfor() With {.Block = "TH.3", .SH = 3, .SL1 = Math.Round(dai_ngang / ThanhSo2A, 0) + 1,
                                                 .DK = ThanhSo2D,
                                                 .SLA = sl1 * (Math.Round(dai_ngang / ThanhSo2A, 0) + 1), .DAI = dai_cat5,
                                                 .TongChieuDai = dai_cat5 * sl_c5,
                                                 .TrongLuong = Math.Round(dai_dam5 * dai_ngam * (ThanhSo2D ^ 2), 2),
                                                 .TL = Math.Round(dai_dam5 * dai_ngam * (ThanhSo2D ^ 2), 2), .L2 = dai_bo5,
                                                 .M = moc5})
                Else


                    ' The top bar row is worked out the same way as in the one-and-one case. Only
                    ' the bar counts differ.
                    dai_ngang = Length - 2 * bv
                    dai_bo = H - 2 * bv
                    d = ThanhSo1D
                    dai_canh = dai_ngang + 2 * dai_bo
                    sl2 = ThanhSo1
                    sl_c = sl2 * sl1
                    dai_dam = dai_canh * sl_c
                    tl = Math.Round(dai_dam * dai_ngam * d ^ 2, 2)
                    s.Add(New SteelInfor() With {.Block = "TH.9", .SH = 1, .SL1 = ThanhSo1, .DK = ThanhSo1D,
                                                 .SLA = sl1 * ThanhSo1,
                                                 .DAI = dai_ngang + (2 * dai_bo),
                                                 .TongChieuDai = (dai_ngang + (2 * dai_bo)) * ThanhSo1,
                                                 .TrongLuong = tl, .TL = tl, .L1 = dai_bo, .L2 = dai_ngang, .L3 = dai_bo})

                    Dim dai_ngang2 As Decimal = Length - 2 * bv
                    Dim d_2 As Decimal = ThanhSo7D
                    Dim dai_canh2 As Decimal = dai_ngang2
                    Dim sl3 As Decimal = ThanhSo7
                    Dim sl_c4 As Decimal = sl3 * sl1
                    Dim dai_dam4 As Decimal = dai_canh2 * sl_c4
                    Dim tl_2 As Decimal = Math.Round(dai_dam4 * dai_ngam * (d_2 ^ 2), 2)

                    s.Add(New SteelInfor() With {.Block = "TH.2", .SH = 2, .SL1 = ThanhSo7, .DK = ThanhSo7D,
                                                 .SLA = ThanhSo7 * sl1, .DAI = Length - 2 * bv,
                                                 .TongChieuDai = (Length - 2 * bv) * ThanhSo7, .TrongLuong = tl_2,
                                                 .TL = tl_2, .L2 = Length - 2 * bv})

                    Dim dai_bo5 As Decimal = H - 2 * bv
                    Dim dai_ngang5 As Decimal = B0 - 2 * bv
                    Dim moc5 As Decimal = Moc(ThanhSo2D)
                    Dim d5 As Decimal = ThanhSo2D
                    ' The closed stirrup's cut length is the clear perimeter plus two hooks.
                    ' Example: H = 300, B0 = 220, bv = 25 give 2·(250 + 170) = 840 plus 2·Moc.
                    Dim dai_cat5 As Decimal = (dai_bo5 + dai_ngang5) * 2 + 2 * Moc(ThanhSo2D)
                    Dim sl6 As Decimal = Math.Round(dai_ngang2 / ThanhSo2A, 0) + 1

                    Dim sl_c5 As Decimal = sl6 * sl1
                    Dim dai_dam5 As Decimal = dai_cat5 * sl_c5
                    s.Add(New SteelInfor() With {.Block = "TH.14", .SH = 3, .SL1 = Math.Round(dai_ngang2 / ThanhSo2A, 0) + 1,
                                                 .DK = ThanhSo2D,
                                                 .SLA = sl1 * sl6,
                                                 .DAI = dai_cat5,
                                                 .TongChieuDai = dai_cat5 * sl_c5,
                                                 .TrongLuong = Math.Round(dai_dam5 * dai_ngam * (d5 ^ 2), 2),
                                                 .TL = Math.Round(dai_dam5 * dai_ngam * (d5 ^ 2), 2), .L1 = dai_bo5,
                                                 .L2 = dai_ngang5, .M = moc5})

                    ' The extra top bars use the same bent shape as bar 1 and take mark ThanhSo8.
                    If ThanhSo5 > 0 Then
                        Dim dai_ngang3 As Decimal = Length - 2 * bv
                        Dim dai_bo3 As Decimal = H - 2 * bv
                        Dim d3 As Decimal = ThanhSo5D
                        Dim dai_canh3 As Decimal = dai_ngang3 + 2 * dai_bo3
                        Dim sl2_2 As Decimal = ThanhSo5
                        Dim sl_c3 As Decimal = sl2_2 * sl1
                        Dim dai_dam3 As Decimal = dai_canh3 * sl_c3
                        Dim tl_3 As Decimal = Math.Round(dai_dam3 * dai_ngam * d3 ^ 2, 2)
                        s.Add(New SteelInfor() _
                                  With {.Block = "TH.9", .SH = ThanhSo8, .SL1 = ThanhSo5,
                                        .DK = ThanhSo5D,
                                        .SLA = ThanhSo5 * sl1,
                                        .DAI = dai_ngang3 + (2 * dai_bo3),
                                        .TongChieuDai = (dai_ngang3 + (2 * dai_bo3)) * ThanhSo5,
                                        .TrongLuong = tl_3,
                                        .TL = tl_3,
                                        .L1 = dai_bo3,
                                        .L2 = dai_ngang3,
                                        .L3 = dai_bo3})
                    End If
                    ' The extra bottom bars are straight bars of length Length − 2·bv with mark
                    ' ThanhSo9.
                    If ThanhSo6 > 0 Then
                        Dim dai_ngang4 As Decimal = Length - 2 * bv
                        Dim d4 As Decimal = ThanhSo6D
                        Dim dai_canh4 As Decimal = dai_ngang4
                        Dim sl2_3 As Decimal = ThanhSo6
                        Dim sl_c7 As Decimal = sl2_3 * sl1
                        Dim dai_dam7 As Decimal = dai_canh4 * sl_c7
                        Dim tl_4 As Decimal = Math.Round(dai_dam7 * dai_ngam * d4 ^ 2, 2)

                        s.Add(New SteelInfor() With {.Block = "TH.2", .SH = ThanhSo9, .SL1 = ThanhSo6,
                                                     .DK = ThanhSo6D,
                                                     .SLA = ThanhSo6 * sl1, .DAI = Length - 2 * bv,
                                                     .TongChieuDai = (Length - 2 * bv) * ThanhSo6, .TrongLuong = tl_4,
                                                     .TL = tl_4, .L2 = Length - 2 * bv})

                    End If

                    ' The reinforcing bars are straight, and their TongChieuDai is already
                    ' multiplied by sl1 here.
                    If gm.ThepTangCuong Then
                        Dim dai_ngang8 As Decimal = Length - 2 * bv
                        Dim d8 As Decimal = ThanhSo3D
                        Dim dai_canh8 As Decimal = dai_ngang8
                        Dim sl2_4 As Decimal = ThanhSo3
                        Dim sl_c8 As Decimal = sl2_4 * sl1
                        Dim dai_dam8 As Decimal = dai_canh8 * sl_c8
                        Dim tl_5 As Decimal = Math.Round(dai_dam8 * dai_ngam * d8 ^ 2, 2)
                        s.Add(New SteelInfor() With {.Block = "TH.2", .SH = ThanhSo10, .SL1 = ThanhSo3,
                                                     .DK = ThanhSo3D,
                                                     .SLA = sl1 * ThanhSo3, .DAI = dai_canh8,
                                                     .TongChieuDai = dai_canh8 * sl1 * ThanhSo3,
                                                     .TrongLuong = tl_5,
                                                     .TL = tl_5, .L2 = dai_ngang8})

                        ' The reinforcing ties span the clear width plus two hooks. Their count
                        ' divides the full Length, not Length − 2·bv, by ThanhSo4A.
                        Dim dai_ngang6 As Decimal = B0 - 2 * bv
                        Dim moc6 As Decimal = Moc(ThanhSo4D)
                        Dim d6 As Decimal = ThanhSo4D
                        Dim dai_bo6 As Decimal = dai_ngang6 + ((2 * moc6))
                        Dim sl36 As Decimal = Math.Round(Length / ThanhSo4A, 0) + 1
                        Dim sl_c6 As Decimal = sl36 * sl1
                        Dim dai_dam6 As Decimal = dai_bo6 * sl_c6
                        Dim tl_6 As Decimal = Math.Round(dai_dam6 * dai_ngam * (d6 ^ 2), 2)

                        s.Add(New SteelInfor() With {.Block = "TH.3", .SH = ThanhSo11,
                                                     .SL1 = Math.Round(Length / ThanhSo4A, 0) + 1,
                                                     .DK = ThanhSo4D,
                                                     .SLA = sl1 * (Math.Round(Length / ThanhSo4A, 0) + 1),
                                                     .DAI = dai_bo6, .TongChieuDai = dai_bo6 * sl_c6,
                                                     .TrongLuong = tl_6, .TL = tl_6, .L2 = dai_ngang6, .M = moc6})

                    End If

                End If
            End If

            Trans.Dispose()
        End Using

        ' Every row goes through Hieu_Chinh_Chieu_Dai before the list becomes the result. The rows
        ' stay in ascending mark order because the marks were assigned one after another.
        For Each r In s
            r.Hieu_Chinh_Chieu_Dai()
        Next

        ' The caller only puts this beam in the table when this list is not empty.
        Draw_Giang_mong.Steels = s
    End Function

End Module
End Namespace
