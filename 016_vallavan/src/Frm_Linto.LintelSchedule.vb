' Builds a lintel schedule inside AutoCAD from selected polylines that carry lintel XData. It
' reads each polyline's XData into a LanhTo value, merges polylines whose sixteen parameters are
' all equal into one group, and keeps the groups in the shared array Thong_Ke_List_LT, counted by
' Thong_Ke_Num_lt. After the user picks the base point pt, it draws each group in turn: a section
' with its reinforcement, dimensions, an elevation mark, a caption, a schedule row, and a tag
' beside every plan occurrence. The grouping must finish before any drawing starts, because the
' tag positions and the piece count come from that pass.
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registered as the THONGKELANHTO_SXCAD command. It works in two passes: a read-only pass that
    ''' groups the polylines, then one drawing transaction per group. It returns without drawing
    ''' anything if the selection is cancelled or empty.
    ''' </summary>
    <CommandMethod("THONGKELANHTO_SXCAD")>
    Public Sub XuatMongThongKe1()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim sel As PromptSelectionResult = ed.GetSelection()
        ' Any status other than OK, such as a cancelled or empty pick, ends the command before the
        ' shared counter or array is touched.
        If sel.Status = PromptStatus.OK Then
        Else
            Exit Sub
        End If
        Dim selSet As SelectionSet = sel.Value

        If selSet.Count = 0 Then
            Exit Sub
        End If

        ' The counter and the array are shared fields, so each run resets the counter here and
        ' rebuilds the array below instead of adding to a previous run's groups.
        Thong_Ke_Num_lt = 0
        Dim db As Database = doc.Database
        ' This transaction is only read from and is never committed, so disposing it at End Using
        ' discards nothing.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim listCurve As New List(Of Curve)()
            For Each selObj As SelectedObject In selSet
                ' Selected objects that are not curves, or that have no bounds, are dropped here.
                Dim curve = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForRead), Curve)
                If curve Is Nothing OrElse Not curve.Bounds.HasValue Then
                    Continue For
                End If
                listCurve.Add(curve)
            Next

            ' Rounding the X to one decimal lets near-equal columns tie. For example, 100.04 and
            ' 100.02 both become 100.0, so the order falls to the negated Y and higher items come
            ' first. Group numbers follow this order, because groups are created in the order the
            ' polylines are met.
            listCurve = listCurve.OrderBy(Function(x) (Math.Round((vallavan.Mat_Bang_Dam.Point3dExtensions.Center(x.Bounds.Value).X), 1))).ThenBy(Function(x) (Math.Round(-(vallavan.Mat_Bang_Dam.Point3dExtensions.Center(x.Bounds.Value).Y), 1))).ToList()

            ' ReDim takes an upper bound, so there are Count+1 slots. The counter rises at most
            ' once per polyline, so it can never pass Count.
            ReDim Thong_Ke_List_LT(listCurve.Count)
            ' Every slot, slot 0 included, gets an empty collection before any Add below.
            For i = 0 To listCurve.Count
                Thong_Ke_List_LT(i).Point3dCollection = New Point3dCollection
            Next
            For Each curve In listCurve
                ' The match on the exact type name keeps only the Polyline class. Other curve
                ' types that passed the filter above contribute nothing to the schedule.
                If curve.GetType().Name = "Polyline" Then '<================ Nếu là Polyline
                    Dim LanhTo As New LanhTo
                    Dim pl As Polyline = curve
                    Dim startPoint As Point3d = pl.StartPoint
                    Dim endPoint As Point3d = pl.EndPoint

                    ' Each field starts at zero, so a parameter that no XData entry sets still
                    ' compares as 0 during grouping.
                    LanhTo.Llto = 0
                    LanhTo.NgamTuong = 0
                    LanhTo.B1 = 0
                    LanhTo.B2 = 0
                    LanhTo.H1 = 0
                    LanhTo.H2 = 0
                    LanhTo.CDo = 0
                    LanhTo.SL1 = 0
                    LanhTo.Fi1 = 0
                    LanhTo.Fi2 = 0
                    LanhTo.A2 = 0
                    LanhTo.Fi3 = 0
                    LanhTo.A3 = 0
                    LanhTo.Fi4 = 0
                    LanhTo.A4 = 0
                    LanhTo.Loai_LT = 0

                    Dim obj As DBObject = tr.GetObject(pl.ObjectId, OpenMode.ForRead)
                    ' The app names and the Init methods below are paired by index: the name at
                    ' position n feeds the method at position n. Both arrays must keep the same
                    ' length and order.
                    Dim nameXdatas As String() = {XData_LT01, XData_LT02, "MELRONIA_1", "MELRONIA_2", "MELRONIA_3", "MELRONIA_4", "MELRONIA_5", "MELRONIA_6", "MELRONIA_7", "MELRONIA_8", "MELRONIA_9", "MELRONIA_10", "MELRONIA_11", "MELRONIA_12", "MELRONIA_13", "MELRONIA_14"}
                    Dim lstinit_xdata As Action(Of TypedValue)() = {AddressOf LanhTo.Init_LT_Xdata01, AddressOf LanhTo.Init_LT_Xdata02,
                        AddressOf LanhTo.Init_LT_Xdata03, AddressOf LanhTo.Init_LT_Xdata04, AddressOf LanhTo.Init_LT_Xdata05, AddressOf LanhTo.Init_LT_Xdata06, AddressOf LanhTo.Init_LT_Xdata07,
                        AddressOf LanhTo.Init_LT_Xdata08, AddressOf LanhTo.Init_LT_Xdata09, AddressOf LanhTo.Init_LT_Xdata10, AddressOf LanhTo.Init_LT_Xdata11, AddressOf LanhTo.Init_LT_Xdata12,
                        AddressOf LanhTo.Init_LT_Xdata13, AddressOf LanhTo.Init_LT_Xdata14, AddressOf LanhTo.Init_LT_Xdata15, AddressOf LanhTo.Init_LT_Xdata16}
                    For index = 0 To nameXdatas.Length - 1
                        ' GetXDataForApplication gives Nothing when the polyline has no XData
                        ' under that name. Otherwise every TypedValue in the buffer, the
                        ' application-name entry first, is handed to the paired Init method.
                        Dim rbList1 = obj.GetXDataForApplication(nameXdatas(index))
                        If rbList1 IsNot Nothing Then
                            For Each tv As TypedValue In rbList1
                                lstinit_xdata(index).Invoke(tv)
                            Next
                        End If
                    Next

                    ' This flag records whether the polyline joined an existing group, so the
                    ' block after the loop knows when to open a new one.
                    Dim statusKT As Boolean = False

                    ' The scan covers slots 0 through the current counter, and the first slot that
                    ' matches wins. Real groups are written from slot 1 upward, because the
                    ' counter is raised before each write.
                    For i = 0 To Thong_Ke_Num_lt
                        ' A match needs all sixteen parameters to be exactly equal. The
                        ' non-short-circuit And evaluates every comparison each time.
                        If LanhTo.Llto = Thong_Ke_List_LT(i).Llto And
                        LanhTo.NgamTuong = Thong_Ke_List_LT(i).NgamTuong And
                        LanhTo.B1 = Thong_Ke_List_LT(i).B1 And
                        LanhTo.B2 = Thong_Ke_List_LT(i).B2 And
                        LanhTo.H1 = Thong_Ke_List_LT(i).H1 And
                        LanhTo.H2 = Thong_Ke_List_LT(i).H2 And
                        LanhTo.CDo = Thong_Ke_List_LT(i).CDo And
                        LanhTo.SL1 = Thong_Ke_List_LT(i).SL1 And
                        LanhTo.Fi1 = Thong_Ke_List_LT(i).Fi1 And
                        LanhTo.Fi2 = Thong_Ke_List_LT(i).Fi2 And
                        LanhTo.A2 = Thong_Ke_List_LT(i).A2 And
                        LanhTo.Fi3 = Thong_Ke_List_LT(i).Fi3 And
                        LanhTo.A3 = Thong_Ke_List_LT(i).A3 And
                        LanhTo.Fi4 = Thong_Ke_List_LT(i).Fi4 And
                        LanhTo.A4 = Thong_Ke_List_LT(i).A4 And
                        LanhTo.Loai_LT = Thong_Ke_List_LT(i).Loai_LT Then
                            ' Each extra match only adds one to the piece count and records a
                            ' position. The parameters and end points already stored stay those of
                            ' the group's first polyline.
                            Thong_Ke_List_LT(i).Soluong_lt += 1
                            If Thong_Ke_List_LT(i).Point3dCollection Is Nothing Then Thong_Ke_List_LT(i).Point3dCollection = New Point3dCollection
                            ' The recorded position is the midpoint of the start and end points,
                            ' flattened to Z = 0. For example, start (0,0) and end (2000,0) give
                            ' (1000,0,0); the plan tag is later placed relative to this point.
                            Thong_Ke_List_LT(i).Point3dCollection.Add(New Point3d(0.5 * (startPoint.X + endPoint.X), 0.5 * (startPoint.Y + endPoint.Y), 0))
                            statusKT = True
                            Exit For
                        End If
                    Next
                    ' No slot matched, so the next free slot becomes a new group holding this
                    ' polyline's parameters.
                    If Not statusKT Then
                        Thong_Ke_Num_lt += 1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Llto = LanhTo.Llto
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).NgamTuong = LanhTo.NgamTuong
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).B1 = LanhTo.B1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).B2 = LanhTo.B2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).H1 = LanhTo.H1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).H2 = LanhTo.H2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).CDo = LanhTo.CDo
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).SL1 = LanhTo.SL1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi1 = LanhTo.Fi1
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi2 = LanhTo.Fi2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A2 = LanhTo.A2
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi3 = LanhTo.Fi3
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A3 = LanhTo.A3
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Fi4 = LanhTo.Fi4
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).A4 = LanhTo.A4
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Loai_LT = LanhTo.Loai_LT
                        ' The end points are stored only for the group's first polyline. They
                        ' later set the angle used for every tag of the group.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1X = startPoint.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1Y = startPoint.Y
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2X = endPoint.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2Y = endPoint.Y

                        If Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection Is Nothing Then Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection = New Point3dCollection
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection.Add(New Point3d(0.5 * (startPoint.X + endPoint.X), 0.5 * (startPoint.Y + endPoint.Y), 0))

                        ' The count starts at 1 for the polyline that created the group.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Soluong_lt = 1
                    End If
                End If
            Next
        End Using

        ' The user picks the base point here. pt is passed in and then read below as the origin
        ' for every section and for the schedule table.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn điểm đặt"})

        ' The counter stays 0 when no polyline opened a group of its own, and then nothing is
        ' drawn.
        If Thong_Ke_Num_lt > 0 Then 'Xuất mặt bằng ra theo mặng đổ
            ' ii is the schedule row counter, in units of 180 drawing units. It can run ahead of i
            ' because the ô văng branch uses two units.
            Dim ii As Integer = 0
            For i = 1 To Thong_Ke_Num_lt
                ii += 1
                Dim abc() As Decimal = {Thong_Ke_List_LT(i).Llto, Thong_Ke_List_LT(i).NgamTuong, Thong_Ke_List_LT(i).B1,
                                        Thong_Ke_List_LT(i).B2, Thong_Ke_List_LT(i).H1, Thong_Ke_List_LT(i).H2, Thong_Ke_List_LT(i).CDo,
                                        Thong_Ke_List_LT(i).SL1, Thong_Ke_List_LT(i).Fi1, Thong_Ke_List_LT(i).Fi2, Thong_Ke_List_LT(i).A2,
                                        Thong_Ke_List_LT(i).Fi3, Thong_Ke_List_LT(i).A3, Thong_Ke_List_LT(i).Fi4, Thong_Ke_List_LT(i).A4, Thong_Ke_List_LT(i).Loai_LT, Thong_Ke_List_LT(i).Soluong_lt,
                                        Thong_Ke_List_LT(i).P1X, Thong_Ke_List_LT(i).P1Y, Thong_Ke_List_LT(i).P2X, Thong_Ke_List_LT(i).P2Y}
                ' mg1 to mg16 follow the order of the LanhTo fields in the array above: Llto,
                ' NgamTuong, B1, B2, H1, H2, CDo, SL1, Fi1, Fi2, A2, Fi3, A3, Fi4, A4 and Loai_LT.
                ' mg17 is the piece count, and mg18 to mg21 are the first polyline's end points.
                Dim mg1 As Decimal = abc(0)
                Dim mg2 As Decimal = abc(1)
                Dim mg3 As Decimal = abc(2)
                Dim mg4 As Decimal = abc(3)
                Dim mg5 As Decimal = abc(4)
                Dim mg6 As Decimal = abc(5)
                Dim mg7 As Decimal = abc(6)
                Dim mg8 As Decimal = abc(7)
                Dim mg9 As Decimal = abc(8)
                Dim mg10 As Decimal = abc(9)
                Dim mg11 As Decimal = abc(10)
                Dim mg12 As Decimal = abc(11)
                Dim mg13 As Decimal = abc(12)
                Dim mg14 As Decimal = abc(13)
                Dim mg15 As Decimal = abc(14)
                Dim mg16 As Decimal = abc(15)
                Dim mg17 As Decimal = abc(16)
                Dim mg18 As Decimal = abc(17)
                Dim mg19 As Decimal = abc(18)
                Dim mg20 As Decimal = abc(19)
                Dim mg21 As Decimal = abc(20)
                ' From here on, a statement that raises an error is skipped and the next one runs,
                ' so one failing drawing call does not stop the remaining groups.
                On Error Resume Next
                ' Sections are stacked downward from pt. The offset uses this group's own H1 as
                ' the pitch: with mg5 = 200 and i = 3, the offset is 2 × 1700 = 3400.
                Dim picht As Decimal = 1500 + mg5
                Dim dichbeg As Decimal = (i - 1) * picht
                Dim y0 As Decimal = pt.Y - dichbeg
                Dim x0 As Decimal = pt.X + 0
                Dim ds_cauKien As New List(Of Mat_Bang_Dam.CauKienInfor)

                ' The value from bv_thep is used as the cover offset for every rebar line and bar
                ' length below.
                Dim LaThep_XLA As Decimal = bv_thep()
                Dim khoangcach_thep_AA As Decimal = mg17
                ' valueDaiThep is the span less twice NgamTuong. Adding 2 × mg2 back later gives
                ' khoang_cach_ngam = mg1 − 50.
                Dim valueDaiThep = mg1 - 2 * mg2
                ' Both text heights are 2.5 × the chosen scale when that scale is positive; for
                ' example, scale 20 gives 50. Otherwise tylebang falls back to caochu_MD() and
                ' tylechu to 150.
                Dim tylebang As Double = If(sys_LanhTo.TyLeMatCat > 0, sys_LanhTo.TyLeMatCat * 2.5, caochu_MD())
                Dim tylechu As Double = If(sys_LanhTo.TyLeMatBang > 0, sys_LanhTo.TyLeMatBang * 2.5, 150)

                Dim curClayer As Double = sys_LanhTo.TyLeMatCat
                Dim curBlayer As Double = sys_LanhTo.TyLeMatBang
                ' A dimension style is prepared for each scale before any AddDimSXC call uses one.
                Khoi_Tao_Dim_Style(curClayer)
                Khoi_Tao_Dim_Style(curBlayer)

                '<=============== Vẽ mặt bằng
                Dim p0x As Double = 0
                Dim p0y As Double = 0
                ' Profile points are local to the section origin and are shifted by x0, y0 when
                ' drawn. p0 to p3 outline the B1 × H1 rectangle, and p8, p9 and p10 add a B2-wide,
                ' H2-deep ledge at the top right.
                Dim p1x As Double = p0x
                Dim p1y As Double = p0y + mg5
                Dim p2x As Double = p1x + mg3
                Dim p2y As Double = p1y
                Dim p3x As Double = p0x + mg3
                Dim p3y As Double = p0y
                Dim p4x As Double = p0x
                Dim p4y As Double = p0y - 100
                Dim p5x As Double = p4x + mg3
                Dim p5y As Double = p4y
                Dim p6x As Double = p0x
                Dim p6y As Double = p1y + 150
                Dim p7x As Double = p2x
                Dim p7y As Double = p6y
                Dim p8x As Double = p2x + mg4
                Dim p8y As Double = p2y
                Dim p9x As Double = p8x
                Dim p9y As Double = p8y - mg6
                Dim p10x As Double = p2x
                Dim p10y As Double = p9y

                Dim testCD As Double = 10
                Dim testKCMB As Double = 12.5 'khoảng cách từ cạnh trên, dưới tới đai
                'Đếm tự động:
                Dim so_A1 As Double = Math.Ceiling((mg1 - 2 * LaThep_XLA) / mg11) + 1
                ' Both counts cover the span less two covers, rounded up, plus one. For example,
                ' mg1 = 2000, a cover of 25 and a spacing of 150 give 1950/150 = 13, so 14 bars.
                Dim so_A2 As Double = Math.Ceiling((mg1 - 2 * LaThep_XLA) / mg13) + 1

                ' Each group gets its own transaction, committed at the end of the group. A
                ' Loai_LT outside 1 to 3 draws nothing, but the transaction is still committed.
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    ' The infill wall is drawn only when the sys_LanhTo setting equals 1.
                    If sys_LanhTo.Tuong_Xay_Chen = 1 Then
                        Tuong_Xay_chen(p0x, p0y, p1x, p1y, p2x, p2y, p3x, p3y, x0, y0)
                    End If
                    ' Loai_LT = 1 draws a plain rectangular lintel labelled LT-i.
                    If mg16 = 1 Then '<=============Thép đơn có  thanh thẳng
                        cmd_Khoi3D.HinhHopChuNhat(x0, y0, "Chưa lưu gì", LA_BT, mg3, mg1, mg5, "MC", Khoi3dLanhTo, 1, khoangcach_thep_AA, "LT-" & i, khoangcach_thep_AA)
                        '<========= Vẽ thêm hình chữ nhật cạnh thép
                        If mg8 = 4 Or mg8 = 6 Or mg8 = 8 Then '<========= Thép đai
                            'Tạo đường bọc thép
                            AddTH14(x0, y0, p0x, p0y, p2x, p2y, LaThep_XLA, "LT-" & i, khoangcach_thep_AA, "2", mg10, so_A1, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((p1x + p2x) / 2 - 20, p1y - LaThep_XLA, 100, mg3 / 2 - LaThep_XLA, "%%c" & mg10 & "a" & mg11, "2", x0, y0, tylebang)

                            ' With 4, 6 or 8 bars split into two layers, each layer holds mg8/2
                            ' bars spread over the inner width. For example, mg3 = 220, a cover of
                            ' 25 and mg8 = 6 give 170/2 = 85 between bars.
                            Dim KC_t As Double = (mg3 - 2 * LaThep_XLA) / (mg8 / 2 - 1)
                            AddTH2MC_Ar(x0 + testKCMB + LaThep_XLA, y0 + LaThep_XLA + testCD, (mg1 - 2 * LaThep_XLA), mg3 - 2 * (LaThep_XLA + testKCMB), KC_t, "LT-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            AddTH2MC_Ar(x0 + testKCMB + LaThep_XLA, y0 + mg5 - LaThep_XLA - testCD, (mg1 - 2 * LaThep_XLA), mg3 - 2 * (LaThep_XLA + testKCMB), KC_t, "LT-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL((p1x + p2x) / 2, (p0y + p1y) / 2, 0, mg3 / 2 + 20 - LaThep_XLA, mg8 & "%%c" & mg9, "1", x0, y0, tylebang)
                            ' These two lines join opposite corners of the inner rectangle, inset
                            ' by the cover plus 12.5. Together they draw a cross inside the
                            ' stirrup.
                            Addline1(testKCMB + LaThep_XLA, testKCMB + LaThep_XLA, mg3 - testKCMB - LaThep_XLA, mg5 - testKCMB - LaThep_XLA, LA_KHAC, x0, y0, Nothing)
                            Addline1(testKCMB + LaThep_XLA, mg5 - testKCMB - LaThep_XLA, mg3 - testKCMB - LaThep_XLA, testKCMB + LaThep_XLA, LA_KHAC, x0, y0, Nothing)
                        ElseIf mg8 = 2 Or mg8 = 3 Then
                            AddTH3M(x0, y0, p3x, p3y + LaThep_XLA, p0x, p0y + LaThep_XLA, mg3 - 2 * LaThep_XLA, LaThep_XLA, "B", "LT-" & i, khoangcach_thep_AA, "2", mg10, so_A1, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((p1x + p2x) / 2 - 20, p0y + LaThep_XLA + testCD, 150, mg3 / 2 - LaThep_XLA, "%%c" & mg10 & "a" & mg11, "2", x0, y0, tylebang)

                            ' Here every bar sits on one row, so mg8 − 1 gaps span the inner
                            ' width. mg8 = 2 puts one bar at each side.
                            Dim KC_t As Double = (mg3 - 2 * LaThep_XLA) / (mg8 - 1)
                            AddTH2MC_Ar(x0 + LaThep_XLA, y0 + LaThep_XLA, (mg1 - 2 * LaThep_XLA), mg3 - 2 * LaThep_XLA, KC_t, "LT-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL(p0x + LaThep_XLA, p0y + LaThep_XLA, 0, LaThep_XLA, mg8 & "%%c" & mg9, "1", x0, y0, tylebang)
                        End If

                        ' A vertical dimension for H1 is drawn 50 right of the section, and a
                        ' horizontal one for B1 is drawn 150 below it.
                        AddDimSXC(x0 + mg3 + 50, y0 + mg5, x0 + mg3 + 50, y0, x0 + mg3 + 150, pt.Y, 90, 0, 0, curClayer)
                        AddDimSXC(x0, y0 - 150, x0 + mg3, y0 - 150, x0, y0 - 250, 0, 0, 0, curClayer)


                        ' The elevation block sits at the section's bottom-right. CDo is shown in
                        ' thousands with three decimals, so 3150 reads "+3.150".
                        Insert_Blog(New Point3d(x0 + mg3 + 150, y0 + 0, 0), "CAODO_SXC")
                        Addtext(x0 + mg3 + 150 + 150, y0 + 0 + 65, tylebang, "+" & (mg7 / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        ' The caption carries the group number, the piece count and the span,
                        ' rounded by CInt, which sends .5 to the even integer.
                        Addtext(x0 - 170, y0 - 400, tylebang, "%%uLANH TÔ LT-" & i & "(SL: " & mg17 & ") L=" & CInt(mg1), LA_TEXT, 0.7)

                        '<============================ Vẽ bảng tên cấu kiện '1 hàng 14 cột, 10 hàng
                        Dim tbX As Decimal = pt.X + 250 + 60 * 10 + 1500
                        ' The table starts 2350 right of pt. tbY = pt.Y + 270 − ii × 180, so row
                        ' unit 1 is centred 90 above pt.Y, and each later unit is 180 lower.
                        Dim tbY As Decimal = pt.Y + 2000 - (ii) * 180 - 1730
                        ' tbY1 does not change with ii, so every group inserts the header block at
                        ' the same spot, above the first row.
                        Dim tbY1 As Decimal = pt.Y + 2000 - 180 - 1730
                        Insert_Block1(-150, 7 * 60 + 20, "TIEUDE.BTKD", tbX, tbY1)
                        ' These vertical lines span the two 90-high rows of this group, from +90
                        ' down to −90. The column edges sit at fixed offsets from tbX.
                        Addline1(-150, 90, -150, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(0, 90, 0, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(100, 90, 100, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(705, 90, 705, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(830, 90, 830, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1050, 90, 1050, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1175, 90, 1175, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1300, 90, 1300, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1520, 90, 1520, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1740, 90, 1740, -90, LA_BT, tbX, tbY, Nothing)
                        'vẽ ngang
                        Dim sodong As Decimal = 2
                        ' With sodong = 2 the loop runs once, at ix = 0. It splits only the
                        ' columns from 0 to 100 and from 705 to 1740; the columns from −150 to 0
                        ' and from 100 to 705 stay one tall cell.
                        For ix As Decimal = 0 To sodong - 2
                            Addline1(0, -90 * ix, 100, -90 * ix, LA_BT, tbX, tbY, Nothing)
                            Addline1(705, -90 * ix, 1740, -90 * ix, LA_BT, tbX, tbY, Nothing)
                        Next
                        ' This line closes the group's block at −90 across the full table width.
                        Addline1(-150, -90 * (sodong - 1), 1740, -90 * (sodong - 1), LA_BT, tbX, tbY, Nothing)

                        AddTextSXC(-60, -70, "LT-" & i & "(SL:" & mg17 & ")", 25, LA_TEXT, 0.7, 90, tbX, tbY, False)
                        Dim biq_dao As Decimal = mg17
                        ' Weights below are total length × pi0 × d², rounded to three decimals.
                        Dim pi0 As Decimal = 0.00000616537558266997D
                        ' This equals mg1 − 50; for example, a span of 2000 gives a main-bar
                        ' length of 1950.
                        Dim khoang_cach_ngam As Decimal = valueDaiThep + 2 * mg2 - 50
                        Dim Ncb As Decimal = mg9
                        Dim Lo1 As Decimal = khoang_cach_ngam
                        Dim SL_thanh_o1 As Decimal = mg8
                        ' CD_o1 is the number of bars per piece times the number of pieces.
                        ' SLTS_o1 is that count times the bar length.
                        Dim CD_o1 As Decimal = (SL_thanh_o1 * biq_dao)
                        Dim SLTS_o1 As Decimal = (Lo1 * CD_o1)
                        Dim Trong_luong_o1 As Decimal = Math.Round(((SLTS_o1 * pi0) * Ncb ^ 2), 3)
                        ' Row 1 lists the main bars. CInt rounds a .5 length to the even integer,
                        ' so 1950.5 is written as 1950.
                        Add_TK_Type1_Ex_MD(tbX, tbY, 1, CInt(Lo1), Ncb, SL_thanh_o1, biq_dao)

                        'Thép đai
                        If mg8 = 4 Or mg8 = 6 Or mg8 = 8 Then ' Type 4
                            Dim bh As Decimal = mg5 - 2 * LaThep_XLA
                            Dim dh As Decimal = mg3 - 2 * LaThep_XLA
                            Dim L_moc As Decimal = 60
                            Dim d As Decimal = mg10
                            ' The closed stirrup's perimeter comes from the inner height and
                            ' width, plus two 60 hooks. For example, bh = 150 and dh = 170 give
                            ' 640 + 120 = 760.
                            Dim L As Decimal = (bh + dh) * 2 + 120
                            ' Math.Ceiling rounds up, as the drawing does. 1950 / 150 = 13 gives
                            ' 14 stirrups, while 1950 / 300 = 6.5 rounds up to 7 and gives 8.
                            Dim biq_dao_t4 As Decimal = (Math.Ceiling(khoang_cach_ngam / mg11) + 1)
                            ' The stirrup count per piece is multiplied by the piece count to give
                            ' the total number of stirrups for the row.
                            Dim CD_t4 As Decimal = biq_dao_t4 * biq_dao
                            Dim SLTS_t4 As Decimal = L * CD_t4
                            Dim Trong_luong_t4 As Decimal = Math.Round(((SLTS_t4 * pi0) * d ^ 2), 3)
                            Add_TK_Type13_Ex_MD(tbX, tbY - 90, 2, CInt(bh), CInt(dh), CInt(L_moc), d, biq_dao_t4, biq_dao)

                        ElseIf mg8 = 2 Or mg8 = 3 Then
                            Dim b As Decimal = mg3 - 2 * LaThep_XLA
                            ' Moc(mg10) gives the hook allowance for this diameter. The open bar
                            ' is the inner width plus one allowance at each end.
                            Dim A As Decimal = Moc(mg10)
                            Dim d As Decimal = mg10
                            Dim L As Decimal = b + 2 * A
                            Dim biq_dai_t1 As Decimal = (Math.Ceiling(khoang_cach_ngam / mg11) + 1)
                            Dim CD_b As Decimal = biq_dai_t1 * biq_dao
                            Dim SLTS_b As Decimal = L * CD_b
                            Dim Trong_luong_b As Decimal = Math.Round(((SLTS_b * pi0) * d ^ 2), 3)
                            Add_TK_Type3_Ex_MB(tbX, tbY - 90, 2, CInt(b), CInt(A), d, biq_dai_t1, biq_dao)

                        End If
                        '<========= Thép A-A hai đầu có móc
                        Dim ii_t4 As Decimal = (mg3 + mg4) - (2 * LaThep_XLA)
                        Dim jj_t4 As Decimal = (mg6) - (LaThep_XLA)
                        Dim d_t4 As Decimal = mg12
                        Dim L_t4 As Decimal = ii_t4 + jj_t4
                        ' Math.Round on a Decimal rounds .5 to even, unlike the Ceiling used for
                        ' stirrups. For example, 1850/200 = 9.25 gives 9 + 1 = 10.
                        Dim biq_dai_t4 As Decimal = (Math.Round((valueDaiThep - 50) / mg13, 0) + 1)
                        Dim CD_t4_AA As Decimal = biq_dai_t4 * biq_dao
                        Dim SLTS_t4_AA As Decimal = L_t4 * CD_t4_AA
                        Dim Trong_luong_t4_AA As Decimal = Math.Round(((SLTS_t4_AA * pi0) * d_t4 ^ 2), 3)

                        Dim ii_t4_MC As Decimal = valueDaiThep - 50
                        Dim d_t4_MC As Decimal = mg14
                        Dim L_t4_MC As Decimal = ii_t4_MC
                        ' This also rounds half to even; for example, 600/200 = 3 gives 4 bars.
                        Dim Sl_thanh_t4_MC As Decimal = (Math.Round(mg4 / mg15, 0) + 1)
                        Dim biq_dao_t4_MC As Decimal = (Sl_thanh_t4_MC * biq_dao)
                        Dim SLTS_t4_MC As Decimal = L_t4_MC * biq_dao_t4_MC
                        Dim Trong_luong_t4_MC As Decimal = Math.Round(((SLTS_t4_MC * pi0) * d_t4_MC ^ 2), 3)
                        Dim x_A As Decimal = ((mg18) / 2) + ((mg20) / 2)
                        Dim y_A As Decimal = ((mg19) / 2) + ((mg21) / 2)
                        ' The tag angle comes from the group's first polyline, from its start
                        ' point to its end point, and is then passed through
                        ' Xoay_Goc_Ve_Chuan_Quy_Uoc_LT.
                        Dim c_A As Decimal = Math.Atan2(mg21 - mg19, mg20 - mg18)
                        c_A = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(c_A)
                        Dim k_A As Decimal = 1.5
                        ' This moves the midpoint 1.5 units to the left of the direction at angle
                        ' c_A.
                        x_A = x_A - k_A * Math.Sin(c_A)
                        y_A = y_A + k_A * Math.Cos(c_A)
                        Dim sizeV As Decimal = tylechu
                        ' Each recorded plan position gets its old tag removed near (X−100,
                        ' Y+100), then a new tag with the group name, size tylechu and angle c_A.
                        For Each k As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(k.X - 100, k.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(k.X - 100, k.Y + 100, "LT-" & i, sizeV, c_A)
                        Next
                    ElseIf mg16 = 2 Then '<=============Thép đơn có móc ngay đầu

                        ' Loai_LT = 2 uses a single vertical row of main bars, with bars hooked at
                        ' the ends.
                        cmd_Khoi3D.HinhHopChuNhat(x0, y0, "Chưa lưu gì", LA_BT, mg3, mg1, mg5, "MC", Khoi3dLanhTo, 1, khoangcach_thep_AA, "LT-" & i, khoangcach_thep_AA)
                        ' The hooked bar runs vertically through the section's centre line, over
                        ' H1 less two covers, drawn with the "R" option.
                        AddTH3M(x0, y0, (p1x + p2x) / 2, p0y, (p1x + p2x) / 2, p1y, mg5 - 2 * LaThep_XLA, LaThep_XLA, "R", "LT-" & i, khoangcach_thep_AA, "2", mg10, so_A1, "MIVELIA.MBD.TCT.MB")
                        KyHieuFaL((p1x + p2x) / 2 - 10, (p0y + p1y) / 2 - 20, 0, mg3 / 2 - LaThep_XLA, "%%c" & mg10 & "a" & mg11, "2", x0, y0, tylebang)

                        ' Here the mg8 bars are spread over the inner height instead of the width.
                        ' mg5 = 200 and three bars give 150/2 = 75 between them.
                        Dim KC_t As Double = (mg5 - 2 * LaThep_XLA) / (mg8 - 1)
                        AddTH2MC_Ar_Y(x0 + (p1x + p2x) / 2, y0 + LaThep_XLA, (mg1 - 2 * LaThep_XLA), mg5 - 2 * LaThep_XLA, KC_t, "LT-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                        KyHieuFaL((p1x + p2x) / 2, p1y - LaThep_XLA, 100, mg3 / 2 - LaThep_XLA + 10, mg8 & "%%c" & mg9, "1", x0, y0, tylebang)

                        AddDimSXC(x0 + mg3 + 50, y0 + mg5, x0 + mg3 + 50, y0, x0 + mg3 + 150, pt.Y, 90, 0, 0, curClayer)
                        AddDimSXC(x0, y0 - 150, x0 + mg3, y0 - 150, x0, y0 - 250, 0, 0, 0, curClayer)

                        Insert_Blog(New Point3d(x0 + mg3 + 150, y0 + 0, 0), "CAODO_SXC")
                        Addtext(x0 + mg3 + 150 + 150, y0 + 0 + 65, tylebang, "+" & (mg7 / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        Addtext(x0 - 170, y0 - 400, tylebang, "%%uLANH TÔ LT-" & i & "(SL: " & mg17 & ") L=" & CInt(mg1), LA_TEXT, 0.7)

                        '<============================ Vẽ bảng tên cấu kiện '1 hàng 14 cột, 10 hàng
                        Dim tbX As Decimal = pt.X + 250 + 60 * 10 + 1500
                        Dim tbY As Decimal = pt.Y + 2000 - (ii) * 180 - 1730
                        Dim tbY1 As Decimal = pt.Y + 2000 - 180 - 1730
                        Insert_Block1(-150, 7 * 60 + 20, "TIEUDE.BTKD", tbX, tbY1)
                        Addline1(-150, 90, -150, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(0, 90, 0, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(100, 90, 100, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(705, 90, 705, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(830, 90, 830, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1050, 90, 1050, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1175, 90, 1175, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1300, 90, 1300, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1520, 90, 1520, -90, LA_BT, tbX, tbY, Nothing)
                        Addline1(1740, 90, 1740, -90, LA_BT, tbX, tbY, Nothing)
                        'vẽ ngang
                        Dim sodong As Decimal = 2
                        For ix As Decimal = 0 To sodong - 2
                            Addline1(0, -90 * ix, 100, -90 * ix, LA_BT, tbX, tbY, Nothing)
                            Addline1(705, -90 * ix, 1740, -90 * ix, LA_BT, tbX, tbY, Nothing)
                        Next
                        Addline1(-150, -90 * (sodong - 1), 1740, -90 * (sodong - 1), LA_BT, tbX, tbY, Nothing)

                        AddTextSXC(-60, -70, "LT-" & i & "(SL:" & mg17 & ")", 25, LA_TEXT, 0.7, 90, tbX, tbY, False)
                        Dim biq_dao As Decimal = mg17
                        Dim pi0 As Decimal = 0.00000616537558266997D
                        Dim khoang_cach_ngam As Decimal = valueDaiThep + 2 * mg2 - 50
                        Dim Ncb As Decimal = mg9
                        Dim Lo1 As Decimal = khoang_cach_ngam
                        Dim SL_thanh_o1 As Decimal = mg8
                        Dim CD_o1 As Decimal = (SL_thanh_o1 * biq_dao)
                        Dim SLTS_o1 As Decimal = (Lo1 * CD_o1)
                        Dim Trong_luong_o1 As Decimal = Math.Round(((SLTS_o1 * pi0) * Ncb ^ 2), 3)
                        Add_TK_Type1_Ex_MD(tbX, tbY, 1, CInt(Lo1), Ncb, SL_thanh_o1, biq_dao)

                        ' In this type the hooked bar's straight part is the inner height, not the
                        ' width.
                        Dim b As Decimal = mg5 - 2 * LaThep_XLA
                        Dim A As Decimal = Moc(mg10)
                        Dim d As Decimal = mg10
                        Dim L As Decimal = b + 2 * A
                        Dim biq_dai_t1 As Decimal = (Math.Ceiling(khoang_cach_ngam / mg11) + 1)
                        Dim CD_b As Decimal = biq_dai_t1 * biq_dao
                        Dim SLTS_b As Decimal = L * CD_b
                        Dim Trong_luong_b As Decimal = Math.Round(((SLTS_b * pi0) * d ^ 2), 3)
                        Add_TK_Type3_Ex_MB(tbX, tbY - 90, 2, CInt(b), CInt(A), d, biq_dai_t1, biq_dao)

                        Dim x_A As Decimal = ((mg18) / 2) + ((mg20) / 2)
                        Dim y_A As Decimal = ((mg19) / 2) + ((mg21) / 2)
                        Dim c_A As Decimal = Math.Atan2(mg21 - mg19, mg20 - mg18)
                        c_A = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(c_A)
                        Dim k_A As Decimal = 1.5
                        x_A = x_A - k_A * Math.Sin(c_A)
                        y_A = y_A + k_A * Math.Cos(c_A)
                        Dim sizeV As Decimal = tylechu
                        For Each k As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(k.X - 100, k.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(k.X - 100, k.Y + 100, "LT-" & i, sizeV, c_A)
                        Next
                    ElseIf mg16 = 3 Then

                        ' Loai_LT = 3 draws a ledge lintel labelled LOV-i, outlined by the six
                        ' points p0, p1, p8, p9, p10, p3.
                        AddPL6(p0x, p0y, p1x, p1y, p8x, p8y, p9x, p9y, p10x, p10y, p3x, p3y, LA_BT, 0, True, x0, y0)
                        ' The bar with hooks at both ends runs from the bottom of the ledge (p9)
                        ' to the top-left corner (p1), in absolute coordinates, with the so_A2
                        ' count.
                        cls_ChenThep.Thep_HaiDauMoc(New Point3d(p9x + x0, p9y + y0, 0), New Point3d(p1x + x0, p1y + y0, 0), "LOV-" & i, khoangcach_thep_AA, "3", mg12, so_A2, LaThep_XLA, mg14, 1)
                        KyHieuFaR(p8x - 100, p8y - LaThep_XLA, 150, 0, "%%c" & mg12 & "a" & mg13, "3", x0, y0, tylebang)

                        '' Thép bảng lề hai đoạn

                        AddTH2MC_Ar(x0 + p2x + LaThep_XLA, y0 + p2y - LaThep_XLA - 10, (mg1 - 2 * LaThep_XLA), (mg4 - 2 * (LaThep_XLA) - 10), mg15, "LOV-" & i, khoangcach_thep_AA, "4", mg14, 1, "MIVELIA.MBD.TCT.MC")
                        ' The ledge bars cover B2 less two covers and 10. For example, mg4 = 600
                        ' and a cover of 25 give 540; spacing 200 gives ceil(2.7) = 3 gaps of 180,
                        ' and the label sits one gap in from p10.
                        Dim ktmc_t4 As Double = mg4 - 2 * LaThep_XLA - 10
                        Dim so_t5 As Integer = Math.Ceiling(ktmc_t4 / mg15)
                        KyHieuFaR(p10x + LaThep_XLA + ktmc_t4 / so_t5, p2y - LaThep_XLA - 10, -200, LaThep_XLA, "%%c" & mg14 & "a" & mg15, "4", x0, y0, tylebang)

                        '<============================= Thép phần hông
                        ' Thép đai ngang giản đơn - giữ nguyên
                        If mg8 = 4 Or mg8 = 6 Or mg8 = 8 Then
                            ' The section's stirrup and main bars follow the same mg8 rules as
                            ' Loai_LT = 1, with the LOV name.
                            AddTH14(x0, y0, p0x, p0y, p2x, p2y, LaThep_XLA, "LOV-" & i, khoangcach_thep_AA, "2", mg10, so_A1, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((p1x + p2x) / 2 - 20, p1y - LaThep_XLA, 150, mg3 / 2 - LaThep_XLA, "%%c" & mg10 & "a" & mg11, "2", x0, y0, tylebang)

                            Dim KC_t As Double = (mg3 - 2 * LaThep_XLA) / (mg8 / 2 - 1)
                            AddTH2MC_Ar(x0 + testKCMB + LaThep_XLA, y0 + LaThep_XLA + testCD, (mg1 - 2 * LaThep_XLA), mg3 - 2 * (LaThep_XLA + testKCMB), KC_t, "LOV-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            AddTH2MC_Ar(x0 + testKCMB + LaThep_XLA, y0 + mg5 - LaThep_XLA - testCD, (mg1 - 2 * LaThep_XLA), mg3 - 2 * (LaThep_XLA + testKCMB), KC_t, "LOV-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL((p1x + p2x) / 2, (p0y + p1y) / 2, 0, mg3 / 2 + 20 - LaThep_XLA, mg8 & "%%c" & mg9, "1", x0, y0, tylebang)
                            Addline1(testKCMB + LaThep_XLA, testKCMB + LaThep_XLA, mg3 - testKCMB - LaThep_XLA, mg5 - testKCMB - LaThep_XLA, LA_KHAC, x0, y0, Nothing)
                            Addline1(testKCMB + LaThep_XLA, mg5 - testKCMB - LaThep_XLA, mg3 - testKCMB - LaThep_XLA, testKCMB + LaThep_XLA, LA_KHAC, x0, y0, Nothing)

                        ElseIf mg8 = 2 Or mg8 = 3 Then '<=============================Thép ngang cấu tạo với a ngoài đầu

                            AddTH3M(x0, y0, p3x, p3y + LaThep_XLA, p0x, p0y + LaThep_XLA, mg3 - 2 * LaThep_XLA, LaThep_XLA, "B", "LOV-" & i, khoangcach_thep_AA, "2", mg10, so_A1, "MIVELIA.MBD.TCT.MB")
                            KyHieuFaL((p1x + p2x) / 2 - 20, p0y + LaThep_XLA + testCD, 150, mg3 / 2 - LaThep_XLA, "%%c" & mg10 & "a" & mg11, "2", x0, y0, tylebang)

                            Dim KC_t As Double = (mg3 - 2 * LaThep_XLA) / (mg8 - 1)
                            AddTH2MC_Ar(x0 + LaThep_XLA, y0 + LaThep_XLA, (mg1 - 2 * LaThep_XLA), mg3 - 2 * LaThep_XLA, KC_t, "LOV-" & i, khoangcach_thep_AA, "1", mg9, 1, "MIVELIA.MBD.TCT.MC")
                            KyHieuFaL(p0x + LaThep_XLA, p0y + LaThep_XLA, 0, LaThep_XLA, mg8 & "%%c" & mg9, "1", x0, y0, tylebang)
                        End If

                        ' Three vertical dimensions sit to the right of the ledge: the ledge depth
                        ' H2, the rest of H1 below it, and the full H1 further out.
                        AddDimSXC(x0 + mg3 + mg4 + 120, y0 + mg5, x0 + mg3 + mg4 + 120, y0 + mg5 - mg6, x0 + mg3 + mg4 + 220, pt.Y, 90, 0, 0, curClayer)
                        AddDimSXC(x0 + mg3 + mg4 + 120, y0 + mg5 - mg6, x0 + mg3 + mg4 + 120, y0, x0 + mg3 + mg4 + 220, pt.Y, 90, 0, 0, curClayer)
                        AddDimSXC(x0 + mg3 + mg4 + 120, y0 + mg5, x0 + mg3 + mg4 + 120, y0, x0 + mg3 + mg4 + 370, pt.Y,
                                  90, 0, 0, curClayer)

                        'Kich thước đoạn bọc mép
                        AddDimSXC(x0, y0 - 150, x0 + mg3, y0 - 150, x0, y0 - 250, 0, 0, 0, curClayer)
                        ' The horizontal dimensions give B1 and B2 side by side, below the
                        ' section.
                        AddDimSXC(x0 + mg3, y0 - 150, x0 + mg3 + mg4, y0 - 150, x0, y0 - 250, 0, 0, 0, curClayer)

                        ' The elevation mark sits at the top of the ledge side rather than at the
                        ' bottom, as in the other two types.
                        Insert_Blog(New Point3d(x0 + mg3 + mg4 + 320, y0 + mg5, 0), "CAODO_SXC")
                        Addtext(x0 + mg3 + mg4 + 320 + 150, y0 + mg5 + 65, tylebang, "+" & (mg7 / 1000).ToString("0.000"), LA_TEXT, 0.7)
                        Addtext(x0 + 200, y0 - 420, tylebang, "%%uÔ VĂNG LOV-" & i & "(SL: " & mg17 & ") L=" & CInt(mg1), LA_TEXT, 0.7)

                        '<============================ Vẽ bảng tên cấu kiện '1 hàng 14 cột, 10 hàng
                        Dim tbX As Decimal = pt.X + 250 + 60 * 10 + 1500
                        Dim tbY As Decimal = pt.Y + 2000 - (ii) * 180 - 1730
                        Dim tbY1 As Decimal = pt.Y + 2000 - 180 - 1730
                        ' This block has four 90-high rows, that is two row units, so ii moves one
                        ' extra unit. The next group then starts below this one.
                        ii += 1
                        Insert_Block1(-150, 7 * 60 + 20, "TIEUDE.BTKD", tbX, tbY1)
                        ' The vertical lines reach −270 to cover the four rows.
                        Addline1(-150, 90, -150, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(0, 90, 0, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(100, 90, 100, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(705, 90, 705, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(830, 90, 830, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(1050, 90, 1050, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(1175, 90, 1175, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(1300, 90, 1300, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(1520, 90, 1520, -270, LA_BT, tbX, tbY, Nothing)
                        Addline1(1740, 90, 1740, -270, LA_BT, tbX, tbY, Nothing)
                        'vẽ ngang
                        Dim sodong As Decimal = 4
                        ' With sodong = 4 the loop splits the columns at 0, −90 and −180, and the
                        ' line after it closes the block at −270.
                        For ix As Decimal = 0 To sodong - 2
                            Addline1(0, -90 * ix, 100, -90 * ix, LA_BT, tbX, tbY, Nothing)
                            Addline1(705, -90 * ix, 1740, -90 * ix, LA_BT, tbX, tbY, Nothing)
                        Next
                        Addline1(-150, -90 * (sodong - 1), 1740, -90 * (sodong - 1), LA_BT, tbX, tbY, Nothing)

                        ' The name is placed lower than in the two-row tables, so it sits in the
                        ' middle of four rows.
                        AddTextSXC(-60, -180, "LOV-" & i, 25, LA_TEXT, 0.7, 90, tbX, tbY, False)
                        Dim biq_dao As Decimal = mg17
                        Dim pi0 As Decimal = 0.00000616537558266997D
                        Dim khoang_cach_ngam As Decimal = valueDaiThep + 2 * mg2 - 50
                        Dim Ncb As Decimal = mg9
                        Dim Lo1 As Decimal = khoang_cach_ngam
                        Dim SL_thanh_o1 As Decimal = mg8
                        Dim CD_o1 As Decimal = (SL_thanh_o1 * biq_dao)
                        Dim SLTS_o1 As Decimal = (Lo1 * CD_o1)
                        Dim Trong_luong_o1 As Decimal = Math.Round(((SLTS_o1 * pi0) * Ncb ^ 2), 3)
                        Add_TK_Type1_Ex_MD(tbX, tbY, 1, CInt(Lo1), Ncb, SL_thanh_o1, biq_dao)

                        'Thép đai

                        If mg8 = 4 Or mg8 = 6 Or mg8 = 8 Then ' Type 4
                            Dim bh As Decimal = mg5 - 2 * LaThep_XLA
                            Dim dh As Decimal = mg3 - 2 * LaThep_XLA
                            Dim L_moc As Decimal = 60
                            Dim d As Decimal = mg10
                            Dim L As Decimal = (bh + dh) * 2 + 120
                            Dim biq_dao_t4 As Decimal = (Math.Ceiling(khoang_cach_ngam / mg11) + 1)
                            Dim CD_t4 As Decimal = biq_dao_t4 * biq_dao
                            Dim SLTS_t4 As Decimal = L * CD_t4
                            Dim Trong_luong_t4 As Decimal = Math.Round(((SLTS_t4 * pi0) * d ^ 2), 3)
                            Add_TK_Type13_Ex_MD(tbX, tbY - 90, 2, CInt(bh), CInt(dh), CInt(L_moc), d, biq_dao_t4, biq_dao)

                        ElseIf mg8 = 2 Or mg8 = 3 Then
                            Dim b As Decimal = mg3 - 2 * LaThep_XLA
                            Dim A As Decimal = Moc(mg10)
                            Dim d As Decimal = mg10
                            Dim L As Decimal = b + 2 * A
                            Dim biq_dai_t1 As Decimal = (Math.Ceiling(khoang_cach_ngam / mg11) + 1)
                            Dim CD_b As Decimal = biq_dai_t1 * biq_dao
                            Dim SLTS_b As Decimal = L * CD_b
                            Dim Trong_luong_b As Decimal = Math.Round(((SLTS_b * pi0) * d ^ 2), 3)
                            Add_TK_Type3_Ex_MB(tbX, tbY - 90, 2, CInt(b), CInt(A), d, biq_dai_t1, biq_dao)

                        End If
                        '<========= Thép A-A hai đầu có móc
                        Dim ii_t4 As Decimal = (mg3 + mg4) - (2 * LaThep_XLA)
                        Dim jj_t4 As Decimal = (mg6) - (LaThep_XLA)
                        Dim d_t4 As Decimal = mg12
                        Dim L_t4 As Decimal = ii_t4 + jj_t4
                        Dim biq_dai_t4 As Decimal = (Math.Round((valueDaiThep - 50) / mg13, 0) + 1)
                        Dim CD_t4_AA As Decimal = biq_dai_t4 * biq_dao
                        Dim SLTS_t4_AA As Decimal = L_t4 * CD_t4_AA
                        Dim Trong_luong_t4_AA As Decimal = Math.Round(((SLTS_t4_AA * pi0) * d_t4 ^ 2), 3)
                        ' Row 3 lists the bar with hooks at both ends, with its leg and straight
                        ' lengths.
                        Add_TK_Type5_Ex_MD(tbX, tbY - 180, 3, CInt(jj_t4), CInt(ii_t4), d_t4, biq_dai_t4, biq_dao)

                        'THép bảng lề phía dưới 
                        Dim L0_t7 As Decimal = valueDaiThep + 2 * mg2 - 50
                        Dim d_t7 As Decimal = mg14
                        Dim L_t7 As Decimal = L0_t7
                        ' This count rounds half to even, unlike the Ceiling count used to place
                        ' the ledge-bar label in the drawing.
                        Dim biq_t7 As Decimal = (Math.Round(mg4 / mg15, 0) + 1)
                        Dim biq_dao_t7 As Decimal = (biq_t7 * biq_dao)
                        Dim SLTS_t7 As Decimal = L_t7 * biq_dao_t7
                        Dim Trong_luong_t7 As Decimal = Math.Round(((SLTS_t7 * pi0) * d_t7 ^ 2), 3)
                        ' Row 4 lists the bottom ledge bars, at tbY − 270.
                        Add_TK_Type1_Ex_MD(tbX, tbY - 270, 4, CInt(L_t7), d_t7, biq_t7, biq_dao)

                        Dim x_A As Decimal = ((mg18) / 2) + ((mg20) / 2)
                        Dim y_A As Decimal = ((mg19) / 2) + ((mg21) / 2)
                        Dim c_A As Decimal = Math.Atan2(mg21 - mg19, mg20 - mg18)
                        c_A = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(c_A)
                        Dim k_A As Decimal = 1.5
                        x_A = x_A - k_A * Math.Sin(c_A)
                        y_A = y_A + k_A * Math.Cos(c_A)


                        Dim sizeV As Decimal = tylechu

                        ' The plan tags for this type use the LOV prefix, matching the section and
                        ' the table.
                        For Each k As Point3d In Thong_Ke_List_LT(i).Point3dCollection
                            NhanMatBang_LT.XoaNhanCu_LT(k.X - 100, k.Y + 100, 50)
                            NhanMatBang_LT.AddNhan_LT(k.X - 100, k.Y + 100, "LOV-" & i, sizeV, c_A)
                        Next
                    End If

                    ' Committing here keeps this group's entities even if a later group fails.
                    tr.Commit()
                End Using
            Next
        End If
    End Sub

End Class
