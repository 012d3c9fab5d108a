' Collects the selected polylines that carry section values in XData and merges those whose values
' match exactly into numbered groups. For each group it then draws a cross-section, a schedule row
' and plan tags. The first pass runs inside one read transaction: it sorts the curves by position,
' reads sixteen XData applications per polyline and fills the shared array Thong_Ke_List_LT and
' its counter Thong_Ke_Num_lt from slot 1 upward. After a base point is picked, the second pass
' walks slots 1 to Thong_Ke_Num_lt and opens and commits a separate transaction per group. Loai_LT
' picks one of three layouts, and SL1 picks the bar arrangement inside types 1 and 3.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Class Frm_Linto
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs as an AutoCAD command. Both passes share the form-level Thong_Ke_List_LT,
    ''' Thong_Ke_Num_lt and pt, so the grouping must finish before ChonDiemChen and the drawing loop
    ''' read them.
    ''' </summary>
    <CommandMethod("THONGKELANHTO_SXCAD")>
    Public Sub XuatMongThongKe1()
        Dim ed As Editor = AcApp.DocumentManager.MdiActiveDocument.Editor
        Dim acSSPrompt As PromptSelectionResult = ed.GetSelection()
        ' Only Cancel leaves here. OK and any other status fall through to the null-or-empty check
        ' below, which ends the command when no set came back.
        If acSSPrompt.Status = PromptStatus.OK Then
        ElseIf acSSPrompt.Status = PromptStatus.Cancel Then
            Exit Sub
        End If
        Dim acSSet As SelectionSet = acSSPrompt.Value
        ' This exit comes before the counter is reset, so an empty selection leaves the previous
        ' grouping untouched.
        If acSSet Is Nothing OrElse acSSet.Count = 0 Then Exit Sub
        Thong_Ke_Num_lt = 0
        Dim db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()


            Dim acEnts As New List(Of Curve)
            For Each selObj As SelectedObject In acSSet

                ' TryCast gives Nothing for non-curve objects, which are then dropped, as are
                ' curves without bounds, since the sort below needs the bounds centre.
                Dim acCurve As Curve = TryCast(acTrans.GetObject(selObj.ObjectId, OpenMode.ForRead), Curve)

                If acCurve IsNot Nothing AndAlso acCurve.Bounds.HasValue Then
                    acEnts.Add(acCurve)
                End If
            Next
            ' Sorts left to right, then top to bottom, by bounds centres rounded to 0.1. Centres
            ' at X 1000.04 and 1000.01 both round to 1000.0, so they are ordered by Y, higher
            ' first because the key is -Y. This order decides the group numbers LT-1, LT-2 and so
            ' on, which follow the first appearance of each value combination.
            acEnts = acEnts.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)).ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)).ToList


            ' An upper bound of Count gives Count + 1 slots, 0 to Count. Slot 0 is never written
            ' by the grouping, and there is at most one group per collected curve, so the highest
            ' index used is Count.
            ReDim Thong_Ke_List_LT(acEnts.Count)

            ' Every slot, slot 0 included, gets an empty point collection so that midpoints can be
            ' appended directly.
            For i As Decimal = 0 To acEnts.Count
                Thong_Ke_List_LT(i).Point3dCollection = New Point3dCollection
            Next


            For Each acCurve As Curve In acEnts
                ' Matches the lightweight Polyline class by exact type name only. Lines, arcs,
                ' Polyline2d and Polyline3d were collected and take a slot, but are skipped here.
                If acCurve.GetType.Name = "Polyline" Then
                    Dim pllin As Polyline = acCurve

                    ' The two ends give the member's midpoint and, for a group's first member, the
                    ' stored direction used later for the plan tag angle.
                    Dim End1 As Point3d = pllin.StartPoint
                    Dim End2 As Point3d = pllin.EndPoint

                    ' All sixteen values start at 0 and change only where matching XData exists.
                    ' The numbers beside them follow the order of appNames and actions.
                    Dim Llto As Decimal = 0                 '1
                    Dim NgamTuong As Decimal = 0            '1.1

                    Dim B1 As Decimal = 0                   '2
                    Dim B2 As Decimal = 0                   '2.1
                    Dim H1 As Decimal = 0                   '2.2
                    Dim H2 As Decimal = 0                   '2.3

                    Dim CDo As Decimal = 0                  '3

                    Dim SL1 As Decimal = 0                  '4
                    Dim Fi1 As Decimal = 0                  '4.1
                    Dim Fi2 As Decimal = 0                  '4.2
                    Dim A2 As Decimal = 0                   '4.3
                    Dim Fi3 As Decimal = 0                  '4.4
                    Dim A3 As Decimal = 0                   '4.5
                    Dim Fi4 As Decimal = 0                  '4.6
                    Dim A4 As Decimal = 0                   '4.7

                    Dim Loai_LT As Decimal = 0


                    Dim templatedw As DBObject = acTrans.GetObject(pllin.ObjectId, OpenMode.ForRead)
                    ' appNames and actions are matched by index, so values read for entry i go to
                    ' actions(i). Both arrays must keep the same length and order, sixteen entries
                    ' each.
                    Dim appNames As String() = {XData_LT01, XData_LT02, "MELRONIA_1", "MELRONIA_2", "MELRONIA_3", "MELRONIA_4", "MELRONIA_5", "MELRONIA_6", "MELRONIA_7", "MELRONIA_8", "MELRONIA_9", "MELRONIA_10", "MELRONIA_11", "MELRONIA_12", "MELRONIA_13", "MELRONIA_14"}
                    ' Every value after the application name is passed to its action, so the last
                    ' value in the buffer is the one kept. An application with no XData leaves its
                    ' field at 0.
                    Dim actions As Action(Of TypedValue)() = {
                        Sub(tv As TypedValue) Llto = tv.Value,
                        Sub(tv As TypedValue) NgamTuong = tv.Value,
                        Sub(tv As TypedValue) B1 = tv.Value,
                        Sub(tv As TypedValue) B2 = tv.Value,
                        Sub(tv As TypedValue) H1 = tv.Value,
                        Sub(tv As TypedValue) H2 = tv.Value,
                        Sub(tv As TypedValue) CDo = tv.Value,
                        Sub(tv As TypedValue) SL1 = tv.Value,
                        Sub(tv As TypedValue) Fi1 = tv.Value,
                        Sub(tv As TypedValue) Fi2 = tv.Value,
                        Sub(tv As TypedValue) A2 = tv.Value,
                        Sub(tv As TypedValue) Fi3 = tv.Value,
                        Sub(tv As TypedValue) A3 = tv.Value,
                        Sub(tv As TypedValue) Fi4 = tv.Value,
                        Sub(tv As TypedValue) A4 = tv.Value,
                        Sub(tv As TypedValue) Loai_LT = tv.Value} ' 0, 1 , 2 , 3 , 4 ...

                    For i As Integer = 0 To appNames.Length - 1
                        Dim resBuf As ResultBuffer
                        resBuf = templatedw.GetXDataForApplication(appNames(i))
                        If (Not resBuf Is Nothing) Then
                            For Each resPoint As TypedValue In resBuf
                                ' The leading application-name record (1001) holds no value.
                                If resPoint.TypeCode = DxfCode.ExtendedDataRegAppName Then Continue For
                                ' The assignment inside each lambda converts the value implicitly
                                ' to Decimal.
                                actions(i).Invoke(resPoint)
                            Next
                        End If
                    Next

                    Dim Existing As Boolean = False

                    ' The search starts at slot 0, which stays all zero. A polyline whose sixteen
                    ' values are all 0 matches it and is counted there, and the drawing loop,
                    ' which starts at 1, leaves it out.
                    For Z As Decimal = 0 To Thong_Ke_Num_lt
                        ' A match needs all sixteen values to be equal. A difference in any one,
                        ' Loai_LT included, starts a new group.
                        If Llto = Thong_Ke_List_LT(Z).Llto And
                           NgamTuong = Thong_Ke_List_LT(Z).NgamTuong And
                           B1 = Thong_Ke_List_LT(Z).B1 And
                           B2 = Thong_Ke_List_LT(Z).B2 And
                           H1 = Thong_Ke_List_LT(Z).H1 And
                           H2 = Thong_Ke_List_LT(Z).H2 And
                           CDo = Thong_Ke_List_LT(Z).CDo And
                           SL1 = Thong_Ke_List_LT(Z).SL1 And
                           Fi1 = Thong_Ke_List_LT(Z).Fi1 And
                           Fi2 = Thong_Ke_List_LT(Z).Fi2 And
                           A2 = Thong_Ke_List_LT(Z).A2 And
                           Fi3 = Thong_Ke_List_LT(Z).Fi3 And
                           A3 = Thong_Ke_List_LT(Z).A3 And
                           Fi4 = Thong_Ke_List_LT(Z).Fi4 And
                           A4 = Thong_Ke_List_LT(Z).A4 And
                           Loai_LT = Thong_Ke_List_LT(Z).Loai_LT Then
                            ' A match adds one to the count and stores this member's midpoint. The
                            ' group's endpoints stay those of its first member.
                            Thong_Ke_List_LT(Z).Soluong_lt += 1
                            If Thong_Ke_List_LT(Z).Point3dCollection Is Nothing Then
                                Thong_Ke_List_LT(Z).Point3dCollection = New Point3dCollection
                            End If
                            ' This is the midpoint of the straight line between the two ends, at Z
                            ' 0. Ends (0,0) and (2000,400) give (1000,200), whatever shape the
                            ' polyline takes between them.
                            Thong_Ke_List_LT(Z).Point3dCollection.Add(New Point3d(0.5 * (End1.X + End2.X), 0.5 * (End1.Y + End2.Y), 0))
                            Existing = True

                            Exit For
                        End If

                    Next

                    If Not Existing Then
                        ' The counter is raised before the slot is written, so groups fill slots
                        ' 1, 2, 3 and so on.
                        Thong_Ke_Num_lt += 1

                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Llto = Llto
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).NgamTuong = NgamTuong
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).B1 = B1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).B2 = B2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).H1 = H1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).H2 = H2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).CDo = CDo
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).SL1 = SL1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi1 = Fi1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi2 = Fi2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A2 = A2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi3 = Fi3
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A3 = A3
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi4 = Fi4
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A4 = A4

                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Loai_LT = Loai_LT

                        ' P1X to P2Y keep the first member's endpoints. The drawing pass takes the
                        ' tag angle for every member of the group from them.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1X = End1.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1Y = End1.Y
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2X = End2.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2Y = End2.Y

                        If Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection Is Nothing Then
                            Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection = New Point3dCollection
                        End If

                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection.Add(New Point3d(0.5 * (End1.X + End2.X), 0.5 * (End1.Y + End2.Y), 0))
                        ' A new group starts with a count of one, for its own member.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Soluong_lt = 1
                    End If


                End If

            Next


        End Using


        ' Called after the read transaction has closed and before the group check, so a point is
        ' requested even when no group was found. pt then anchors every section, schedule row and
        ' title block below.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")
        ' With no groups the loop is skipped, and nothing is drawn after the point is chosen.
        If Thong_Ke_Num_lt > 0 Then
            ' dem is the schedule row counter. It rises by one per group at the top of the loop,
            ' and type 3 raises it once more because its row is twice as tall.
            Dim dem As Integer = 0
            For i As Decimal = 1 To Thong_Ke_Num_lt
                dem += 1
                ' The slot's fields are copied through this array into locals, so the drawing
                ' below works on copies and leaves the stored group as it is.
                Dim a() As Decimal = {Thong_Ke_List_LT(i).Llto, Thong_Ke_List_LT(i).NgamTuong, Thong_Ke_List_LT(i).B1, Thong_Ke_List_LT(i).B2, Thong_Ke_List_LT(i).H1, Thong_Ke_List_LT(i).H2, Thong_Ke_List_LT(i).CDo, Thong_Ke_List_LT(i).SL1, Thong_Ke_List_LT(i).Fi1, Thong_Ke_List_LT(i).Fi2, Thong_Ke_List_LT(i).A2, Thong_Ke_List_LT(i).Fi3, Thong_Ke_List_LT(i).A3, Thong_Ke_List_LT(i).Fi4, Thong_Ke_List_LT(i).A4, Thong_Ke_List_LT(i).Loai_LT, Thong_Ke_List_LT(i).Soluong_lt, Thong_Ke_List_LT(i).P1X, Thong_Ke_List_LT(i).P1Y, Thong_Ke_List_LT(i).P2X, Thong_Ke_List_LT(i).P2Y}
                Dim Llto As Decimal = a(0)
                Dim NgamTuong As Decimal = a(1)
                Dim B1 As Decimal = a(2)
                Dim B2 As Decimal = a(3)
                Dim H1 As Decimal = a(4)
                Dim H2 As Decimal = a(5)
                Dim CDo As Decimal = a(6)
                Dim SL1 As Decimal = a(7)
                Dim Fi1 As Decimal = a(8)
                Dim Fi2 As Decimal = a(9)
                Dim A2 As Decimal = a(10)
                Dim Fi3 As Decimal = a(11)
                Dim A3 As Decimal = a(12)
                Dim Fi4 As Decimal = a(13)
                Dim A4 As Decimal = a(14)

                Dim Loai_LT As Decimal = a(15)
                Dim Soluong As Decimal = a(16)
                Dim P1X As Decimal = a(17)
                Dim P1Y As Decimal = a(18)
                Dim P2X As Decimal = a(19)
                Dim P2Y As Decimal = a(20)
                ' From here to the end of the method, a runtime error moves on to the next
                ' statement instead of ending the command.
                On Error Resume Next

                ' Sections are stacked downward from pt by one step of 1500 + H1 per group number,
                ' using this group's own H1. With H1 = 300, group 3 sits 2 × 1800 = 3600 below pt.
                Dim d_ As Decimal = 1500 + H1
                Dim HN_ As Decimal = (i - 1) * (d_)
                ' X carries the vertical drawing coordinate and y the horizontal one. The calls
                ' below pass y first, as the horizontal position.
                Dim X As Decimal = pt.Y - HN_  ''HN
                Dim y As Decimal = pt.X + 0     ''VN
                Dim acPoly As List(Of Mat_Bang_Dam.CauKienInfor) = New List(Of Mat_Bang_Dam.CauKienInfor)
                ' Every inner offset, bar row and bar length below is measured inward from the
                ' faces by La_th.
                Dim La_th As Decimal = bv_thep()
                Dim SL_CK As Decimal = Soluong
                ' Llto_C is Llto less NgamTuong at each end. With Llto 2000 and NgamTuong 200 it
                ' is 1600.
                Dim Llto_C As Decimal = Llto - 2 * NgamTuong
                ' Text height is 2.5 times the section scale when that scale is set, so a scale of
                ' 25 gives 62.5. Otherwise caochu_MD supplies it.
                Dim CaoChu As Double = If(sys_LanhTo.TyLeMatCat > 0, sys_LanhTo.TyLeMatCat * 2.5, CDbl(caochu_MD()))
                ' The plan tag height follows the same rule with the plan scale and falls back to
                ' 150.
                Dim CaoChu_MatBang As Double = If(sys_LanhTo.TyLeMatBang > 0, sys_LanhTo.TyLeMatBang * 2.5, 150)
                Dim Ty_le_matcat As Double = sys_LanhTo.TyLeMatCat
                Dim Ty_le_MB As Double = sys_LanhTo.TyLeMatBang
                ' Both dimension styles are set up on each group, before any dimension is drawn.
                Khoi_Tao_Dim_Style(Ty_le_matcat)
                Khoi_Tao_Dim_Style(Ty_le_MB)
                ' Local corners with A at the origin: A-B-C-D is the B1 by H1 rectangle. N, O and
                ' P add a B2 wide part to its right, flush with the top line, with O and P H2
                ' below it. Every local point is shifted by (y, X) when drawn.
                Dim XA As Double = 0
                Dim YA As Double = 0

                Dim XB As Double = XA
                Dim YB As Double = YA + H1
                Dim XC As Double = XB + B1
                Dim YC As Double = YB

                Dim XD As Double = XA + B1
                Dim YD As Double = YA

                Dim XE As Double = XA
                Dim YE As Double = YA - 100

                Dim XF7 As Double = XE + B1
                Dim YF As Double = YE
                Dim XG As Double = XA
                Dim YG7 As Double = YB + 150

                Dim XM As Double = XC
                Dim YM7 As Double = YG7

                Dim XN As Double = XC + B2
                Dim YN As Double = YC
                Dim XO As Double = XN
                Dim YO As Double = YN - H2
                Dim XP As Double = XC
                Dim YP As Double = YO
                'CHIEU_DAY_BE_TONG:
                Dim a1 As Double = 10
                ' a1 and h_O are fixed offsets that move the bar rows and the stirrup diagonals
                ' further in from the La_th line.
                Dim h_O As Double = 12.5
                ' Counts spacings along the length inside the faces, plus one for the closing end.
                ' Llto 2000, La_th 25 and A2 200 give Ceiling(1950 / 200) + 1 = 10 + 1 = 11. nTon
                ' does the same with spacing A3.
                Dim nSApTon As Double = Math.Ceiling((Llto - 2 * La_th) / A2) + 1
                Dim nTon As Double = Math.Ceiling((Llto - 2 * La_th) / A3) + 1

                ' Each group gets its own transaction, committed after its branch whatever Loai_LT
                ' is.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    ' When the setting equals 1, Tuong_Xay_chen draws at the rectangle corners for
                    ' every type.
                    If sys_LanhTo.Tuong_Xay_Chen = 1 Then
                        Tuong_Xay_chen(XA, YA, XB, YB, XC, YC, XD, YD, y, X)
                    End If

                    ' Loai_LT picks the layout. 1 is the rectangle with bars across the width, 2
                    ' the rectangle with one vertical column of bars, and 3 the rectangle plus the
                    ' B2 by H2 part. Any other value draws nothing, but dem has already moved on,
                    ' leaving an empty schedule row position.
                    If Loai_LT = 1 Then
                        cmd_Khoi3D.HinhHopChuNhat(y, X, "Chưa lưu gì", LA_BT, B1, Llto, H1, "MC", Khoi3dLanhTo, 1, SL_CK, "LT-" & i, SL_CK)
                        ' SL1 of 4, 6 or 8 draws a closed stirrup with two bar rows, and 2 or 3 an
                        ' open bar with one row. Any other SL1 draws neither, but dimensions,
                        ' texts and the schedule rows are still drawn.
                        If SL1 = 4 Or SL1 = 6 Or SL1 = 8 Then
                            AddTH14(y, X, XA, YA, XC, YC, La_th, "LT-" & i, SL_CK, "2", Fi2, nSApTon, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((XB + XC) / 2 - 20, YB - La_th, 100, B1 / 2 - La_th, "%%c" & Fi2 & "a" & A2, "2", y, X, CaoChu)

                            ' Half the bars go in each row, so the inner width is divided into SL1
                            ' / 2 - 1 gaps. B1 220 and La_th 25 give 170 for SL1 4 and 85 for SL1
                            ' 6.
                            Dim Sl As Double = (B1 - 2 * La_th) / (SL1 / 2 - 1)
                            ' These two calls place the bottom and top rows, each a1 inside the
                            ' La_th line of its face and h_O in from the sides.
                            AddTH2MC_Ar(y + h_O + La_th, X + La_th + a1, Llto - 2 * La_th, B1 - 2 * (La_th + h_O), Sl, "LT-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            AddTH2MC_Ar(y + h_O + La_th, X + H1 - La_th - a1, Llto - 2 * La_th, B1 - 2 * (La_th + h_O), Sl, "LT-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL((XB + XC) / 2, (YA + YB) / 2, 0, B1 / 2 + 20 - La_th, SL1 & "%%c" & Fi1, "1", y, X, CaoChu)

                            ' Two crossing diagonals between the inner corners of the stirrup,
                            ' drawn on LA_KHAC.
                            Addline1(h_O + La_th, h_O + La_th, B1 - h_O - La_th, H1 - h_O - La_th, LA_KHAC, y, X)
                            Addline1(h_O + La_th, H1 - h_O - La_th, B1 - h_O - La_th, h_O + La_th, LA_KHAC, y, X)
                        ElseIf SL1 = 2 Or SL1 = 3 Then
                            AddTH3M(y, X, XD, YD + La_th, XA, YA + La_th, B1 - 2 * La_th, La_th, "B", "LT-" & i, SL_CK, "2", Fi2, nSApTon, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((XB + XC) / 2 - 20, YA + La_th + a1, 150, B1 / 2 - La_th, "%%c" & Fi2 & "a" & A2, "2", y, X, CaoChu)
                            ' A single row spreads SL1 bars over the inner width with SL1 - 1
                            ' gaps: 170 for SL1 2, 85 for SL1 3.
                            Dim Sl As Double = (B1 - 2 * La_th) / (SL1 - 1)
                            AddTH2MC_Ar(y + La_th, X + La_th, Llto - 2 * La_th, B1 - 2 * La_th, Sl, "LT-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL(XA + La_th, YA + La_th, 0, La_th, SL1 & "%%c" & Fi1, "1", y, X, CaoChu)
                        End If
                        ' Height dimension 50 to the right of the section and width dimension 150
                        ' below it, both at the section scale.
                        AddDimSXC(y + B1 + 50, X + H1, y + B1 + 50, X, y + B1 + 150, pt.Y, 90, 0, 0, Ty_le_matcat)
                        AddDimSXC(y, X - 150, y + B1, X - 150, y, X - 250, 0, 0, 0, Ty_le_matcat)

                        ' For types 1 and 2 the level block and its text sit on the bottom line, X
                        ' + 0.
                        mdl_ve.Insert_Blog(New Point3d(y + B1 + 150, X + 0, 0), "CAODO_SXC")
                        ' Level text in metres with three decimals: CDo = 3300 gives "+3.300" and 3000 gives "+3.000".
                        Addtext(y + B1 + 150 + 150, X + 0 + 65, CaoChu, "+" & (CDo / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        ' %%u underlines the title. CInt rounds half to even, so a length of
                        ' 2000.5 shows as 2000.
                        Addtext(y - 170, X - 400, CaoChu, "%%uLANH TÔ LT-" & i & "(SL: " & Soluong & ") L=" & CInt(Llto), LA_TEXT, 0.7)

                        ' T11 is pt.X + 2350. T13 works out to pt.Y + 90 for every group, so the
                        ' title block is inserted at the same spot each time. T12 is pt.Y + 270 -
                        ' 180 × dem, so row 1 is centred at pt.Y + 90 and row 2 at pt.Y - 90.
                        Dim T11 As Decimal = pt.X + 250 + 600 + 1500
                        Dim T12 As Decimal = pt.Y + 2000 - dem * 180 - 1730
                        Dim T13 As Decimal = pt.Y + 2000 - 180 - 1730

                        Insert_Block1(-150, 440, "TIEUDE.BTKD", T11, T13)

                        ' Column lines run from +90 to -90 around T12. No top border is drawn,
                        ' because the row above sits 180 higher and its -90 line falls on this
                        ' row's +90.
                        Addline1(-150, 90, -150, -90, LA_BT, T11, T12) 'phần mép
                        Addline1(0, 90, 0, -90, LA_BT, T11, T12)
                        Addline1(100, 90, 100, -90, LA_BT, T11, T12)
                        Addline1(705, 90, 705, -90, LA_BT, T11, T12)
                        Addline1(830, 90, 830, -90, LA_BT, T11, T12)
                        Addline1(1050, 90, 1050, -90, LA_BT, T11, T12)
                        Addline1(1175, 90, 1175, -90, LA_BT, T11, T12)
                        Addline1(1300, 90, 1300, -90, LA_BT, T11, T12)
                        Addline1(1520, 90, 1520, -90, LA_BT, T11, T12)
                        Addline1(1740, 90, 1740, -90, LA_BT, T11, T12)

                        'Col_RC:
                        Dim I_Count As Decimal = 2
                        ' With I_Count 2 the loop runs once and splits the row at 0 only in the
                        ' columns from 0 to 100 and from 705 to 1740. The line after the loop
                        ' closes the row at -90 across the full width.
                        For iCol_RC As Decimal = 0 To (I_Count - 2)
                            Addline1(0, -90 * iCol_RC, 100, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép
                            Addline1(705, -90 * iCol_RC, 1740, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép

                        Next
                        Addline1(-150, -90 * (I_Count - 1), 1740, -90 * (I_Count - 1), LA_BT, T11, T12) 'phần mép


                        ' The group label is written turned 90 degrees in the column from -150 to
                        ' 0.
                        AddTextSXC(-60, -70, "LT-" & i & "(SL:" & Soluong & ")", 25, LA_TEXT, 0.7, 90, T11, T12)


                        'TK:
                        Dim Soluongtk As Decimal = Soluong

                        'll1_tk:
                        Dim CapThep As Decimal = 0.00616537558266997D
                        ' The main bar length is Llto_C + 2 × NgamTuong - 50, which equals Llto -
                        ' 50, so 2000 gives 1950. Row 1 receives it with Fi1, SL1 and the group
                        ' count.
                        Dim L_l1 As Decimal = Llto_C + 2 * NgamTuong - 50
                        Dim N_l1 As Decimal = Fi1
                        Dim SoTang As Decimal = L_l1
                        Dim So14 As Decimal = SL1
                        Dim ThepDocTang As Decimal = So14 * Soluongtk
                        Dim ThepNgangTang As Decimal = SoTang * ThepDocTang
                        Dim khoiluongTang As Decimal = Math.Round(ThepNgangTang * CapThep * Math.Pow(N_l1, 2), 3)

                        Add_TK_Type1_Ex_MD(T11, T12, 1, CInt(SoTang), N_l1, So14, Soluongtk)
                        'ln_tk:
                        If SL1 = 4 Or SL1 = 6 Or SL1 = 8 Then
                            ' Closed stirrup for row 2: inner height and width inside La_th, with
                            ' a fixed L_moc of 5 × 12 = 60, sent with Fi2 and So_ln.
                            Dim L_ln1 As Decimal = (H1 - 2 * La_th)
                            Dim L_ln2 As Decimal = (B1 - 2 * La_th)
                            Dim L_moc As Decimal = 5 * 12
                            Dim N_ln As Decimal = Fi2
                            Dim L_ln As Decimal = (L_ln1 + L_ln2) * 2 + 120
                            ' Math.Ceiling rounds up, as nSApTon does for the drawing, so 7.5 gives
                            ' 8 and 8.5 gives 9.
                            Dim So_ln As Decimal = Math.Ceiling(L_l1 / A2) + 1
                            Dim ThepDoc_ln As Decimal = So_ln * Soluongtk
                            Dim ThepNgang_ln As Decimal = L_ln * ThepDoc_ln
                            Dim khoiluongTang1 As Decimal = Math.Round(ThepNgang_ln * CapThep * Math.Pow(N_ln, 2), 3)
                            ' So_ln counts over L_l1 = Llto - 50, while nSApTon in the drawing
                            ' counts over Llto - 2 × La_th. The two agree when La_th is 25.
                            Add_TK_Type13_Ex_MD(T11, T12 - 90, 1 + 1, CInt(L_ln1), CInt(L_ln2), CInt(L_moc), N_ln, So_ln, Soluongtk)
                        ElseIf SL1 = 2 Or SL1 = 3 Then
                            Dim L_ln1 As Decimal = (B1 - 2 * La_th)
                            ' Open bar for row 2: a straight inner width plus two hooks of
                            ' Moc(Fi2) each, sent to the type 3 row with the same So_ln as the
                            ' stirrup case.
                            Dim d As Decimal = Moc(Fi2)
                            Dim N_ln As Decimal = Fi2
                            Dim L_ln As Decimal = L_ln1 + 2 * d 'Cộng 2 móc
                            Dim So_ln As Decimal = Math.Ceiling(L_l1 / A2) + 1
                            Dim ThepDoc_ln As Decimal = So_ln * Soluongtk
                            Dim ThepNgang_ln As Decimal = L_ln * ThepDoc_ln
                            Dim khoiluongTang1 As Decimal = Math.Round(ThepNgang_ln * CapThep * Math.Pow(N_ln, 2), 3)

                            Add_TK_Type3_Ex_MB(T11, T12 - 90, 1 + 1, CInt(L_ln1), CInt(d), N_ln, So_ln, Soluongtk)
                        End If


                        Dim L17 As Decimal = B1 + B2 - 2 * La_th
                        Dim L18 As Decimal = H2 - La_th
                        Dim N17 As Decimal = Fi3

                        Dim L19 As Decimal = L17 + L18
                        Dim Sl19 As Decimal = Math.Round((Llto_C - 50) / A3, 0) + 1
                        Dim Sl20 As Decimal = Sl19 * Soluongtk
                        Dim S21 As Decimal = L19 * Sl20
                        Dim S22 As Decimal = Math.Round(S21 * CapThep * Math.Pow(N17, 2), 3)

                        'LL20-tk:
                        Dim L20 As Decimal = Llto_C - 50
                        Dim N20 As Decimal = Fi4
                        Dim SoTang20 As Decimal = L20
                        Dim So20 As Decimal = Math.Round(B2 / A4, 0) + 1
                        Dim ThepDoc20 As Decimal = So20 * Soluongtk
                        Dim ThepNgang20 As Decimal = SoTang20 * ThepDoc20
                        Dim KhoiLuong20 As Decimal = Math.Round(ThepNgang20 * CapThep * (Math.Pow(N20, 2)), 3)
                        '------------TKCAU_Ty_Be_Tong:------------------
                        Dim X1 As Decimal = (P1X / 2) + (P2X / 2)
                        Dim y1 As Decimal = (P1Y / 2) + (P2Y / 2)
                        ' The angle comes only from the group's first member, so every member's
                        ' tag takes that angle even if other members run another way. The result
                        ' of Xoay_Goc_Ve_Chuan_Quy_Uoc_LT replaces the raw angle.
                        Dim Goc As Decimal = Math.Atan2(P2Y - P1Y, P2X - P1X)
                        Goc = mdl_ve.Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(Goc)

                        Dim kc1 As Decimal = 1.5
                        X1 -= kc1 * Math.Sin(Goc)
                        y1 += kc1 * Math.Cos(Goc)
                        Dim CaoChu1 As Decimal = CaoChu_MatBang

                        ' One tag per member, placed 100 left of and 100 above its stored
                        ' midpoint. XoaNhanCu_LT is called at that same point with 50 before
                        ' AddNhan_LT adds the tag with the group name and the plan text height.
                        For Each ptNhan As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(ptNhan.X - 100, ptNhan.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(ptNhan.X - 100, ptNhan.Y + 100, "LT-" & i, CaoChu1, Goc)
                        Next
                        '------------TKCAU_Ty_Be_Tong:------------------
                    ElseIf Loai_LT = 2 Then
                        cmd_Khoi3D.HinhHopChuNhat(y, X, "Chưa lưu gì", LA_BT, B1, Llto, H1, "MC", Khoi3dLanhTo, 1, SL_CK, "LT-" & i, SL_CK)
                        ' Type 2 runs the open bar vertically at mid-width (direction R), from the
                        ' bottom to the top inside La_th.
                        AddTH3M(y, X, (XB + XC) / 2, YA, (XB + XC) / 2, YB, H1 - 2 * La_th, La_th, "R", "LT-" & i, SL_CK, "2", Fi2, nSApTon, "MIVELIA.MBD.TCT.MB")
                        KyHieuFaL((XB + XC) / 2 - 10, (YA + YB) / 2 - 20, 0, B1 / 2 - La_th, "%%c" & Fi2 & "a" & A2, "2", y, X, CaoChu)

                        ' The bars stand in one column at mid-width, so the inner height is
                        ' divided. H1 300, La_th 25 and SL1 3 give 250 / 2 = 125. Type 2 has no
                        ' SL1 case split.
                        Dim Sl As Double = (H1 - 2 * La_th) / (SL1 - 1)
                        AddTH2MC_Ar_Y(y + (XB + XC) / 2, X + La_th, Llto - 2 * La_th, H1 - 2 * La_th, Sl, "LT-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                        KyHieuFaL((XB + XC) / 2, YB - La_th, 100, B1 / 2 - La_th + 10, SL1 & "%%c" & Fi1, "1", y, X, CaoChu)

                        AddDimSXC(y + B1 + 50, X + H1, y + B1 + 50, X, y + B1 + 150, pt.Y, 90, 0, 0, Ty_le_matcat)
                        AddDimSXC(y, X - 150, y + B1, X - 150, y, X - 250, 0, 0, 0, Ty_le_matcat)

                        mdl_ve.Insert_Blog(New Point3d(y + B1 + 150, X + 0, 0), "CAODO_SXC")
                        Addtext(y + B1 + 150 + 150, X + 0 + 65, CaoChu, "+" & (CDo / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        Addtext(y - 170, X - 400, CaoChu, "%%uLANH TÔ LT-" & i & "(SL: " & Soluong & ") L=" & CInt(Llto), LA_TEXT, 0.7)

                        Dim T11 As Decimal = pt.X + 250 + 600 + 1500
                        Dim T12 As Decimal = pt.Y + 2000 - dem * 180 - 1730
                        Dim T13 As Decimal = pt.Y + 2000 - 180 - 1730

                        Insert_Block1(-150, 440, "TIEUDE.BTKD", T11, T13)

                        Addline1(-150, 90, -150, -90, LA_BT, T11, T12) 'phần mép
                        Addline1(0, 90, 0, -90, LA_BT, T11, T12)
                        Addline1(100, 90, 100, -90, LA_BT, T11, T12)
                        Addline1(705, 90, 705, -90, LA_BT, T11, T12)
                        Addline1(830, 90, 830, -90, LA_BT, T11, T12)
                        Addline1(1050, 90, 1050, -90, LA_BT, T11, T12)
                        Addline1(1175, 90, 1175, -90, LA_BT, T11, T12)
                        Addline1(1300, 90, 1300, -90, LA_BT, T11, T12)
                        Addline1(1520, 90, 1520, -90, LA_BT, T11, T12)
                        Addline1(1740, 90, 1740, -90, LA_BT, T11, T12)

                        'Col_RC:
                        Dim I_Count As Decimal = 2
                        For iCol_RC As Decimal = 0 To (I_Count - 2)
                            Addline1(0, -90 * iCol_RC, 100, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép
                            Addline1(705, -90 * iCol_RC, 1740, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép

                        Next
                        Addline1(-150, -90 * (I_Count - 1), 1740, -90 * (I_Count - 1), LA_BT, T11, T12) 'phần mép


                        AddTextSXC(-60, -70, "LT-" & i & "(SL:" & Soluong & ")", 25, LA_TEXT, 0.7, 90, T11, T12)


                        'TK:
                        Dim Soluongtk As Decimal = Soluong

                        'll1_tk:
                        Dim CapThep As Decimal = 0.00616537558266997D
                        Dim L_l1 As Decimal = Llto_C + 2 * NgamTuong - 50
                        Dim N_l1 As Decimal = Fi1
                        Dim SoTang As Decimal = L_l1
                        Dim So14 As Decimal = SL1
                        Dim ThepDocTang As Decimal = So14 * Soluongtk
                        Dim ThepNgangTang As Decimal = SoTang * ThepDocTang
                        Dim khoiluongTang As Decimal = Math.Round(ThepNgangTang * CapThep * Math.Pow(N_l1, 2), 3)

                        Add_TK_Type1_Ex_MD(T11, T12, 1, CInt(SoTang), N_l1, So14, Soluongtk)
                        'ln_tk:
                        Dim L_ln1 As Decimal = (H1 - 2 * La_th)
                        ' Row 2 for type 2 is always the hooked open bar, with its straight part
                        ' over the inner height H1 - 2 × La_th instead of the width.
                        Dim d As Decimal = Moc(Fi2)
                        Dim N_ln As Decimal = Fi2
                        Dim L_ln As Decimal = L_ln1 + 2 * d 'Cộng 2 móc
                        Dim So_ln As Decimal = Math.Ceiling(L_l1 / A2) + 1
                        Dim ThepDoc_ln As Decimal = So_ln * Soluongtk
                        Dim ThepNgang_ln As Decimal = L_ln * ThepDoc_ln
                        Dim khoiluongTang1 As Decimal = Math.Round(ThepNgang_ln * CapThep * Math.Pow(N_ln, 2), 3)

                        Add_TK_Type3_Ex_MB(T11, T12 - 90, 1 + 1, CInt(L_ln1), CInt(d), N_ln, So_ln, Soluongtk)

                        '------------TKCAU_Ty_Be_Tong:------------------
                        Dim X1 As Decimal = (P1X / 2) + (P2X / 2)
                        Dim y1 As Decimal = (P1Y / 2) + (P2Y / 2)
                        Dim Goc As Decimal = Math.Atan2(P2Y - P1Y, P2X - P1X)
                        Goc = mdl_ve.Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(Goc)

                        Dim kc1 As Decimal = 1.5
                        X1 -= kc1 * Math.Sin(Goc)
                        y1 += kc1 * Math.Cos(Goc)
                        Dim CaoChu1 As Decimal = CaoChu_MatBang

                        For Each ptNhan As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(ptNhan.X - 100, ptNhan.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(ptNhan.X - 100, ptNhan.Y + 100, "LT-" & i, CaoChu1, Goc)
                        Next

                    ElseIf Loai_LT = 3 Then
                        ' Type 3 outlines A, B, N, O, P and D as one shape: the rectangle with the
                        ' B2 part on its upper right.
                        AddPL6(XA, YA, XB, YB, XN, YN, XO, YO, XP, YP, XD, YD, LA_BT, 0, True, y, X)

                        ' Bar 3 runs from O at the far end of the B2 part to B at the top-left
                        ' corner, with hooks at both ends, counted by nTon from spacing A3.
                        cls_ChenThep.Thep_HaiDauMoc(New Point3d(XO + y, YO + X, 0), New Point3d(XB + y, YB + X, 0), "LOV-" & i, SL_CK, "3", Fi3, nTon, La_th, Fi4, 1)
                        KyHieuFaR(XN - 100, YN - La_th, 150, 0, "%%c" & Fi3 & "a" & A3, "3", y, X, CaoChu)

                        ' Bar 4 is a row spread over the B2 width at spacing A4, just under the
                        ' top line.
                        AddTH2MC_Ar(y + XC + La_th, X + YC - La_th - 10, Llto - 2 * La_th, B2 - 2 * La_th - 10, A4, "LOV-" & i, SL_CK, "4", Fi4, 1, "MIVELIA.MBD.TCT.MC")
                        ' The bar 4 label goes on the first bar past P. With B2 600 and La_th 25,
                        ' daitr is 540, and A4 200 gives sott = Ceiling(2.7) = 3 and an offset of
                        ' 540 / 3 = 180.
                        Dim daitr As Double = B2 - 2 * La_th - 10
                        Dim sott As Integer = Math.Ceiling(daitr / A4)
                        KyHieuFaR(XP + La_th + (daitr / sott), YC - La_th - 10, -200, La_th, "%%c" & Fi4 & "a" & A4, "4", y, X, CaoChu)

                        If SL1 = 4 Or SL1 = 6 Or SL1 = 8 Then
                            AddTH14(y, X, XA, YA, XC, YC, La_th, "LOV-" & i, SL_CK, "2", Fi2, nSApTon, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((XB + XC) / 2 - 20, YB - La_th, 150, B1 / 2 - La_th, "%%c" & Fi2 & "a" & A2, "2", y, X, CaoChu)

                            Dim Sl As Double = (B1 - 2 * La_th) / (SL1 / 2 - 1)
                            AddTH2MC_Ar(y + h_O + La_th, X + La_th + a1, Llto - 2 * La_th, B1 - 2 * (La_th + h_O), Sl, "LOV-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            AddTH2MC_Ar(y + h_O + La_th, X + H1 - La_th - a1, Llto - 2 * La_th, B1 - 2 * (La_th + h_O), Sl, "LOV-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL((XB + XC) / 2, (YA + YB) / 2, 0, B1 / 2 + 20 - La_th, SL1 & "%%c" & Fi1, "1", y, X, CaoChu)

                            Addline1(h_O + La_th, h_O + La_th, B1 - h_O - La_th, H1 - h_O - La_th, LA_KHAC, y, X)
                            Addline1(h_O + La_th, H1 - h_O - La_th, B1 - h_O - La_th, h_O + La_th, LA_KHAC, y, X)
                        ElseIf SL1 = 2 Or SL1 = 3 Then
                            AddTH3M(y, X, XD, YD + La_th, XA, YA + La_th, B1 - 2 * La_th, La_th, "B", "LOV-" & i, SL_CK, "2", Fi2, nSApTon, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((XB + XC) / 2 - 20, YA + La_th + a1, 150, B1 / 2 - La_th, "%%c" & Fi2 & "a" & A2, "2", y, X, CaoChu)
                            Dim Sl As Double = (B1 - 2 * La_th) / (SL1 - 1)
                            AddTH2MC_Ar(y + La_th, X + La_th, Llto - 2 * La_th, B1 - 2 * La_th, Sl, "LOV-" & i, SL_CK, "1", Fi1, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL(XA + La_th, YA + La_th, 0, La_th, SL1 & "%%c" & Fi1, "1", y, X, CaoChu)
                        End If
                        ' Three height dimensions on the right: the H2 part, the H1 - H2 part,
                        ' then the full H1 further out. Below are two width dimensions, for B1 and
                        ' for B2.
                        AddDimSXC(y + B1 + B2 + 120, X + H1, y + B1 + B2 + 120, X + H1 - H2, y + B1 + B2 + 220, pt.Y, 90, 0, 0, Ty_le_matcat)
                        AddDimSXC(y + B1 + B2 + 120, X + H1 - H2, y + B1 + B2 + 120, X, y + B1 + B2 + 220, pt.Y, 90, 0, 0, Ty_le_matcat)
                        AddDimSXC(y + B1 + B2 + 120, X + H1, y + B1 + B2 + 120, X, y + B1 + B2 + 370, pt.Y, 90, 0, 0, Ty_le_matcat)

                        AddDimSXC(y, X - 150, y + B1, X - 150, y, X - 250, 0, 0, 0, Ty_le_matcat)
                        AddDimSXC(y + B1, X - 150, y + B1 + B2, X - 150, y, X - 250, 0, 0, 0, Ty_le_matcat)

                        ' Type 3 puts the level block on the top line, X + H1, 320 right of the B2
                        ' part's end.
                        mdl_ve.Insert_Blog(New Point3d(y + B1 + B2 + 320, X + H1, 0), "CAODO_SXC")
                        Addtext(y + B1 + B2 + 320 + 150, X + H1 + 65, CaoChu, "+" & (CDo / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        Addtext(y + 200, X - 420, CaoChu, "%%uÔ VĂNG LOV-" & i & "(SL: " & Soluong & ") L=" & CInt(Llto), LA_TEXT, 0.7)

                        Dim T11 As Decimal = pt.X + 250 + 600 + 1500
                        Dim T12 As Decimal = pt.Y + 2000 - dem * 180 - 1730
                        Dim T13 As Decimal = pt.Y + 2000 - 180 - 1730
                        ' This second raise of dem makes the next group's row start 360 lower,
                        ' matching this row's span from +90 to -270.
                        dem += 1
                        Insert_Block1(-150, 440, "TIEUDE.BTKD", T11, T13)

                        ' Column lines reach -270 to frame four cells, each 90 high.
                        Addline1(-150, 90, -150, -270, LA_BT, T11, T12) 'phần mép
                        Addline1(0, 90, 0, -270, LA_BT, T11, T12)
                        Addline1(100, 90, 100, -270, LA_BT, T11, T12)
                        Addline1(705, 90, 705, -270, LA_BT, T11, T12)
                        Addline1(830, 90, 830, -270, LA_BT, T11, T12)
                        Addline1(1050, 90, 1050, -270, LA_BT, T11, T12)
                        Addline1(1175, 90, 1175, -270, LA_BT, T11, T12)
                        Addline1(1300, 90, 1300, -270, LA_BT, T11, T12)
                        Addline1(1520, 90, 1520, -270, LA_BT, T11, T12)
                        Addline1(1740, 90, 1740, -270, LA_BT, T11, T12)

                        'Col_RC:
                        Dim I_Count As Decimal = 4
                        ' With I_Count 4 the splits fall at 0, -90 and -180, and the closing line
                        ' at -270.
                        For iCol_RC As Decimal = 0 To (I_Count - 2)
                            Addline1(0, -90 * iCol_RC, 100, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép
                            Addline1(705, -90 * iCol_RC, 1740, -90 * iCol_RC, LA_BT, T11, T12) 'phần mép

                        Next
                        Addline1(-150, -90 * (I_Count - 1), 1740, -90 * (I_Count - 1), LA_BT, T11, T12) 'phần mép


                        ' In the taller row the label starts at -180 instead of -70, and it has no
                        ' quantity text.
                        AddTextSXC(-60, -180, "LOV-" & i, 25, LA_TEXT, 0.7, 90, T11, T12)

                        'TK:
                        Dim Soluongtk As Decimal = Soluong

                        'll1_tk:
                        Dim CapThep As Decimal = 0.00616537558266997D
                        ' Row 1 for type 3 is the same main bar row as in type 1, with a length of
                        ' Llto - 50.
                        Dim L_l1 As Decimal = Llto_C + 2 * NgamTuong - 50
                        Dim N_l1 As Decimal = Fi1
                        Dim SoTang As Decimal = L_l1
                        Dim So14 As Decimal = SL1
                        Dim ThepDocTang As Decimal = So14 * Soluongtk
                        Dim ThepNgangTang As Decimal = SoTang * ThepDocTang
                        Dim khoiluongTang As Decimal = Math.Round(ThepNgangTang * CapThep * Math.Pow(N_l1, 2), 3)

                        Add_TK_Type1_Ex_MD(T11, T12, 1, CInt(SoTang), N_l1, So14, Soluongtk)
                        'ln_tk:
                        If SL1 = 4 Or SL1 = 6 Or SL1 = 8 Then
                            Dim L_ln1 As Decimal = (H1 - 2 * La_th)
                            Dim L_ln2 As Decimal = (B1 - 2 * La_th)
                            Dim L_moc As Decimal = 5 * 12
                            Dim N_ln As Decimal = Fi2
                            Dim L_ln As Decimal = (L_ln1 + L_ln2) * 2 + 120
                            Dim So_ln As Decimal = Math.Ceiling(L_l1 / A2) + 1
                            Dim ThepDoc_ln As Decimal = So_ln * Soluongtk
                            Dim ThepNgang_ln As Decimal = L_ln * ThepDoc_ln
                            Dim khoiluongTang1 As Decimal = Math.Round(ThepNgang_ln * CapThep * Math.Pow(N_ln, 2), 3)
                            Add_TK_Type13_Ex_MD(T11, T12 - 90, 1 + 1, CInt(L_ln1), CInt(L_ln2), CInt(L_moc), N_ln, So_ln, Soluongtk)
                        ElseIf SL1 = 2 Or SL1 = 3 Then
                            Dim L_ln1 As Decimal = (B1 - 2 * La_th)
                            Dim d As Decimal = Moc(Fi2)
                            Dim N_ln As Decimal = Fi2
                            Dim L_ln As Decimal = L_ln1 + 2 * d 'Cộng 2 móc
                            Dim So_ln As Decimal = Math.Ceiling(L_l1 / A2) + 1
                            Dim ThepDoc_ln As Decimal = So_ln * Soluongtk
                            Dim ThepNgang_ln As Decimal = L_ln * ThepDoc_ln
                            Dim khoiluongTang1 As Decimal = Math.Round(ThepNgang_ln * CapThep * Math.Pow(N_ln, 2), 3)

                            Add_TK_Type3_Ex_MB(T11, T12 - 90, 1 + 1, CInt(L_ln1), CInt(d), N_ln, So_ln, Soluongtk)
                        End If


                        Dim L17 As Decimal = B1 + B2 - 2 * La_th
                        Dim L18 As Decimal = H2 - La_th
                        Dim N17 As Decimal = Fi3

                        Dim L19 As Decimal = L17 + L18
                        ' Math.Round on a Decimal rounds half to even, and the count runs over
                        ' Llto_C - 50, not the drawing's Llto - 2 × La_th. Llto_C 1600 and A3 200
                        ' give Round(7.75) + 1 = 9. A quotient of 7.5 would round to 8 and 6.5 to
                        ' 6, each plus one.
                        Dim Sl19 As Decimal = Math.Round((Llto_C - 50) / A3, 0) + 1
                        Dim Sl20 As Decimal = Sl19 * Soluongtk
                        Dim S21 As Decimal = L19 * Sl20
                        Dim S22 As Decimal = Math.Round(S21 * CapThep * Math.Pow(N17, 2), 3)

                        ' Row 3 holds bar 3, with leg L18 = H2 - La_th and run L17 = B1 + B2 - 2 ×
                        ' La_th.
                        Add_TK_Type5_Ex_MD(T11, T12 - 180, 3, CInt(L18), CInt(L17), N17, Sl19, Soluongtk)

                        'LL20-tk:
                        Dim L20 As Decimal = Llto_C + 2 * NgamTuong - 50
                        ' Row 4 holds bar 4 at the full Llto - 50. So20 is Round(B2 / A4) + 1, so
                        ' B2 600 and A4 200 give 4 per member.
                        Dim N20 As Decimal = Fi4
                        Dim SoTang20 As Decimal = L20
                        Dim So20 As Decimal = Math.Round(B2 / A4, 0) + 1
                        Dim ThepDoc20 As Decimal = So20 * Soluongtk
                        Dim ThepNgang20 As Decimal = SoTang20 * ThepDoc20
                        Dim KhoiLuong20 As Decimal = Math.Round(ThepNgang20 * CapThep * (Math.Pow(N20, 2)), 3)
                        Add_TK_Type1_Ex_MD(T11, T12 - 270, 4, CInt(SoTang20), N20, So20, Soluongtk)

                        '------------TKCAU_Ty_Be_Tong:------------------
                        Dim X1 As Decimal = (P1X / 2) + (P2X / 2)
                        Dim y1 As Decimal = (P1Y / 2) + (P2Y / 2)
                        Dim Goc As Decimal = Math.Atan2(P2Y - P1Y, P2X - P1X)
                        Goc = mdl_ve.Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(Goc)

                        Dim kc1 As Decimal = 1.5
                        X1 -= kc1 * Math.Sin(Goc)
                        y1 += kc1 * Math.Cos(Goc)
                        Dim CaoChu1 As Decimal = CaoChu_MatBang

                        ' Type 3 tags carry the LOV prefix instead of LT.
                        For Each ptNhan As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(ptNhan.X - 100, ptNhan.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(ptNhan.X - 100, ptNhan.Y + 100, "LOV-" & i, CaoChu1, Goc)
                        Next
                    End If

                    ' This group's drawing is committed before the loop moves to the next group.
                    trans.Commit()
                End Using
            Next
        End If
    End Sub

End Class
