' Turns picked points into drawing work in the active AutoCAD document. The placement functions
' normalize or inspect two corner points, work out cover offsets, bar counts, spacing and
' direction codes, and pass the numbers to AddTH… helpers together with a fixed name string.
' Chen_Thep_Doc_Dai may run ChenThepDaiVuong first and then always runs ThepChinh_Tron. The two
' marking routines draw a three-vertex leader, a circle and two texts in model space inside one
' transaction, and one of them can tag each entity with xdata that points at a bar's ObjectId. The
' prompt functions collect the points those routines need.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Public Class cls_ChenThep

    ''' <summary>
    ''' Hands the same corner pair first to ChenThepDaiVuong and then to ThepChinh_Tron, all under
    ''' one document lock that each callee takes again for itself. It returns ObjectId.Null on every
    ''' path, so callers get no id back. Only the entities drawn by the helpers remain.
    ''' </summary>
    Public Shared Function Chen_Thep_Doc_Dai(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, KHThep As String, SLCK As Double, H As Double, LoaiThep As Double, DK As Double, KieuRaiThep As Double, SLX As Double, SLY As Double, A As Double, SoLe As Double, CoDai As Double, LoaiDai As Double, KHDai As Double, DK_Dai As Double, a_Dai As Double, bv As Double, MocThep As Double, Optional scaleDK As Double = 20) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Dim LR As Double
        'StartP và EndP xác định vị trí bắt đầu của số cây theo chiều ngang
        Using lock = EDs.DOC.LockDocument
            ' LR counts the positions at spacing a_Dai over height H, with both ends included. For
            ' example, H=1000 and a_Dai=150 give Ceiling(6.67)=7, plus 1 = 8. The value reaches
            ' ChenThepDaiVuong as SLFa.
            LR = Math.Ceiling(H / a_Dai) + 1
            ' The rectangular placement is skipped when KieuRaiThep is 2 or more or when CoDai is
            ' not positive. ThepChinh_Tron below still runs in every case.
            If KieuRaiThep < 2 AndAlso CoDai > 0 Then
                ' KHDai arrives as a Double and is turned into a String with CStr because the
                ' callee takes text. ChonBT_Thep is fixed at 1, so the callee uses bv as its
                ' offset and the DK passed here does not affect that offset.
                ChenThepDaiVuong(StartP, EndP, TenCK, SLCK, CStr(KHDai), DK_Dai, LR, bv, DK, 1)
            End If
            ThepChinh_Tron(StartP, EndP, TenCK, KHThep, SLCK, H, LoaiThep, DK, SoLe, KieuRaiThep, SLX, SLY, A, bv, MocThep, scaleDK)
        End Using
        Return resultId
    End Function
    ''' <summary>
    ''' Draws through AddTH14 for the rectangle spanned by the two points. The corners are sorted
    ''' first, so the order in which they were picked does not matter. The offset is chosen from
    ''' ChonBT_Thep.
    ''' </summary>
    Public Shared Function ChenThepDaiVuong(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, SLCK As Double, KHDai As String, DK_Dai As Double, SLFa As Double, bv As Double, DK As Double, ChonBT_Thep As Double) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Using Lock = EDs.DOC.LockDocument
            ' Point3d.Origin is always (0,0,0), so x0 and y0 are zero. They are passed as a base
            ' that the helper receives next to the corners.
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            ' These swaps make x1<=x2 and y1<=y2. For example, StartP (500,800) and EndP (100,200)
            ' become x1=100, x2=500, y1=200, y2=800.
            If x2 < x1 Then
                Dim T_X0 = x1
                x1 = x2
                x2 = T_X0
            End If
            If y2 < y1 Then
                Dim T_Y0 = y1
                y1 = y2
                y2 = T_Y0
            End If
            Dim bv_Dai As Double
            ' A positive ChonBT_Thep uses the cover bv as it is. Otherwise the offset is the
            ' negative of half the diameter plus 3; for example, DK=20 gives -(10+3) = -13.
            If ChonBT_Thep > 0 Then
                bv_Dai = bv
            Else
                bv_Dai = -(DK / 2 + 3)
            End If
            AddTH14(x0, y0, x1, y1, x2, y2, bv_Dai, TenCK, SLCK, KHDai, DK_Dai, SLFa, "MIVELIA.MBD.TCT.MB")
        End Using
        Return resultId
    End Function
    ''' <summary>
    ''' Unlike ChenThepDaiVuong, this method leaves the corners unsorted, because the pick direction
    ''' picks the DT letter handed to AddTH3M. LR is the span along that direction less the offset
    ''' at both ends.
    ''' </summary>
    Public Shared Function ChenThepDaiMoc(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, SLCK As Double, KHDai As String, DK_Dai As Double, SLFa As Double, bv As Double, DK As Double, ChonBT_Thep As Double) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Using Lock = EDs.DOC.LockDocument
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            Dim bv_Dai As Double
            If ChonBT_Thep > 0 Then
                bv_Dai = bv
            Else
                bv_Dai = -(DK / 2 + 3)
            End If
            Dim DT As String = String.Empty
            Dim LR As Double = 0
            ' A pick counts as horizontal or vertical when the other coordinate drifts by at most
            ' 20 drawing units. For example, (0,0) to (1000,15) with bv_Dai=25 gives DT="T" and
            ' LR=1000-50=950. With bv_Dai=-13 the same pick gives 1026.
            If x2 > x1 AndAlso Math.Abs(y2 - y1) <= 20 Then
                DT = "T"
                LR = x2 - x1 - 2 * bv_Dai
            ElseIf x2 < x1 AndAlso Math.Abs(y2 - y1) <= 20 Then
                DT = "B"
                LR = x1 - x2 - 2 * bv_Dai
            ElseIf y2 > y1 AndAlso Math.Abs(x2 - x1) <= 20 Then
                DT = "R"
                LR = y2 - y1 - 2 * bv_Dai
            ElseIf y2 < y1 AndAlso Math.Abs(x2 - x1) <= 20 Then
                DT = "L"
                LR = y1 - y2 - 2 * bv_Dai
            End If
            ' Nothing is drawn when LR is not positive. This happens when no branch matched, such
            ' as a diagonal pick beyond the 20-unit tolerance or two equal points, or when twice
            ' the offset reaches the picked span.
            If LR > 0 Then
                AddTH3M(x0, y0, x1, y1, x2, y2, LR, bv_Dai, DT, TenCK, SLCK, KHDai, DK_Dai, SLFa, "MIVELIA.MBD.TCT.MB")
            End If
        End Using
        Return resultId
    End Function
    ''' <summary>
    ''' Maps the pick direction to a numeric DT code for AddTH9R and passes the raw, unsorted
    ''' corners. The offset rule is the same as in the other placement methods.
    ''' </summary>
    Public Shared Function Thep_HaiDauMoc(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, SLCK As Double, KHDai As String, DK_Dai As Double, SLFa As Double, bv As Double, DK As Double, ChonBT_Thep As Double) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Using Lock = EDs.DOC.LockDocument
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            Dim bv_Dai As Double
            If ChonBT_Thep > 0 Then
                bv_Dai = bv
            Else
                bv_Dai = -(DK / 2 + 3)
            End If
            Dim DT As Double
            ' The first test takes any rightward pick within 20 units of horizontal, so a slight
            ' rise still gives 1. Cases that no branch matches leave DT at its default 0, and
            ' AddTH9R is still called. Examples are x2<x1 with y2 equal to y1, and x2 equal to x1.
            If x2 > x1 AndAlso Math.Abs(y2 - y1) <= 20 Then
                DT = 1
            ElseIf x2 > x1 AndAlso y2 < y1 Then
                DT = 1
            ElseIf x2 < x1 AndAlso y2 > y1 Then
                DT = 2
            ElseIf x1 > x2 AndAlso y2 < y1 Then
                DT = 3
            ElseIf x2 > x1 AndAlso y2 > y1 Then
                DT = 4
            End If
            AddTH9R(x0, y0, x1, y1, x2, y2, bv_Dai, DT, TenCK, SLCK, KHDai, DK_Dai, SLFa, "MIVELIA.MBD.TCT.MB")
        End Using
        Return resultId
    End Function
    ''' <summary>
    ''' Works like Thep_HaiDauMoc but has no near-horizontal test, so any pick with y2 equal to y1
    ''' or x2 equal to x1 reaches AddTH6R with DT 0.
    ''' </summary>
    Public Shared Function Thep_MotDauMoc(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, SLCK As Double, KHDai As String, DK_Dai As Double, SLFa As Double, bv As Double, DK As Double, ChonBT_Thep As Double) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Using Lock = EDs.DOC.LockDocument
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            Dim bv_Dai As Double
            If ChonBT_Thep > 0 Then
                bv_Dai = bv
            Else
                bv_Dai = -(DK / 2 + 3)
            End If
            Dim DT As Double
            If x2 > x1 AndAlso y2 < y1 Then
                DT = 1
            ElseIf x2 < x1 AndAlso y2 > y1 Then
                DT = 2
            ElseIf x1 > x2 AndAlso y2 < y1 Then
                DT = 3
            ElseIf x2 > x1 AndAlso y2 > y1 Then
                DT = 4
            End If
            AddTH6R(x0, y0, x1, y1, x2, y2, bv_Dai, DT, TenCK, SLCK, KHDai, DK_Dai, SLFa, "MIVELIA.MBD.TCT.MB")
        End Using
        Return resultId
    End Function
    ''' <summary>
    ''' Uses the same direction codes as Thep_HaiDauMoc, including the 20-unit horizontal tolerance
    ''' and the default 0 for unmatched picks, and hands them to AddTH2R.
    ''' </summary>
    Public Shared Function Thep_Thang(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, SLCK As Double, KHDai As String, DK_Dai As Double, SLFa As Double, bv As Double, DK As Double, ChonBT_Thep As Double) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        Using Lock = EDs.DOC.LockDocument
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            Dim bv_Dai As Double
            If ChonBT_Thep > 0 Then
                bv_Dai = bv
            Else
                bv_Dai = -(DK / 2 + 3)
            End If
            Dim DT As Double
            If x2 > x1 AndAlso Math.Abs(y2 - y1) <= 20 Then
                DT = 1
            ElseIf x2 > x1 AndAlso y2 < y1 Then
                DT = 1
            ElseIf x2 < x1 AndAlso y2 > y1 Then
                DT = 2
            ElseIf x1 > x2 AndAlso y2 < y1 Then
                DT = 3
            ElseIf x2 > x1 AndAlso y2 > y1 Then
                DT = 4
            End If
            AddTH2R(x0, y0, x1, y1, x2, y2, bv_Dai, DT, TenCK, SLCK, KHDai, DK_Dai, SLFa, "MIVELIA.MBD.TCT.MB")
        End Using
        Return resultId
    End Function
    'Hàm mới chèn thép bề mặt kiểu rải đều
    Public Shared Function ThepChinh_Tron(ByVal StartP As Point3d, ByVal EndP As Point3d, TenCK As String, KHThep As String, SLCK As Double, H As Double, LoaiThep As Double, DK As Double, SoLe As Double, KieuRaiThep As Double, SLX As Double, SLY As Double, A As Double, bv As Double, MocThep As Double, Optional scaleDK As Double = 20) As ObjectId
        Dim resultId As ObjectId = ObjectId.Null
        'StartP và EndP xác định vị trí bắt đầu của số cây theo chiều ngang
        Using lock = EDs.DOC.LockDocument
            Dim x0 As Double = Point3d.Origin.X
            Dim y0 As Double = Point3d.Origin.Y
            Dim x1 As Double = StartP.X
            Dim y1 As Double = StartP.Y
            Dim x2 As Double = EndP.X
            Dim y2 As Double = EndP.Y
            If x2 < x1 Then
                Dim T_X0 = x1
                x1 = x2
                x2 = T_X0
            End If
            If y2 < y1 Then
                Dim T_Y0 = y1
                y1 = y2
                y2 = T_Y0
            End If
            ' DoTron is DK scaled by scaleDK; with DK=20 and the default 20 it is 1. moc insets
            ' the layout from each edge by the cover plus half the diameter plus 3; for example,
            ' bv=25 and DK=20 give 38.
            Dim DoTron As Double = DK / scaleDK
            Dim moc As Double = bv + DK / 2 + 3
            ' With corners 0..1000 in X and moc=38, the array starts at x1+38 and len_X is
            ' 1000-76=924. CInt rounds SLX and SLY to the nearest even integer on halves, so 2.5
            ' becomes 2.
            If KieuRaiThep = 1 Then
                Dim len_X As Double = x2 - x1 - 2 * moc
                Dim LenY As Double = y2 - y1 - 2 * moc
                If LoaiThep = 0 Then
                    AddTH2MB_ARRAY_SC(x0 + x1 + moc, y0 + y1 + moc, H, len_X, LenY, TenCK, SLCK, CInt(SLX), CInt(SLY), KHThep, DK, 1, DoTron, SoLe, "MIVELIA.MBD.TCT.MC")
                ElseIf LoaiThep = 1 Then
                    AddTH9MB_ARRAY_SC(x0 + x1 + moc, y0 + y1 + moc, MocThep, H, MocThep, len_X, LenY, TenCK, SLCK, CInt(SLX), CInt(SLY), KHThep, DK, 1, DoTron, SoLe, "MIVELIA.MBD.TCT.MC")
                ElseIf LoaiThep = 2 Then
                    AddTH6MB_ARRAY_SC(x0 + x1 + moc, y0 + y1 + moc, MocThep, H, len_X, LenY, TenCK, SLCK, CInt(SLX), CInt(SLY), KHThep, DK, 1, DoTron, SoLe, "MIVELIA.MBD.TCT.MC")
                ElseIf LoaiThep = 3 Then
                    AddTH3MB_ARRAY_SC(x0 + x1 + moc, y0 + y1 + moc, MocThep, H, len_X, LenY, TenCK, SLCK, CInt(SLX), CInt(SLY), KHThep, DK, 1, DoTron, SoLe, "MIVELIA.MBD.TCT.MC")
                End If
            ElseIf KieuRaiThep = 2 Then
                ' The count of spaces is rounded up so that the actual spacing never exceeds A.
                ' For example, a width of 1000 with A=150 gives Ceiling(6.67)=7 spaces, about
                ' 142.9 apart.
                Dim SL_X As Double = Math.Ceiling((x2 - x1) / A)
                Dim D_y As Double
                ' The sign comes from the raw StartP and EndP because x1 and x2 may already have
                ' been swapped. DoTron*20/2 equals DK*10/scaleDK, so DK=20 with the default scale
                ' shifts the row by 10.
                If EndP.X > StartP.X Then
                    D_y = DoTron * 20 / 2
                Else
                    D_y = -DoTron * 20 / 2
                End If
                If LoaiThep = 0 Then
                    ' The loop runs from 0 to SL_X inclusive, so it places SL_X+1 bars with the
                    ' last one exactly at x2. That total, SL_X+1, is passed to every call.
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (x2 - x1) / SL_X
                        ' Even positions always use "BLOCK.TC". Odd positions switch to
                        ' "BLOCK.TC_1" only when SoLe is exactly 1, so the two blocks alternate
                        ' along the row.
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH2MB_SC(x0 + x1 + len_X, y0 + y1 + D_y, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 1 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (x2 - x1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH9MC_SC(x0 + x1 + len_X, y0 + y1 + D_y, MocThep, H, MocThep, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 2 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (x2 - x1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH6MB_SC(x0 + x1 + len_X, y0 + y1 + D_y, MocThep, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 3 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (x2 - x1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH3MB_SC(x0 + x1 + len_X, y0 + y1 + D_y, MocThep, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                End If
            ElseIf KieuRaiThep = 3 Then
                ' Mirrors the KieuRaiThep=2 case with the axes exchanged. The spaces are counted
                ' along Y, and the side offset is applied in X, with its sign taken from the
                ' original Y pick direction.
                Dim SL_X As Double = Math.Ceiling((y2 - y1) / A)
                Dim D_X As Double
                If EndP.Y > StartP.Y Then
                    D_X = DoTron * 20 / 2
                Else
                    D_X = -DoTron * 20 / 2
                End If
                If LoaiThep = 0 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (y2 - y1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH2MB_SC(x0 + x1 + D_X, y0 + y1 + len_X, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 1 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (y2 - y1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH9MC_SC(x0 + x1 + D_X, y0 + y1 + len_X, MocThep, H, MocThep, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 2 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (y2 - y1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH6MB_SC(x0 + x1 + D_X, y0 + y1 + len_X, MocThep, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                ElseIf LoaiThep = 3 Then
                    For i As Integer = 0 To CInt(SL_X)
                        Dim len_X As Double = i * (y2 - y1) / SL_X
                        Dim blocksName As String = If(i Mod 2 = 0, "BLOCK.TC", If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC"))
                        AddTH3MB_SC(x0 + x1 + D_X, y0 + y1 + len_X, MocThep, H, TenCK, SLCK, KHThep, DK, 1, SL_X + 1, DoTron, blocksName, "MIVELIA.MBD.TCT.MC")
                    Next
                End If
            End If
        End Using
        Return resultId
    End Function

    ''' <summary>
    ''' Draws a leader through three points, a circle at its end holding TextKyHieu, and TextNoiDung
    ''' beside the last segment, all in one transaction. The x0/y0 base is added to every point.
    ''' When Id is valid, each of the three pieces carries xdata that refers to Id.
    ''' </summary>
    Public Shared Sub KyhieuThep_Xdata(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, TextNoiDung As String, TextKyHieu As String, caoTextGhiChu As Double, x0 As Double, y0 As Double, Optional Id As ObjectId = Nothing)
        Dim CX As Double
        Dim CY As Double
        Dim X_TEXT As Double
        Dim Y_TEXT As Double
        Dim Rotaion_TEXT As Double
        ' The circle centre sits one text height beyond the third point along the last segment, so
        ' a circle whose radius equals that height touches the leader end. With h=2.5 on a
        ' rightward segment, the text starts 7.5 back from x3 and about 0.56 above it. The tests
        ' need exact equality, so a diagonal last segment keeps every offset at 0: the circle is
        ' centred on the third point and the text is not rotated.
        If x3 > x2 And y3 = y2 Then
            CX = caoTextGhiChu
            CY = 0
            X_TEXT = -3 * caoTextGhiChu
            Y_TEXT = caoTextGhiChu / 4.5
            Rotaion_TEXT = 0
        ElseIf x3 < x2 And y3 = y2 Then
            CX = -caoTextGhiChu
            CY = 0
            X_TEXT = 0.5 * caoTextGhiChu
            Y_TEXT = caoTextGhiChu / 4.5
            Rotaion_TEXT = 0
        ElseIf y3 > y2 And x3 = x2 Then
            CX = 0
            CY = caoTextGhiChu
            X_TEXT = -caoTextGhiChu / 4.5
            Y_TEXT = -3 * caoTextGhiChu
            Rotaion_TEXT = 90
        ElseIf y3 < y2 And x3 = x2 Then
            CX = 0
            CY = -caoTextGhiChu
            X_TEXT = -caoTextGhiChu / 4.5
            Y_TEXT = 0.5 * caoTextGhiChu
            Rotaion_TEXT = 90
        End If

        Try
            Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(acCurDb), OpenMode.ForWrite)
                Dim dimStyles As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' Styles are looked up by name. A missing style yields ObjectId.Null, and the
                ' helpers then keep their database defaults instead of assigning a style.
                Dim ktDimStyleId As ObjectId = If(dimStyles.Has("SDIM25"), dimStyles("SDIM25"), ObjectId.Null)
                Dim textStyles As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                Dim TextStyleId As ObjectId = If(textStyles.Has("STEXT"), textStyles("STEXT"), ObjectId.Null)
                AddLeader_Fa(acBlkTblRec, acTrans, (x1 + x0), (y1 + y0), (x2 + x0), (y2 + y0), (x3 + x0), (y3 + y0), ktDimStyleId) 'VẼ LEADER TRƯỚC do nó sẽ vì TextKyHieu dài hơn tùy lúc
                ' The xdata keys CC, SH and 1SL1DK, under the application name MIVELIA.TTH.NOTE,
                ' let the circle, the mark and the note be traced back to the bar.
                AddCircle_Fa_Xdata(acBlkTblRec, acTrans, (x3 + CX + x0), (y3 + CY + y0), caoTextGhiChu, Id)
                AddTextMID_Fa_Xdata(acBlkTblRec, acTrans, TextKyHieu, (x3 + CX + x0), (y3 + CY + y0), TextStyleId, caoTextGhiChu, Id, "SH")
                AddText_Fa_Xdata(acBlkTblRec, acTrans, TextNoiDung, (x3 + X_TEXT + x0), (y3 + Y_TEXT + y0), TextStyleId, Rotaion_TEXT, caoTextGhiChu, Id, "1SL1DK")
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The message is written to the editor. Because the transaction was disposed without
            ' Commit, none of the entities from this call are kept.
            AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Lỗi: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same leader, circle and text layout as KyhieuThep_Xdata, without xdata. One size
    ''' taken from the shared helper serves as both the circle radius and the text height, and
    ''' diagonal last segments again leave all offsets at 0.
    ''' </summary>
    Public Shared Sub KyhieuThep_O(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double)
        Dim CX As Double
        Dim CY As Double
        Dim X_TEXT As Double
        Dim Y_TEXT As Double
        Dim Rotaion_TEXT As Double
        Dim scaleA As Double = Shop_Thep_Dam.SteelItemExts.cao_chu_form_tao_thep()
        If x3 > x2 And y3 = y2 Then
            CX = scaleA
            CY = 0
            X_TEXT = -3 * scaleA
            Y_TEXT = scaleA / 4.5
            Rotaion_TEXT = 0
        ElseIf x3 < x2 And y3 = y2 Then
            CX = -scaleA
            CY = 0
            X_TEXT = 0.5 * scaleA
            Y_TEXT = scaleA / 4.5
            Rotaion_TEXT = 0
        ElseIf y3 > y2 And x3 = x2 Then
            CX = 0
            CY = scaleA
            X_TEXT = -scaleA / 4.5
            Y_TEXT = -3 * scaleA
            Rotaion_TEXT = 90
        ElseIf y3 < y2 And x3 = x2 Then
            CX = 0
            CY = -scaleA
            X_TEXT = -scaleA / 4.5
            Y_TEXT = 0.5 * scaleA
            Rotaion_TEXT = 90
        End If
        Try
            Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(acCurDb), OpenMode.ForWrite)
                Dim dimStyles As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                Dim ktDimStyleId As ObjectId = If(dimStyles.Has("SDIM25"), dimStyles("SDIM25"), ObjectId.Null)
                Dim textStyles As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                Dim TextStyleId As ObjectId = If(textStyles.Has("STEXT"), textStyles("STEXT"), ObjectId.Null)
                AddLeader_Fa(acBlkTblRec, acTrans, (x1 + x0), (y1 + y0), (x2 + x0), (y2 + y0), (x3 + x0), (y3 + y0), ktDimStyleId) 'VẼ LEADER TRƯỚC do nó sẽ vì TextKyHieu dài hơn tùy lúc
                AddCircle_Fa(acBlkTblRec, acTrans, (x3 + CX + x0), (y3 + CY + y0), scaleA)
                AddTextMID_Fa(acBlkTblRec, acTrans, TextKyHieu, (x3 + CX + x0), (y3 + CY + y0), TextStyleId, scaleA)
                AddText_Fa(acBlkTblRec, acTrans, TextNoiDung, (x3 + X_TEXT + x0), (y3 + Y_TEXT + y0), TextStyleId, Rotaion_TEXT, scaleA)
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Lỗi: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a three-vertex leader to the given block record within the caller's transaction; the
    ''' caller is responsible for committing. The arrowhead is drawn at the first vertex. When
    ''' dimStyle is Null, the style stays at what SetDatabaseDefaults assigned.
    ''' </summary>
    Public Shared Sub AddLeader_Fa(acBlkTblRec As BlockTableRecord, acTrans As Transaction, x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, dimStyle As ObjectId)
        Dim acLeader As Leader = New Leader()
        acLeader.SetDatabaseDefaults()
        acLeader.AppendVertex(New Point3d(x1, y1, 0))
        acLeader.AppendVertex(New Point3d(x2, y2, 0))
        acLeader.AppendVertex(New Point3d(x3, y3, 0))
        acLeader.HasArrowHead = True
        acLeader.Layer = LA_KHAC()
        If dimStyle <> ObjectId.Null Then acLeader.DimensionStyle = dimStyle
        ' The entity must be appended to the block record before AddNewlyCreatedDBObject so that
        ' the transaction tracks a database-resident object.
        acBlkTblRec.AppendEntity(acLeader)
        acTrans.AddNewlyCreatedDBObject(acLeader, True)
    End Sub

    ''' <summary>
    ''' Creates a circle in the XY plane at z=0 with its normal along Z, on the layer returned by
    ''' LA_KHAC, inside the caller's transaction.
    ''' </summary>
    Public Shared Sub AddCircle_Fa(acBlkTblRec As BlockTableRecord, acTrans As Transaction, centerX As Double, centerY As Double, radius As Double)
        Dim acCircle As Circle = New Circle(New Point3d(centerX, centerY, 0), Vector3d.ZAxis, radius)
        acCircle.SetDatabaseDefaults()
        acCircle.Layer = LA_KHAC()
        acBlkTblRec.AppendEntity(acCircle)
        acTrans.AddNewlyCreatedDBObject(acCircle, True)
    End Sub
    ''' <summary>
    ''' Works like AddCircle_Fa but attaches the "CC" entry before appending. An omitted refSteelId
    ''' defaults to a null ObjectId whose IsValid is False, so the circle then gets no xdata.
    ''' </summary>
    Public Shared Sub AddCircle_Fa_Xdata(
        acBlkTblRec As BlockTableRecord,
        acTrans As Transaction,
        centerX As Double,
        centerY As Double,
        radius As Double,
        Optional refSteelId As ObjectId = Nothing)
        Dim acCircle As New Circle(New Point3d(centerX, centerY, 0), Vector3d.ZAxis, radius)
        acCircle.SetDatabaseDefaults()
        acCircle.Layer = LA_KHAC()
        If refSteelId.IsValid Then Xdatas.AddXdata(acCircle, "MIVELIA.TTH.NOTE", "CC", refSteelId)
        acBlkTblRec.AppendEntity(acCircle)
        acTrans.AddNewlyCreatedDBObject(acCircle, True)
    End Sub
    ''' <summary>
    ''' Centres the text both horizontally and vertically on (x, y). For non-default alignment,
    ''' AdjustAlignment recomputes Position from AlignmentPoint against the target database, which
    ''' is required because the text is not yet in that database. The width factor is fixed at 0.7.
    ''' </summary>
    Public Shared Sub AddTextMID_Fa(acBlkTblRec As BlockTableRecord, acTrans As Transaction, text As String, x As Double, y As Double, textStyle As ObjectId, TextHeight As Double)
        Dim textObject As DBText = New DBText()
        textObject.SetDatabaseDefaults()
        textObject.Position = New Point3d(x, y, 0)
        textObject.Height = TextHeight
        textObject.TextString = text
        textObject.Layer = LA_TEXT()
        textObject.WidthFactor = 0.7
        textObject.HorizontalMode = TextHorizontalMode.TextCenter
        textObject.VerticalMode = TextVerticalMode.TextVerticalMid
        textObject.AlignmentPoint = New Point3d(x, y, 0)
        textObject.AdjustAlignment(acBlkTblRec.Database)
        If textStyle <> ObjectId.Null Then SET_TEXT_STYLE(textObject, textStyle)
        acBlkTblRec.AppendEntity(textObject)
        acTrans.AddNewlyCreatedDBObject(textObject, True)
    End Sub
    ''' <summary>
    ''' Works like AddTextMID_Fa but tags the text under xdataKey, which defaults to "SH", only when
    ''' refSteelId is valid. The xdata is attached before the text joins the database.
    ''' </summary>
    Public Shared Sub AddTextMID_Fa_Xdata(
        acBlkTblRec As BlockTableRecord,
        acTrans As Transaction,
        text As String,
        x As Double,
        y As Double,
        textStyle As ObjectId,
        TextHeight As Double,
        Optional refSteelId As ObjectId = Nothing,
        Optional xdataKey As String = "SH")
        Dim textObject As New DBText()
        textObject.SetDatabaseDefaults()
        textObject.Position = New Point3d(x, y, 0)
        textObject.Height = TextHeight
        textObject.TextString = text
        textObject.Layer = LA_TEXT()
        textObject.WidthFactor = 0.7
        textObject.HorizontalMode = TextHorizontalMode.TextCenter
        textObject.VerticalMode = TextVerticalMode.TextVerticalMid
        textObject.AlignmentPoint = New Point3d(x, y, 0)
        textObject.AdjustAlignment(acBlkTblRec.Database)
        If textStyle <> ObjectId.Null Then SET_TEXT_STYLE(textObject, textStyle)
        If refSteelId.IsValid Then Xdatas.AddXdata(textObject, "MIVELIA.TTH.NOTE", xdataKey, refSteelId)
        acBlkTblRec.AppendEntity(textObject)
        acTrans.AddNewlyCreatedDBObject(textObject, True)
    End Sub
    ''' <summary>
    ''' Creates left-baseline text at (x, y) and converts the rotation from degrees to radians; for
    ''' example, 90 becomes π/2 ≈ 1.5708. The marking routines pass 0 for horizontal leaders and 90
    ''' for vertical ones.
    ''' </summary>
    Private Shared Sub AddText_Fa(acBlkTblRec As BlockTableRecord, acTrans As Transaction, text As String, x As Double, y As Double, textStyle As ObjectId, rotation As Double, TextHeight As Double)
        Dim textObject As DBText = New DBText()
        textObject.SetDatabaseDefaults()
        textObject.Position = New Point3d(x, y, 0)
        textObject.Height = TextHeight
        textObject.TextString = text
        textObject.Layer = LA_TEXT()
        textObject.WidthFactor = 0.7
        textObject.Rotation = rotation * (Math.PI / 180)
        If textStyle <> ObjectId.Null Then SET_TEXT_STYLE(textObject, textStyle)
        acBlkTblRec.AppendEntity(textObject)
        acTrans.AddNewlyCreatedDBObject(textObject, True)
    End Sub
    ''' <summary>
    ''' Works like AddText_Fa with an optional xdata tag, whose key defaults to "1SL1DK", written
    ''' only for a valid refSteelId.
    ''' </summary>
    Public Shared Sub AddText_Fa_Xdata(
        acBlkTblRec As BlockTableRecord,
        acTrans As Transaction,
        text As String,
        x As Double,
        y As Double,
        textStyle As ObjectId,
        rotation As Double,
        TextHeight As Double,
        Optional refSteelId As ObjectId = Nothing,
        Optional xdataKey As String = "1SL1DK")
        Dim textObject As New DBText()
        textObject.SetDatabaseDefaults()
        textObject.Position = New Point3d(x, y, 0)
        textObject.Height = TextHeight
        textObject.TextString = text
        textObject.Layer = LA_TEXT()
        textObject.WidthFactor = 0.7
        textObject.Rotation = rotation * (Math.PI / 180)
        If textStyle <> ObjectId.Null Then SET_TEXT_STYLE(textObject, textStyle)
        If refSteelId.IsValid Then Xdatas.AddXdata(textObject, "MIVELIA.TTH.NOTE", xdataKey, refSteelId)
        acBlkTblRec.AppendEntity(textObject)
        acTrans.AddNewlyCreatedDBObject(textObject, True)
    End Sub
    ''' <summary>
    ''' Asks the user to pick an entity, then a second point rubber-banded from the pick location,
    ''' and sets id to the picked entity. If the entity pick is cancelled, the result is an empty
    ''' list and id is left unchanged.
    ''' </summary>
    Public Shared Function GetThreePoints1(ByRef id As ObjectId) As List(Of Point3d)
        Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim pointsList As New List(Of Point3d)()
        Dim pointRes1 As PromptEntityResult = acDocEd.GetEntity("Chọn thanh thép: ")
        If pointRes1.Status = PromptStatus.OK Then
            pointsList.Add(pointRes1.PickedPoint)
            id = pointRes1.ObjectId
            Dim pointOpts As New PromptPointOptions("Chọn điểm thứ hai: ") With {
                .UseBasePoint = True,
                .BasePoint = pointRes1.PickedPoint
            }
            Dim pointRes2 As PromptPointResult = acDocEd.GetPoint(pointOpts)
            ' A cancelled second point returns Nothing rather than a partial list, so callers must
            ' test for both Nothing and a short list.
            If pointRes2.Status <> PromptStatus.OK Then Return Nothing
            pointsList.Add(pointRes2.Value)
        End If
        Return pointsList
    End Function
    ''' <summary>
    ''' Returns the entity's pick point, a second point and a third point. The third point is
    ''' adjusted so that the last segment is never diagonal, which lets the exact-equality tests in
    ''' the marking routines match a branch.
    ''' </summary>
    Public Shared Function GetThreePoints(ByRef id As ObjectId) As List(Of Point3d)
        Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim pointsList As New List(Of Point3d)()
        Dim pointRes1 As PromptEntityResult = acDocEd.GetEntity("Chon thanh thep")
        If pointRes1.Status = PromptStatus.OK Then
            pointsList.Add(pointRes1.PickedPoint)
            id = pointRes1.ObjectId
            Dim pointOpts As New PromptPointOptions("Chọn điểm thứ hai: ") With {
            .UseBasePoint = True,
            .BasePoint = pointRes1.PickedPoint
        }
            Dim pointRes2 As PromptPointResult = acDocEd.GetPoint(pointOpts)
            If pointRes2.Status <> PromptStatus.OK Then Return Nothing
            pointsList.Add(pointRes2.Value) ' lưu điểm thứ hai

            ' Chọn điểm thứ ba
            Dim pointOpts2 As New PromptPointOptions("Chọn điểm thứ ba: ") With {
            .UseBasePoint = True,
            .BasePoint = pointRes2.Value
        }
            Dim pointRes3 As PromptPointResult = acDocEd.GetPoint(pointOpts2)
            If pointRes3.Status <> PromptStatus.OK Then Return Nothing
            Dim x As Double = pointRes3.Value.X
            Dim y As Double = pointRes3.Value.Y
            ' The Y value is snapped only when the third point differs from the second in both X
            ' and Y. For example, a second point (100,50) and a third point (180,73) give
            ' (180,50). A point that shares either coordinate with the second point is kept as
            ' picked.
            If pointRes3.Value.X <> pointRes2.Value.X AndAlso pointRes3.Value.Y <> pointRes2.Value.Y Then
                y = pointRes2.Value.Y
            End If
            Dim newPoint As New Point3d(x, y, pointRes3.Value.Z)
            pointsList.Add(newPoint)
        End If
        Return pointsList
    End Function

    ''' <summary>
    ''' Returns exactly two points, or Nothing if either prompt is cancelled, so callers never see a
    ''' one-point list.
    ''' </summary>
    Public Shared Function GetTwoPoints() As List(Of Point3d)
        Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim pointsList As New List(Of Point3d)()
        Dim pointRes1 As PromptPointResult = acDocEd.GetPoint("Chọn điểm thứ nhất: ")
        If pointRes1.Status <> PromptStatus.OK Then Return Nothing
        pointsList.Add(pointRes1.Value)
        ' GetCorner shows a rectangle rubber-banded from the first point, which matches the
        ' opposite-corner use in the placement methods.
        Dim pointOpts As New PromptCornerOptions("Chọn điểm thứ hai: ", pointRes1.Value)
        Dim pointRes2 As PromptPointResult = acDocEd.GetCorner(pointOpts)
        If pointRes2.Status <> PromptStatus.OK Then Return Nothing
        pointsList.Add(pointRes2.Value)
        Return pointsList
    End Function
    ''' <summary>
    ''' Collects three free points with rubber-banding from each previous point and no snapping. It
    ''' returns Nothing if any prompt is cancelled.
    ''' </summary>
    Public Shared Function GetThreePoints1() As List(Of Point3d)
        Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument
        Dim acDocEd As Editor = acDoc.Editor
        Dim pointsList As New List(Of Point3d)()
        Dim pointRes1 As PromptPointResult = acDocEd.GetPoint("Chọn điểm thứ nhất: ")
        If pointRes1.Status <> PromptStatus.OK Then Return Nothing
        pointsList.Add(pointRes1.Value)
        Dim pointOpts As New PromptPointOptions("Chọn điểm thứ hai: ") With {
            .UseBasePoint = True,
            .BasePoint = pointRes1.Value
        }
        Dim pointRes2 As PromptPointResult = acDocEd.GetPoint(pointOpts)
        If pointRes2.Status <> PromptStatus.OK Then Return Nothing
        pointsList.Add(pointRes2.Value) ' lưu điểm thứ hai

        ' Chọn điểm thứ ba
        Dim pointOpts2 As New PromptPointOptions("Chọn điểm thứ ba: ") With {
            .UseBasePoint = True,
            .BasePoint = pointRes2.Value
        }
        Dim pointRes3 As PromptPointResult = acDocEd.GetPoint(pointOpts2)
        If pointRes3.Status <> PromptStatus.OK Then Return Nothing
        pointsList.Add(pointRes3.Value)
        Return pointsList
    End Function
End Class
