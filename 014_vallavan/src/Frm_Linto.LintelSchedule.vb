' Defines an AutoCAD command on the form that turns a selection of polylines carrying numeric
' XData into a lintel schedule. Sixteen XData values are read from each lightweight polyline.
' Polylines whose values all match are merged into one group, which counts its members and keeps
' each member's midpoint; the groups live in the form fields Thong_Ke_List_LT and Thong_Ke_Num_lt
' and are filled from index 1. After the user picks a base point, each group is drawn as a
' cross-section stacked below that point, gets rows in a schedule table to its right, and has its
' LT- or LOV- name written at every member's midpoint. The value Loai_LT selects one of three
' layouts, 1, 2 or 3; any other value draws nothing for that group.
Imports System.Runtime.InteropServices

Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registered as the THONGKELANHTO_SXCAD command. Selection, grouping and drawing all run in
    ''' one pass, and the group counter is reset at the start of each run that gets a non-empty
    ''' selection.
    ''' </summary>
    <CommandMethod("THONGKELANHTO_SXCAD")> _
    Public Sub XuatMongThongKe1()
        'Loc cac it chon lai theo thong so
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acSSPrompt As PromptSelectionResult
        ' GetSelection accepts any entity types; narrowing to curves and then to lightweight
        ' polylines happens later, in code.
        acSSPrompt = ed.GetSelection()

        ' Continue only if the user properly selected.
        If acSSPrompt.Status = PromptStatus.OK Then
        Else
            ' Any status other than OK, such as a cancel, ends the command before any grouping
            ' state is touched.
            Exit Sub
        End If

        Dim acSSet As SelectionSet = Nothing
        acSSet = acSSPrompt.Value
        ' An empty set also leaves early, before the counter reset below, so the groups from the
        ' previous run are left as they were.
        If acSSet.Count = 0 Then Exit Sub
        ' Resets the group counter. New groups are written from index 1 upward, so after grouping
        ' this holds the highest group index used, and the output loop runs from 1 to this value.
        Thong_Ke_Num_lt = 0
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' One read-only transaction covers collecting, sorting and reading XData. It is disposed
        ' without Commit, and nothing is opened for write inside it; all drawing happens after it
        ' closes.
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            ' Holds only objects that cast to Curve; text, blocks and other non-curve entities in
            ' the selection are dropped by the TryCast check below.
            Dim List_Kq As New List(Of Curve)
            For Each selobj As SelectedObject In acSSet
                ' Check to make sure a valid SelectedObject object was returned
                Dim curve1 As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(acTrans.GetObject(selobj.ObjectId, OpenMode.ForRead), Curve)
                If curve1 Is Nothing Then Continue For
                List_Kq.Add(curve1)
            Next
            ' Sorts left to right by the X of each bounding-box centre from Coords.Center, rounded
            ' to one decimal, then top to bottom, because -Y ascending is Y descending. Example:
            ' centres (100.04, 5) and (100.01, 20) both round to X 100.0, so the one at Y 20 comes
            ' first. This order decides which group becomes number 1.
            List_Kq = (From x In List_Kq Order By Math.Round(Coords.Center(x.Bounds.Value).X, 1) Ascending, Math.Round(-Coords.Center(x.Bounds.Value).Y, 1) Ascending).ToList


            ' Gives each slot this run can use a fresh midpoint collection before grouping. There
            ' cannot be more groups than collected curves, so resetting up to List_Kq.Count covers
            ' them all, and midpoints left from an earlier run are discarded.
            For k As Decimal = 0 To List_Kq.Count
                Thong_Ke_List_LT(k).Point3dCollection = New Point3dCollection
            Next


            For Each objc As Curve In List_Kq
                ' Compares the runtime type name, so only lightweight Polyline objects are
                ' scheduled. Line, Arc, Polyline2d, Polyline3d and other curves were collected and
                ' sorted but are skipped here.
                If objc.GetType.Name = "Polyline" Then
                    Dim pl1 As Polyline = objc
                    ' The start and end points define the member. Their midpoint marks where the
                    ' label is written, and for the first member of a group they also fix the
                    ' label rotation.
                    Dim p1 = pl1.StartPoint
                    Dim p2 = pl1.EndPoint

                    ' Each of these sixteen values starts at 0 and stays 0 when its XData
                    ' application is missing or holds no Real entry. A polyline with no XData at
                    ' all therefore has Loai_LT 0, which none of the three layouts draws.
                    Dim Llto As Decimal = 0
                    Dim NgamTuong As Decimal = 0
                    Dim B1 As Decimal = 0
                    Dim B2 As Decimal = 0
                    Dim H1 As Decimal = 0
                    Dim H2 As Decimal = 0
                    Dim CDo As Decimal = 0
                    Dim SL1 As Decimal = 0
                    Dim Fi1 As Decimal = 0
                    Dim Fi2 As Decimal = 0


                    Dim A2 As Decimal = 0
                    Dim Fi3 As Decimal = 0
                    Dim A3 As Decimal = 0
                    Dim Fi4 As Decimal = 0
                    Dim A4 As Decimal = 0
                    Dim Loai_LT As Decimal = 0

                    ' The polyline is opened again through the same transaction, read-only, only
                    ' to read its XData.
                    Dim dbo As DBObject = acTrans.GetObject(pl1.ObjectId, OpenMode.ForRead)

                    ' Each XData application carries one field. If it holds several Real
                    ' entries the last one wins, and a missing application leaves the field at 0.
                    Dim rb As ResultBuffer = dbo.GetXDataForApplication(XData_LT01)
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                ' The Double-to-Decimal conversion keeps at most 15 significant
                                ' digits, so stored Reals that differ only beyond that compare
                                ' equal in the grouping test and fall into the same group.
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Llto = value
                            End If
                        Next
                    End If

                    ' NgamTuong is filled the same way from the second application name. Both
                    ' names are defined outside this method, unlike the MELRONIA_ literals that
                    ' follow.
                    Dim rb2 As ResultBuffer = dbo.GetXDataForApplication(XData_LT02)
                    If rb2 IsNot Nothing Then
                        For Each tv2 As TypedValue In rb2
                            ' Only do conversion for numeric data
                            If tv2.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value2 As Decimal = CDec(tv2.Value)
                                ' Convert type
                                NgamTuong = value2
                            End If
                        Next
                    End If

                    ' MELRONIA_1 to MELRONIA_14 fill, in order, B1, B2, H1, H2, CDo, SL1, Fi1, Fi2,
                    ' A2, Fi3, A3, Fi4, A4 and Loai_LT, under the same rules.
                    rb = dbo.GetXDataForApplication("MELRONIA_1")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                B1 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_2")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                B2 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_3")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                H1 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_4")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                H2 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_5")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                CDo = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_6")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                SL1 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_7")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Fi1 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_8")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Fi2 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_9")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                A2 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_10")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Fi3 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_11")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                A3 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_12")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Fi4 = value
                            End If
                        Next
                    End If

                    rb = dbo.GetXDataForApplication("MELRONIA_13")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                A4 = value
                            End If
                        Next
                    End If

                    ' Loai_LT is read last, and later selects the drawing layout: 1, 2 or 3.
                    rb = dbo.GetXDataForApplication("MELRONIA_14")
                    If rb IsNot Nothing Then
                        For Each tv As TypedValue In rb
                            ' Only do conversion for numeric data
                            If tv.TypeCode = CInt(DxfCode.ExtendedDataReal) Then
                                Dim value As Decimal = CDec(tv.Value)
                                ' Convert type
                                Loai_LT = value
                            End If
                        Next
                    End If

                    ' A linear search over the groups found so far. The first group whose sixteen
                    ' values all equal this polyline's takes it. The And operator evaluates all
                    ' sixteen comparisons even after one fails.
                    Dim Flag_Thong_Ke_LT As Boolean = False
                    For i As Decimal = 0 To Thong_Ke_Num_lt
                        ' Example: two polylines with identical XData except B1 = 220 and B1 = 250
                        ' form two groups. A third polyline with B1 = 220 and everything else
                        ' equal joins the first group and raises its Soluong_lt to 2.
                        If Llto = Thong_Ke_List_LT(i).Llto And _
                        NgamTuong = Thong_Ke_List_LT(i).NgamTuong And _
                        B1 = Thong_Ke_List_LT(i).B1 And _
                        B2 = Thong_Ke_List_LT(i).B2 And _
                        H1 = Thong_Ke_List_LT(i).H1 And _
                        H2 = Thong_Ke_List_LT(i).H2 And _
                        CDo = Thong_Ke_List_LT(i).CDo And _
                        SL1 = Thong_Ke_List_LT(i).SL1 And _
                        Fi1 = Thong_Ke_List_LT(i).Fi1 And _
                        Fi2 = Thong_Ke_List_LT(i).Fi2 And _
                        A2 = Thong_Ke_List_LT(i).A2 And _
                        Fi3 = Thong_Ke_List_LT(i).Fi3 And _
                        A3 = Thong_Ke_List_LT(i).A3 And _
                        Fi4 = Thong_Ke_List_LT(i).Fi4 And _
                        A4 = Thong_Ke_List_LT(i).A4 And _
                        Loai_LT = Thong_Ke_List_LT(i).Loai_LT Then
                            ' A match only adds to the count and the midpoint list. The group's
                            ' P1X to P2Y stay those of the first polyline that created it.
                            Thong_Ke_List_LT(i).Soluong_lt += 1
                            If Thong_Ke_List_LT(i).Point3dCollection Is Nothing Then Thong_Ke_List_LT(i).Point3dCollection = New Point3dCollection
                            ' This is the midpoint of the chord from start to end, with Z set to
                            ' 0. For example, start (1000, 500) and end (2200, 500) give (1600,
                            ' 500, 0). For a polyline with bends, this point need not lie on the
                            ' polyline.
                            Thong_Ke_List_LT(i).Point3dCollection.Add(New Point3d(0.5 * (p1.X + p2.X), 0.5 * (p1.Y + p2.Y), 0))

                            Flag_Thong_Ke_LT = True
                            Exit For
                        End If
                    Next
                    ' No group matched, so a new one opens at the next index. Its index k later
                    ' becomes the number in the LT-k or LOV-k name, so the numbering follows the
                    ' sorted order of first appearance.
                    If Flag_Thong_Ke_LT = False Then
                        'Khai norlazo thong tin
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

                        ' Endpoints are stored only for the first member. The drawing code uses
                        ' them to compute the single rotation shared by all labels of the group.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1X = p1.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P1Y = p1.Y
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2X = p2.X
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).P2Y = p2.Y

                        If Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection Is Nothing Then Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection = New Point3dCollection
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Point3dCollection.Add(New Point3d(0.5 * (p1.X + p2.X), 0.5 * (p1.Y + p2.Y), 0))

                        ' The count is set rather than incremented because the slot may still hold
                        ' a count from an earlier run.
                        Thong_Ke_List_LT(Thong_Ke_Num_lt).Soluong_lt = 1
                    End If

                End If
            Next
        End Using
        ' Chon diem dat
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")

        ' Everything drawn below is offset from pt, which is passed to ChonDiemChen just above,
        ' after the transaction has been disposed. The point is requested even when no group was
        ' formed, and this check then skips all drawing.
        If Thong_Ke_Num_lt > 0 Then
            ' Index sets the vertical position of each group's table block in steps of 180. It
            ' advances once per group here, and a second time in the type-3 branch, whose block is
            ' twice as tall.
            Dim Index As Integer = 0
            ' k walks the groups in creation order. The same k indexes Thong_Ke_List_LT and
            ' appears in the LT-k and LOV-k names.
            For k As Decimal = 1 To Thong_Ke_Num_lt
                Index += 1
                ' Copies the group's fields into an array in a fixed order, which the lines below
                ' unpack by position. Indices 0 to 15 are the sixteen XData values in reading
                ' order, 16 is the member count, and 17 to 20 are the first member's endpoints.
                ' Reordering this array means changing every Arr1 index below.
                Dim Arr1 = {Thong_Ke_List_LT(k).Llto, Thong_Ke_List_LT(k).NgamTuong, Thong_Ke_List_LT(k).B1, Thong_Ke_List_LT(k).B2, Thong_Ke_List_LT(k).H1, Thong_Ke_List_LT(k).H2, Thong_Ke_List_LT(k).CDo, Thong_Ke_List_LT(k).SL1, Thong_Ke_List_LT(k).Fi1, Thong_Ke_List_LT(k).Fi2, _
                            Thong_Ke_List_LT(k).A2, Thong_Ke_List_LT(k).Fi3, Thong_Ke_List_LT(k).A3, Thong_Ke_List_LT(k).Fi4, Thong_Ke_List_LT(k).A4, Thong_Ke_List_LT(k).Loai_LT, Thong_Ke_List_LT(k).Soluong_lt, Thong_Ke_List_LT(k).P1X, Thong_Ke_List_LT(k).P1Y, Thong_Ke_List_LT(k).P2X, Thong_Ke_List_LT(k).P2Y}

                Dim Llto As Decimal = Arr1(0)
                Dim NgamTuong As Decimal = Arr1(1) 'm
                Dim B1 As Decimal = Arr1(2) 'mm
                Dim B2 As Decimal = Arr1(3) 'mm
                Dim H1 As Decimal = Arr1(4) 'mm
                Dim H2 As Decimal = Arr1(5) 'mm
                Dim CDo As Decimal = Arr1(6) 'mm
                Dim SL1 As Decimal = Arr1(7) 'mm
                Dim Fi1 As Decimal = Arr1(8) 'mm

                Dim Fi2 As Decimal = Arr1(9) 'mm
                Dim A2 As Decimal = Arr1(10) 'mm
                Dim Fi3 As Decimal = Arr1(11) 'mm
                Dim A3 As Decimal = Arr1(12) 'mm
                Dim Fi4 As Decimal = Arr1(13) 'mm
                Dim A4 As Decimal = Arr1(14) 'mm
                Dim Loai_LT As Decimal = Arr1(15) 'mm
                ' Arr1(16) is the number of members in the group. It later becomes the multiplier
                ' Y31 in every schedule row.
                Dim Soluong_lt As Decimal = Arr1(16) 'mm

                Dim P1X As Decimal = Arr1(17) 'mm
                Dim P1Y As Decimal = Arr1(18) 'mm
                Dim P2X As Decimal = Arr1(19) 'mm
                Dim P2Y As Decimal = Arr1(20) 'mm
                ' From here on, a runtime error in any statement is skipped and execution
                ' continues with the next statement. A failing division or drawing call therefore
                ' does not stop the remaining groups.
                On Error Resume Next

                ' The vertical pitch between stacked cross-sections is 1500 plus this group's H1.
                ' Example: k = 3 with H1 = 300 gives KcachLTO = 2 * 1800 = 3600, so YY = pt.Y -
                ' 3600. Only the current group's H1 enters the pitch.
                Dim mongon1 As Decimal = New Decimal(1500) + H1
                Dim KcachLTO As Decimal = (k - 1) * mongon1

                Dim YY As Decimal = New Decimal(pt.Y - KcachLTO)
                Dim XX As Decimal = New Decimal(pt.X + 0)

                Dim ToaDo As New List(Of Mat_bang_dam.CauKienInfor)

                ' The inset of 25 from the section faces used for bar and stirrup positions, bar
                ' lengths and label anchors in all three layouts.
                Dim VesatvBo As Decimal = New Decimal(25)
                Dim ChieuDay_Lt As Decimal = Soluong_lt
                ' Llto minus both NgamTuong values; for example, Llto = 2000 and NgamTuong = 200
                ' give 1600. The bar lengths below add 2 * NgamTuong back, so they come out as
                ' Llto - 50.
                Dim Chieudai_Thep_Dai As Decimal = (Llto - (2 * NgamTuong))


                '******1--Lanh to thong dung
                If (Loai_LT = 1) Then
                    ' cob_tuong_xay decides the outline. When checked, the sides extend 100 below
                    ' and 150 above the section, with cut lines at those levels. When unchecked,
                    ' only the B1 by H1 rectangle is drawn.
                    If (cob_tuong_xay.Checked = True) Then
                        Addline1(0, -100, 0, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                        Addline1(0, 0, B1, 0, "LA.BT", XX, YY) 'Cao do san
                        Addline1(B1, -100, B1, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                        Addline1(0, H1, B1, H1, "LA.BT", XX, YY)
                        ' AddPolyline6 takes absolute coordinates, unlike Addline1, which takes
                        ' offsets plus XX and YY, so XX and YY are added by hand here. The six
                        ' points run at level -100 from 25 left of the section to 25 right of it,
                        ' with a 50-wide zig-zag centred on B1 / 2 dipping to -125 and rising to
                        ' -75.
                        AddPolyline6(XX - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100) - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100) + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100), XX + B1 + New Decimal(25), YY - New Decimal(100), "LA.KHAC", 0)

                        ' The same cut line, at level H1 + 150, the top of the extended sides.
                        AddPolyline6(XX - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1 - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1 + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1, XX + B1 + New Decimal(25), YY + New Decimal(150) + H1, "LA.KHAC", 0)

                    ElseIf cob_tuong_xay.Checked = False Then
                        Addline1(0, 0, 0, H1 + 0, "LA.BT", XX, YY) 'cao do san
                        Addline1(0, 0, B1, 0, "LA.BT", XX, YY) 'Cao do san
                        Addline1(B1, 0, B1, H1 + 0, "LA.BT", XX, YY) 'cao do san
                        Addline1(0, H1, B1, H1, "LA.BT", XX, YY)
                    End If
                    ''Leader
                    AddLeader3(XX + VesatvBo, YY + H1 - 100 + VesatvBo, XX - 250, YY + H1 - 100 + VesatvBo, XX - 250, YY + H1 - 100 + VesatvBo, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX - 250 - 50, YY + H1 - 100 + VesatvBo, 50, "LA.DIM")
                    'text
                    Addtext(XX - 250, YY + H1 - 100 + VesatvBo + 15, 62, "%%C" & Fi2 & "a" & A2, "LA.TEXT", 0.7)
                    ' This completes the mark-2 label. A leader runs from (25, H1 - 75) to x =
                    ' -250, a circle of radius 50 holds the digit, and the text reads, for
                    ' example, %%C6a150 for Fi2 = 6 and A2 = 150, where %%C is the AutoCAD
                    ' diameter control code.
                    Addtext(XX - 310, YY + H1 - 100 + VesatvBo - 25, 62, "2", "LA.TEXT", 0.7)

                    ' Four, six or eight bars get two layers and a closed stirrup; two or three
                    ' bars get a single top layer and an open stirrup. Any other SL1 value draws
                    ' no bars here and adds no mark-2 row to the schedule below.
                    If (SL1 = 4 Or SL1 = 6 Or SL1 = 8) Then
                        ' Bars sit 42 in from each face, so the outer bars span B1 - 84 across and
                        ' H1 - 84 down; the height is negated to go downward from the top row at
                        ' H1 - 42. Assigning to Integer rounds halves to even. Example: B1 = 220
                        ' gives 136.
                        Dim Rong_Hatch As Integer = B1 - 84
                        Dim Cao_Hatch As Integer = -(H1 - 84)
                        ' Passes the counts SL1 / 2 and 2 together with those spans, starting from
                        ' (42, H1 - 42). For SL1 = 6 the counts are 3 and 2.
                        Hacth_Array2(42, H1 - 42, 11, "LA.TC", "LA.TC", SL1 / 2, 2, Rong_Hatch, Cao_Hatch, XX, YY)

                        '***Ve thep dai
                        Dim x1 As Double = VesatvBo
                        ' Eight stirrup vertices, starting bottom-left and running up, across the
                        ' top, down, and back along the bottom. They are inset 25 from each face,
                        ' with each corner cut back a further 25. Example with B1 = 220 and H1 =
                        ' 300: (25,50) (25,250) (50,275) (170,275) (195,250) (195,50) (170,25)
                        ' (50,25).
                        Dim y1 As Double = 2 * VesatvBo
                        Dim x2 As Double = VesatvBo
                        Dim y2 As Double = H1 - 2 * VesatvBo
                        Dim x3 As Double = 2 * VesatvBo
                        Dim y3 As Double = H1 - VesatvBo
                        Dim x4 As Double = B1 - 2 * VesatvBo
                        Dim y4 As Double = H1 - VesatvBo
                        Dim x5 As Double = B1 - VesatvBo
                        Dim y5 As Double = H1 - 2 * VesatvBo
                        Dim x6 As Double = B1 - VesatvBo
                        Dim y6 As Double = 2 * VesatvBo
                        Dim x7 As Double = B1 - 2 * VesatvBo
                        Dim y7 As Double = VesatvBo
                        Dim x8 As Double = 2 * VesatvBo
                        Dim y8 As Double = VesatvBo
                        ' VesatvBo cancels out of the last argument: (25 / 3.4142) / (25 / 1.4142)
                        ' reduces to 1.4142 / 3.4142, so the argument is about -0.4142 for any
                        ' offset.
                        AddPolylinedai(XX + x1, YY + y1, XX + x2, YY + y2, XX + x3, YY + y3, XX + x4, YY + y4, XX + x5, YY + y5, XX + x6, YY + y6, XX + x7, YY + y7, XX + x8, YY + y8, "LA.TD", 0, -(VesatvBo / 3.4142) / (VesatvBo / 1.4142))

                        ' The two diagonals join opposite corner bars at (42, 42) and (B1 - 42, H1
                        ' - 42). They cross at the section centre (B1 / 2, H1 / 2), where the
                        ' mark-1 leader below starts.
                        Addline1(42, 42, B1 - 42, H1 - 42, "LA.KHAC", XX, YY)  '135 do
                        Addline1(42, H1 - 42, B1 - 42, 42, "LA.KHAC", XX, YY)

                        'Leader
                        AddLeader3(XX + B1 / 2, YY + H1 / 2, XX + B1 + 80, YY + H1 + 100, XX + B1 + 80 + 170, YY + H1 + 100, "LA.DIM")
                        'Leader o tron - vong
                        AddCircle(XX + B1 + 80 + 170 + 50, YY + H1 + 100, 50, "LA.DIM")
                        'text
                        Addtext(XX + B1 + 80, YY + H1 + 100 + 15, 62, SL1 & "%%C" & Fi1, "LA.TEXT", 0.7)
                        Addtext(XX + B1 + 80 + 170 + 45, YY - 25 + H1 + 100, 62, "1", "LA.TEXT", 0.7)

                    ElseIf (SL1 = 2 Or SL1 = 3) Then
                        ' For the single row, the same 42 inset and span B1 - 84 are used, with
                        ' SL1 passed whole as the first count, 0 as the second, and no vertical
                        ' span.
                        Dim Rong_Hatch As Integer = B1 - 84
                        Hacth_Array2(42, H1 - 42, 11, "LA.TC", "LA.TC", SL1, 0, Rong_Hatch, 0, XX, YY)

                        ' Two lines from the outer top bars meet at (B1 + 80, H1 + 100), where the
                        ' mark-1 leader, circle and text are placed.
                        Addline1(42, H1 - 42, B1 + 80, H1 + 100, "LA.KHAC", XX, YY)
                        Addline1(B1 - 42, H1 - 42, B1 + 80, H1 + 100, "LA.KHAC", XX, YY)

                        'Leader
                        AddLeader3(XX + B1 + 80, YY + H1 + 100, XX + B1 + 80, YY + H1 + 100, XX + B1 + 80 + 170, YY + H1 + 100, "LA.DIM")
                        'Leader o tron - vong
                        AddCircle(XX + B1 + 80 + 170 + 50, YY + H1 + 100, 50, "LA.DIM")
                        'text
                        Addtext(XX + B1 + 80, YY + 15 + H1 + 100, 62, SL1 & "%%C" & Fi1, "LA.TEXT", 0.7)
                        Addtext(XX + B1 + 80 + 170 + 45, YY - 25 + H1 + 100, 62, "1", "LA.TEXT", 0.7)

                        ' VeDaiMOC receives the section's top edge, (0, H1) to (B1, H1), with 2
                        ' and 25. The two short lines after it form an L with its corner at (75,
                        ' H1 - 75) and legs of 50 running left and up.
                        VeDaiMOC(0, H1, B1, H1, "LA.TD", 2, 25, XX, YY)
                        Addline1(VesatvBo, H1 - VesatvBo - 50, VesatvBo + 50, H1 - VesatvBo - 50, "LA.KHAC", XX, YY)
                        Addline1(VesatvBo + 50, H1 - VesatvBo, VesatvBo + 50, H1 - VesatvBo - 50, "LA.KHAC", XX, YY)
                    End If

                    'Ve tiep mat truoc--------------------------------------------------------------------------------------------------------
                    AddDim(XX + B1 + 100, YY + H1, XX + B1 + 100, YY, XX + B1 + 200, pt.Y, 90)
                    ' Together with the vertical dimension just above, this gives the section's H1
                    ' on the right and its B1 below, at y = -100.
                    AddDim(XX, YY - 100, XX + B1, YY - 100, XX, YY - 200, 0)

                    ' KhoiTao("CAODO") runs before every insertion of the CAODO block, which is
                    ' placed 200 to the right of the section's bottom-right corner.
                    mdl_steel.KhoiTao("CAODO")
                    Insert_Blog(New Point3d(XX + B1 + 200, YY + 0, 0), "CAODO")
                    ' CDo is shown divided by 1000 with a leading plus sign; for example, CDo =
                    ' 3300 prints +3.3.
                    Addtext(XX + B1 + 200 + 150, YY + 0 + 65, 62, "+" & CDo / 1000, "LA.TEXT", 0.7)

                    ' The title under the section is underlined by the %%u code; the second group
                    ' with three members reads LT-2(SL: 3).
                    Addtext(XX - 170, YY - 350, 62, "%%uLANH TÔ LT-" & k & "(SL: " & Soluong_lt & ")", "LA.TEXT", 0.7)

                    '-------------------------------------------------------------------------------------------------------------------------- 
                    Dim TagX As Decimal = New Decimal(pt.X + 250 + 600 + 1500)
                    Dim TagY As Decimal = New Decimal(pt.Y + 2000 - (Index * 180) - 1730)
                    ' TagY1 does not depend on Index, so the header block is inserted at the same
                    ' offsets (-150, 440) from TagX and TagY1 for every group, and the copies
                    ' coincide.
                    Dim TagY1 As Decimal = New Decimal(pt.Y + 2000 - 180 - 1730)

                    ' NewProject receives the header block name and a template drawing path, and
                    ' runs before every Insert_Block1 of that same block.
                    NewProject("TIEUDE.BTKD", "Data\Template.dwg")

                    Insert_Block1(-150, 440, "TIEUDE.BTKD", TagX, TagY1)

                    ' The vertical rules of the group's block sit at x = -150, 0, 100, 705, 830,
                    ' 1050, 1175, 1300, 1520 and 1740 from TagX. Each is 180 tall, from +90 to
                    ' -90.
                    Addline1(-150, 90, -150, -90, "LA.BT", TagX, TagY)
                    Addline1(0, 90, 0, -90, "LA.BT", TagX, TagY)
                    Addline1(100, 90, 100, -90, "LA.BT", TagX, TagY)
                    Addline1(705, 90, 705, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 125, 90, 705 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345, 90, 705 + 345, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125, 90, 705 + 345 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125, 90, 705 + 345 + 125 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220, 90, 705 + 345 + 125 + 125 + 220, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220 + 220, 90, 705 + 345 + 125 + 125 + 220 + 220, -90, "LA.BT", TagX, TagY)

                    ' Sodong counts rule levels. With 2, the loop draws one inner rule at y = 0,
                    ' leaving the -150 to 0 and 100 to 705 columns undivided, and the line after
                    ' the loop closes the block at y = -90.
                    Dim Sodong As Decimal = 2

                    For J1 As Decimal = 0 To Sodong - 2 Step 1
                        Addline1(0, -90 * J1, 100, -90 * J1, "LA.BT", TagX, TagY)
                        Addline1(705, -90 * J1, 705 + 345 + 125 + 125 + 220 + 220, -90 * J1, "LA.BT", TagX, TagY)
                    Next
                    Addline1(-150, -90 * (Sodong - 1), 705 + 345 + 125 + 125 + 220 + 220, -90 * (Sodong - 1), "LA.BT", TagX, TagY)

                    ' The group name goes into the undivided left column at offset (-60, -70),
                    ' with 90 passed as the rotation.
                    AddTextok(-60, -70, "LT-" & k & "(SL:" & Soluong_lt & ")", 25, "LA.TEXT", 0.7, 90, TagX, TagY)

                    'Ton Thep doc
                    '1
                    Dim Y31 As Decimal = ChieuDay_Lt
                    Dim w1 As Decimal = 0.00000616537558266997D
                    ' The mark-1 bar length reduces to Llto - 50; for example, Llto = 2000 gives
                    ' 1950.
                    Dim Chieudai_Thep_Dai1 As Decimal = (Chieudai_Thep_Dai + 2 * NgamTuong - 50)


                    Dim Phi_Thep As Decimal = Fi1
                    Dim chieu_dai_t1 As Decimal = Chieudai_Thep_Dai1
                    Dim sl_thep1 As Decimal = SL1
                    Dim chieu_dai_tong1 As Decimal = sl_thep1 * Y31
                    Dim he_so_au1 As Decimal = w1
                    Dim cdo1 As Decimal = chieu_dai_t1 * chieu_dai_tong1
                    Dim tl1 As Decimal = Round(cdo1 * he_so_au1 * Phi_Thep ^ 2, 3)


                    ' The mark-1 row sits at TagY. Length, diameter Fi1, SL1 bars per member and
                    ' the member count Y31 are passed separately, so the row receives both counts
                    ' rather than their product.
                    Add_TK_Type1_Ex_MD(TagX, TagY, 1, chieu_dai_t1, Phi_Thep, sl_thep1, Y31)

                    If (SL1 = 4 Or SL1 = 6 Or SL1 = 8) Then

                        ' For the closed stirrup, the inner height is H1 - 50 and the width B1 -
                        ' 50, with 60 passed as the hook. The cut length adds 120 to the
                        ' perimeter: B1 = 220 and H1 = 300 give (250 + 170) * 2 + 120 = 960.
                        Dim Cdai_t2 As Decimal = (H1 - 2 * VesatvBo)
                        Dim Rong_t2 As Decimal = (B1 - 2 * VesatvBo)
                        Dim Moc_t2 As Decimal = 60

                        Dim Phi_Thep2 As Decimal = Fi2
                        Dim chieu_dai_t2 As Decimal = (Cdai_t2 + Rong_t2) * 2 + 120
                        ' Stirrups per member are Round(bar length / A2) + 1, where Round on
                        ' Decimal rounds halves to even. So 1950 / 150 = 13 gives 14, and 1450 /
                        ' 100 = 14.5 rounds to 14, giving 15. With A2 = 0 the division fails, and
                        ' the statement is skipped instead of ending the command.
                        Dim So_Dai As Decimal = Round(Chieudai_Thep_Dai1 / A2, 0) + 1
                        Dim chieu_dai_tong2 As Decimal = (So_Dai * Y31)

                        Dim cdo2 As Decimal = chieu_dai_t2 * chieu_dai_tong2
                        Dim tl2 As Decimal = Round(cdo2 * he_so_au1 * Phi_Thep2 ^ 2, 3)

                        ' The mark-2 row goes one row down, at TagY - 90.
                        Add_TK_Type13_Ex_MD(TagX, TagY - 90, 2, Cdai_t2, Rong_t2, Moc_t2, Phi_Thep2, So_Dai, Y31)

                    Else
                        'add thep doc them neu can
                        If (SL1 = 2 Or SL1 = 3) Then

                            ' For the open stirrup used with two or three bars, the length is the
                            ' straight width B1 - 50 plus two hooks of 60; for example, B1 = 220
                            ' gives 170 + 120 = 290. Its count uses the same formula as the closed
                            ' stirrup.
                            Dim Rong_t2 As Decimal = (B1 - 2 * VesatvBo)
                            Dim Moc_t2 As Decimal = 60
                            Dim Phi_Thep2 As Decimal = Fi2
                            Dim chieu_dai_t2 As Decimal = (Rong_t2 + 2 * Moc_t2)

                            Dim So_Dai As Decimal = Round(Chieudai_Thep_Dai1 / A2, 0) + 1
                            Dim chieu_dai_tong2 As Decimal = (So_Dai * Y31)

                            Dim cdo2 As Decimal = chieu_dai_t2 * chieu_dai_tong2
                            Dim tl2 As Decimal = Round(cdo2 * he_so_au1 * Phi_Thep2 ^ 2, 3)

                            Add_TK_Type3333_Ex(TagX, TagY - 90, 2, Rong_t2, Moc_t2, Phi_Thep2, So_Dai, Y31)
                        End If

                    End If

                    'Thep ngang tang
                    '3
                    Dim ChieuDaiTh2 As Decimal = (B1 + B2 - 2 * VesatvBo)
                    Dim Dap_ung_ngang As Decimal = H2 - VesatvBo
                    Dim Phi_Thep3 As Decimal = Fi3

                    Dim ChieuDaiThepd2 As Decimal = ChieuDaiTh2 + Dap_ung_ngang

                    Dim So_Dai2 As Decimal = Round((Chieudai_Thep_Dai - 50) / A3, 0) + 1
                    Dim chieu_dai_tong3 As Decimal = (So_Dai2 * Y31)

                    Dim cdo3 As Decimal = ChieuDaiThepd2 * chieu_dai_tong3
                    Dim tl3 As Decimal = Round(cdo3 * he_so_au1 * Phi_Thep3 ^ 2, 3)

                    '4
                    Dim ChieuDai4 As Decimal = Chieudai_Thep_Dai - 50
                    Dim Phi_Thep4 As Decimal = Fi4
                    Dim chieu_dai_t4 As Decimal = ChieuDai4
                    Dim So_Dai4 As Decimal = Round(B2 / A4, 0) + 1
                    Dim chieu_dai_tong4 As Decimal = So_Dai4 * Y31
                    Dim cdo4 As Decimal = chieu_dai_t4 * chieu_dai_tong4
                    Dim tl4 As Decimal = Round(cdo4 * he_so_au1 * Phi_Thep4 ^ 2, 3)

                    'Ghi ten lanh to tai vi tri
                    Dim Xtam As Decimal = P1X / 2 + P2X / 2
                    Dim Ytam As Decimal = P1Y / 2 + P2Y / 2
                    ' The label rotation is the direction of the group's first member, start to
                    ' end, as an Atan2 angle in radians. It is passed through
                    ' Xoay_Goc_Ve_Chuan_Quy_Uoc_LT and shared by every label of the group.
                    Dim GocXoay As Decimal = Atan2(P2Y - P1Y, P2X - P1X)
                    GocXoay = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(GocXoay)
                    Dim KcText As Decimal = 1.5
                    Xtam = Xtam - KcText * Sin(GocXoay)
                    Ytam = Ytam + KcText * Cos(GocXoay)
                    Dim ChieuCao_Text As Decimal = 150
                    ' One label per recorded midpoint, so the number of labels equals the member
                    ' count. Each label sits 100 left of and 100 above its midpoint, with text
                    ' height 150.
                    For Each Pnt As Point3d In Thong_Ke_List_LT(k).Point3dCollection
                        Add_Text_M_SMText_LT_with_Height_Rotation1(New Decimal(Pnt.X - 100), New Decimal(Pnt.Y + 100), "LT-" & k, ChieuCao_Text, GocXoay)
                    Next


                    '******2--Lanh to dai dung
                ElseIf (Loai_LT = 2) Then
                    ' Type 2 shares the outline, mark-2 label, dimensions, level mark, title and
                    ' table rules with type 1. Only the bar arrangement and the mark-2 shape
                    ' differ.
                    If (cob_tuong_xay.Checked = True) Then
                        Addline1(0, -100, 0, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                        Addline1(0, 0, B1, 0, "LA.BT", XX, YY) 'Cao do san
                        Addline1(B1, -100, B1, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                        Addline1(0, H1, B1, H1, "LA.BT", XX, YY)
                        AddPolyline6(XX - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100) - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100) + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100), XX + B1 + New Decimal(25), YY - New Decimal(100), "LA.KHAC", 0)

                        AddPolyline6(XX - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1 - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1 + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1, XX + B1 + New Decimal(25), YY + New Decimal(150) + H1, "LA.KHAC", 0)

                    ElseIf cob_tuong_xay.Checked = False Then
                        Addline1(0, 0, 0, H1 + 0, "LA.BT", XX, YY) 'cao do san
                        Addline1(0, 0, B1, 0, "LA.BT", XX, YY) 'Cao do san
                        Addline1(B1, 0, B1, H1 + 0, "LA.BT", XX, YY) 'cao do san
                        Addline1(0, H1, B1, H1, "LA.BT", XX, YY)
                    End If
                    ''Leader
                    AddLeader3(XX + VesatvBo, YY + H1 - 100 + VesatvBo, XX - 250, YY + H1 - 100 + VesatvBo, XX - 250, YY + H1 - 100 + VesatvBo, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX - 250 - 50, YY + H1 - 100 + VesatvBo, 50, "LA.DIM")
                    'text
                    Addtext(XX - 250, YY + H1 - 100 + VesatvBo + 15, 62, "%%C" & Fi2 & "a" & A2, "LA.TEXT", 0.7)
                    Addtext(XX - 310, YY + H1 - 100 + VesatvBo - 25, 62, "2", "LA.TEXT", 0.7)

                    'Thep doc
                    Dim Cao_Hatch As Integer = H1 - 84
                    ' The bars form one vertical column at x = B1 / 2, going down from H1 - 42.
                    ' The counts are 0 and SL1, and the spans are 0 across and -(H1 - 84) down,
                    ' the transpose of the type-1 single-row call.
                    Hacth_Array2(B1 / 2, H1 - 42, 11, "LA.TC", "LA.TC", 0, SL1, 0, -Cao_Hatch, XX, YY)

                    ' Both lines run from the top and bottom bars of the column to the mark-1
                    ' label point at (B1 + 80, H1 + 100).
                    Addline1(B1 / 2, H1 - 42, B1 + 80, H1 + 100, "LA.KHAC", XX, YY)
                    Addline1(B1 / 2, 42, B1 + 80, H1 + 100, "LA.KHAC", XX, YY)

                    'Leader
                    AddLeader3(XX + B1 + 80, YY + H1 + 100, XX + B1 + 80, YY + H1 + 100, XX + B1 + 80 + 170, YY + H1 + 100, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX + B1 + 80 + 170 + 50, YY + H1 + 100, 50, "LA.DIM")
                    'text
                    Addtext(XX + B1 + 80, YY + 15 + H1 + 100, 62, SL1 & "%%C" & Fi1, "LA.TEXT", 0.7)
                    Addtext(XX + B1 + 80 + 170 + 45, YY - 25 + H1 + 100, 62, "1", "LA.TEXT", 0.7)

                    ' VeDaiMOC_Dung receives the vertical centre line, (B1 / 2, H1) to (B1 / 2,
                    ' 0), with 2 and 25. The next line runs at H1 - 75 from x = 25 to just past
                    ' the centre line.
                    VeDaiMOC_Dung(B1 / 2, H1, B1 / 2, 0, "LA.TD", 2, 25, XX, YY)
                    Addline1(VesatvBo, H1 - VesatvBo - 50, B1 / 2 + 17, H1 - VesatvBo - 50, "LA.KHAC", XX, YY)

                    AddDim(XX + B1 + 100, YY + H1, XX + B1 + 100, YY, XX + B1 + 200, pt.Y, 90)
                    AddDim(XX, YY - 100, XX + B1, YY - 100, XX, YY - 200, 0)

                    mdl_steel.KhoiTao("CAODO")
                    Insert_Blog(New Point3d(XX + B1 + 200, YY + 0, 0), "CAODO")
                    Addtext(XX + B1 + 200 + 150, YY + 0 + 65, 62, "+" & CDo / 1000, "LA.TEXT", 0.7)

                    Addtext(XX - 170, YY - 350, 62, "%%uLANH TÔ LT-" & k & "(SL: " & Soluong_lt & ")", "LA.TEXT", 0.7)

                    Dim TagX As Decimal = New Decimal(pt.X + 250 + 600 + 1500)
                    Dim TagY As Decimal = New Decimal(pt.Y + 2000 - (Index * 180) - 1730)
                    Dim TagY1 As Decimal = New Decimal(pt.Y + 2000 - 180 - 1730)

                    NewProject("TIEUDE.BTKD", "Data\Template.dwg")

                    Insert_Block1(-150, 440, "TIEUDE.BTKD", TagX, TagY1)

                    Addline1(-150, 90, -150, -90, "LA.BT", TagX, TagY)
                    Addline1(0, 90, 0, -90, "LA.BT", TagX, TagY)
                    Addline1(100, 90, 100, -90, "LA.BT", TagX, TagY)
                    Addline1(705, 90, 705, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 125, 90, 705 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345, 90, 705 + 345, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125, 90, 705 + 345 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125, 90, 705 + 345 + 125 + 125, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220, 90, 705 + 345 + 125 + 125 + 220, -90, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220 + 220, 90, 705 + 345 + 125 + 125 + 220 + 220, -90, "LA.BT", TagX, TagY)

                    Dim Sodong As Decimal = 2

                    For J1 As Decimal = 0 To Sodong - 2 Step 1
                        Addline1(0, -90 * J1, 100, -90 * J1, "LA.BT", TagX, TagY)
                        Addline1(705, -90 * J1, 705 + 345 + 125 + 125 + 220 + 220, -90 * J1, "LA.BT", TagX, TagY)
                    Next
                    Addline1(-150, -90 * (Sodong - 1), 705 + 345 + 125 + 125 + 220 + 220, -90 * (Sodong - 1), "LA.BT", TagX, TagY)

                    AddTextok(-60, -70, "LT-" & k & "(SL:" & Soluong_lt & ")", 25, "LA.TEXT", 0.7, 90, TagX, TagY)

                    'Ton Thep doc
                    '1
                    Dim Y31 As Decimal = ChieuDay_Lt
                    Dim w1 As Decimal = 0.00000616537558266997D
                    Dim Chieudai_Thep_Dai1 As Decimal = (Chieudai_Thep_Dai + 2 * NgamTuong - 50)

                    Dim Phi_Thep As Decimal = Fi1
                    Dim chieu_dai_t1 As Decimal = Chieudai_Thep_Dai1
                    Dim sl_thep1 As Decimal = SL1
                    Dim chieu_dai_tong1 As Decimal = sl_thep1 * Y31
                    Dim he_so_au1 As Decimal = w1
                    Dim cdo1 As Decimal = chieu_dai_t1 * chieu_dai_tong1
                    Dim tl1 As Decimal = Round(cdo1 * he_so_au1 * Phi_Thep ^ 2, 3)

                    Add_TK_Type1_Ex_MD(TagX, TagY, 1, chieu_dai_t1, Phi_Thep, sl_thep1, Y31)

                    '2
                    Dim Rong_t2 As Decimal = (H1 - 2 * VesatvBo)
                    ' Here the mark-2 bar spans the height: H1 - 50 plus two hooks of 60, so H1 =
                    ' 300 gives 250 + 120 = 370. Type 2 always adds this row, whatever SL1 is.
                    Dim Moc_t2 As Decimal = 60
                    Dim Phi_Thep2 As Decimal = Fi2
                    Dim chieu_dai_t2 As Decimal = (Rong_t2 + 2 * Moc_t2)

                    Dim So_Dai As Decimal = Round(Chieudai_Thep_Dai1 / A2, 0) + 1
                    Dim chieu_dai_tong2 As Decimal = (So_Dai * Y31)

                    Dim cdo2 As Decimal = chieu_dai_t2 * chieu_dai_tong2
                    Dim tl2 As Decimal = Round(cdo2 * he_so_au1 * Phi_Thep2 ^ 2, 3)

                    ' Written with the same row function as the type-1 open stirrup, at TagY - 90.
                    Add_TK_Type3333_Ex(TagX, TagY - 90, 2, Rong_t2, Moc_t2, Phi_Thep2, So_Dai, Y31)

                    'Ghi ten lanh to tai vi tri
                    Dim Xtam As Decimal = P1X / 2 + P2X / 2
                    Dim Ytam As Decimal = P1Y / 2 + P2Y / 2
                    Dim GocXoay As Decimal = Atan2(P2Y - P1Y, P2X - P1X)
                    GocXoay = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(GocXoay)
                    Dim KcText As Decimal = 1.5
                    Xtam = Xtam - KcText * Sin(GocXoay)
                    Ytam = Ytam + KcText * Cos(GocXoay)
                    Dim ChieuCao_Text As Decimal = 150
                    For Each Pnt As Point3d In Thong_Ke_List_LT(k).Point3dCollection
                        Add_Text_M_SMText_LT_with_Height_Rotation1(New Decimal(Pnt.X - 100), New Decimal(Pnt.Y + 100), "LT-" & k, ChieuCao_Text, GocXoay)
                    Next


                    '******3--O vang
                ElseIf (Loai_LT = 3) Then
                    ' The type-3 outline is stepped. The B1-wide part runs the full H1, and a
                    ' B2-wide projection of depth H2 extends from its top right. The left side,
                    ' and the right side below the projection, extend 100 below; both sides of the
                    ' B1 part extend 150 above. cob_tuong_xay is not consulted.
                    Addline1(0, -100, 0, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                    Addline1(0, 0, B1, 0, "LA.BT", XX, YY) 'Cao do san
                    Addline1(B1, -100, B1, H1 - H2, "LA.BT", XX, YY) 'Ngam Tuong
                    Addline1(B1, H1 - H2, B1 + B2, H1 - H2, "LA.BT", XX, YY) 'Vat ra
                    Addline1(B1 + B2, H1 - H2, B1 + B2, H1, "LA.BT", XX, YY) 'Vat len tren
                    Addline1(0, H1, B1 + B2, H1, "LA.BT", XX, YY) 'Cao do san
                    Addline1(B1, H1, B1, H1 + 150, "LA.BT", XX, YY) 'Ngam Tuong
                    AddPolyline6(XX - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100), XX + B1 / 2 - New Decimal(25), YY - New Decimal(100) - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100) + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY - New Decimal(100), XX + B1 + New Decimal(25), YY - New Decimal(100), "LA.KHAC", 0)

                    AddPolyline6(XX - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1, XX + B1 / 2 - New Decimal(25), YY + New Decimal(150) + H1 - New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1 + New Decimal(25), XX + B1 / 2 + New Decimal(25), YY + New Decimal(150) + H1, XX + B1 + New Decimal(25), YY + New Decimal(150) + H1, "LA.KHAC", 0)

                    ' The mark-3 bar runs along the top, 25 below the surface, from x = 50 to the
                    ' projection's far end, then down to 25 above the projection's underside. With
                    ' B1 = 220, B2 = 600, H1 = 300 and H2 = 100 it runs (50,275) to (795,275) to
                    ' (795,225).
                    Addline1(2 * VesatvBo, H1 - VesatvBo, B1 + B2 - VesatvBo, H1 - VesatvBo, "LA.TD", XX, YY)
                    Addline1(B1 + B2 - VesatvBo, H1 - VesatvBo, B1 + B2 - VesatvBo, H1 - H2 + VesatvBo, "LA.TD", XX, YY)

                    ' The mark-4 bars in the projection are spread over B2 - 80, starting at x =
                    ' B1 + 40. Their count is Round((B2 - 80) / A4 + 1) and their spacing is
                    ' kcach. Example with B2 = 600 and A4 = 200: 3.6 rounds to 4 bars, and kcach =
                    ' 520 / 3 = 173.33. If the count rounds to 1, the spacing divides by zero and
                    ' that statement is skipped.
                    Dim sovong2 As Decimal = Round((B2 - 80) / A4 + 1, 0)
                    Dim kcach As Decimal = (B2 - 80) / (sovong2 - 1)
                    Dim Cdai_Hatch As Decimal = B2 - 80

                    Hacth_Array2(40 + B1, H1 - 42, 11, "LA.TC", "LA.TC", sovong2, 0, Cdai_Hatch, 0, XX, YY)

                    ' The mark-2 label here starts at the projection's underside level, H1 - H2 +
                    ' 25, instead of H1 - 75.
                    AddLeader3(XX + VesatvBo, YY + H1 - H2 + VesatvBo, XX - 250, YY + H1 - H2 + VesatvBo, XX - 250, YY + H1 - H2 + VesatvBo, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX - 250 - 50, YY + H1 - H2 + VesatvBo, 50, "LA.DIM")
                    'text
                    Addtext(XX - 250, YY + H1 - H2 + VesatvBo + 15, 62, "%%C" & Fi2 & "a" & A2, "LA.TEXT", 0.7)
                    Addtext(XX - 310, YY + H1 - H2 + VesatvBo - 25, 62, "2", "LA.TEXT", 0.7)

                    ' Two leaders for mark 4 start at the second and third bars in the projection,
                    ' x = B1 + 40 + kcach and B1 + 40 + 2 * kcach, and meet at (B1 + 300, H1 +
                    ' 70).
                    AddLeader3(XX + 40 + B1 + kcach, YY + H1 - 42, XX + B1 + 300, YY + H1 + 70, XX + B1 + 100, YY + H1 + 70, "LA.DIM")
                    AddLeader3(XX + 40 + B1 + 2 * kcach, YY + H1 - 42, XX + B1 + 300, YY + H1 + 70, XX + B1 + 100, YY + H1 + 70, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX + B1 + 50, YY + H1 + 70, 50, "LA.DIM")
                    'text
                    Addtext(XX + B1 + 100, YY + H1 + 70 + 15, 62, "%%C" & Fi4 & "a" & A4, "LA.TEXT", 0.7)
                    Addtext(XX + B1 + 40, YY + H1 + 70 - 25, 62, "4", "LA.TEXT", 0.7)

                    'Leader
                    AddLeader3(XX + B1 + B2 - 90, YY + H1 - 25, XX + B1 + B2 - 90, YY + H1 + 70, XX + B1 + B2 + 160, YY + H1 + 70, "LA.DIM")
                    'Leader o tron - vong
                    AddCircle(XX + B1 + B2 + 160 + 50, YY + H1 + 70, 50, "LA.DIM")
                    'text
                    Addtext(XX + B1 + B2 - 90, YY + H1 + 70 + 15, 62, "%%C" & Fi3 & "a" & A3, "LA.TEXT", 0.7)
                    Addtext(XX + B1 + B2 + 160 + 35, YY + H1 + 70 - 25, 62, "3", "LA.TEXT", 0.7)

                    ' The B1 part's bars and stirrup repeat the type-1 drawing code, but the
                    ' mark-1 label here is placed at the section's bottom level (y = 0) instead of
                    ' H1 + 100.
                    If (SL1 = 4 Or SL1 = 6 Or SL1 = 8) Then
                        Dim Rong_Hatch As Integer = B1 - 84
                        Dim Cao_Hatch As Integer = -(H1 - 84)
                        Hacth_Array2(42, H1 - 42, 11, "LA.TC", "LA.TC", SL1 / 2, 2, Rong_Hatch, Cao_Hatch, XX, YY)

                        '***Ve thep dai
                        Dim x1 As Double = VesatvBo
                        Dim y1 As Double = 2 * VesatvBo
                        Dim x2 As Double = VesatvBo
                        Dim y2 As Double = H1 - 2 * VesatvBo
                        Dim x3 As Double = 2 * VesatvBo
                        Dim y3 As Double = H1 - VesatvBo
                        Dim x4 As Double = B1 - 2 * VesatvBo
                        Dim y4 As Double = H1 - VesatvBo
                        Dim x5 As Double = B1 - VesatvBo
                        Dim y5 As Double = H1 - 2 * VesatvBo
                        Dim x6 As Double = B1 - VesatvBo
                        Dim y6 As Double = 2 * VesatvBo
                        Dim x7 As Double = B1 - 2 * VesatvBo
                        Dim y7 As Double = VesatvBo
                        Dim x8 As Double = 2 * VesatvBo
                        Dim y8 As Double = VesatvBo
                        AddPolylinedai(XX + x1, YY + y1, XX + x2, YY + y2, XX + x3, YY + y3, XX + x4, YY + y4, XX + x5, YY + y5, XX + x6, YY + y6, XX + x7, YY + y7, XX + x8, YY + y8, "LA.TD", 0, -(VesatvBo / 3.4142) / (VesatvBo / 1.4142))

                        Addline1(42, 42, B1 - 42, H1 - 42, "LA.KHAC", XX, YY)  '135 do
                        Addline1(42, H1 - 42, B1 - 42, 42, "LA.KHAC", XX, YY)

                        AddLeader3(XX + B1 / 2, YY + H1 / 2, XX + B1 + 80, YY, XX + B1 + 80 + 170, YY, "LA.DIM")
                        'Leader o tron - vong
                        AddCircle(XX + B1 + 80 + 170 + 50, YY, 50, "LA.DIM")
                        'text
                        Addtext(XX + B1 + 80, YY + 15, 62, SL1 & "%%C" & Fi1, "LA.TEXT", 0.7)
                        Addtext(XX + B1 + 80 + 170 + 45, YY - 25, 62, "1", "LA.TEXT", 0.7)

                    ElseIf (SL1 = 2 Or SL1 = 3) Then
                        Dim Rong_Hatch As Integer = B1 - 84
                        Hacth_Array2(42, H1 - 42, 11, "LA.TC", "LA.TC", SL1, 0, Rong_Hatch, 0, XX, YY)

                        Addline1(42, H1 - 42, B1 + 80, 0, "LA.KHAC", XX, YY)
                        Addline1(B1 - 42, H1 - 42, B1 + 80, 0, "LA.KHAC", XX, YY)

                        AddLeader3(XX + B1 + 80, YY, XX + B1 + 80, YY, XX + B1 + 80 + 170, YY, "LA.DIM")
                        'Leader o tron - vong
                        AddCircle(XX + B1 + 80 + 170 + 50, YY, 50, "LA.DIM")
                        'text
                        Addtext(XX + B1 + 80, YY + 15, 62, SL1 & "%%C" & Fi1, "LA.TEXT", 0.7)
                        Addtext(XX + B1 + 80 + 170 + 45, YY - 25, 62, "1", "LA.TEXT", 0.7)

                        VeDaiMOC(0, H1, B1, H1, "LA.TD", 2, 25, XX, YY)
                        Addline1(VesatvBo, H1 - VesatvBo - 50, VesatvBo + 50, H1 - VesatvBo - 50, "LA.KHAC", XX, YY)
                        Addline1(VesatvBo + 50, H1 - VesatvBo, VesatvBo + 50, H1 - VesatvBo - 50, "LA.KHAC", XX, YY)
                    End If

                    ' Three vertical dimensions at x = B1 + B2 + 120 give H2, then H1 - H2, then
                    ' the full H1, the last placed further out at B1 + B2 + 370. Two horizontal
                    ' dimensions at y = -170 give B1 and B2.
                    AddDim(XX + B1 + B2 + 120, YY + H1, XX + B1 + B2 + 120, YY + H1 - H2, XX + B1 + B2 + 220, pt.Y, 90)
                    AddDim(XX + B1 + B2 + 120, YY + H1 - H2, XX + B1 + B2 + 120, YY, XX + B1 + B2 + 220, pt.Y, 90)
                    AddDim(XX + B1 + B2 + 120, YY + H1, XX + B1 + B2 + 120, YY, XX + B1 + B2 + 370, pt.Y, 90)
                    AddDim(XX, YY - 170, XX + B1, YY - 170, XX, YY - 270, 0)
                    AddDim(XX + B1, YY - 170, XX + B1 + B2, YY - 170, XX, YY - 270, 0)

                    mdl_steel.KhoiTao("CAODO")
                    ' The level mark goes at the top right of the projection, (B1 + B2 + 320, H1),
                    ' not at the bottom corner as in types 1 and 2.
                    Insert_Blog(New Point3d(XX + B1 + B2 + 320, YY + H1, 0), "CAODO")
                    ' As in types 1 and 2, CDo is printed divided by 1000.
                    Addtext(XX + B1 + B2 + 320 + 150, YY + H1 + 65, 62, "+" & CDo / 1000, "LA.TEXT", 0.7)
                    ' The title uses the LOV- prefix and shows no member count.
                    Addtext(XX + 200, YY - 420, 62, "%%uÔ VĂNG LOV-" & k, "LA.TEXT", 0.7)

                    Dim TagX As Decimal = New Decimal(pt.X + 250 + 600 + 1500)
                    Dim TagY As Decimal = New Decimal(pt.Y + 2000 - (Index * 180) - 1730)
                    Dim TagY1 As Decimal = New Decimal(pt.Y + 2000 - 180 - 1730)
                    ' This extra step is needed because the type-3 block has four rows (+90 to
                    ' -270), twice the height of a type-1 or type-2 block. Example: a type-1 group
                    ' at Index 1 spans pt.Y + 180 to pt.Y. A type-3 group next, at Index 2, spans
                    ' pt.Y to pt.Y - 360. The following group, at Index 4, starts at pt.Y - 360.
                    Index += 1

                    NewProject("TIEUDE.BTKD", "Data\Template.dwg")

                    Insert_Block1(-150, 440, "TIEUDE.BTKD", TagX, TagY1)

                    ' The vertical rules run down to -270 to cover all four rows.
                    Addline1(-150, 90, -150, -270, "LA.BT", TagX, TagY)
                    Addline1(0, 90, 0, -270, "LA.BT", TagX, TagY)
                    Addline1(100, 90, 100, -270, "LA.BT", TagX, TagY)
                    Addline1(705, 90, 705, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 125, 90, 705 + 125, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 345, 90, 705 + 345, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125, 90, 705 + 345 + 125, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125, 90, 705 + 345 + 125 + 125, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220, 90, 705 + 345 + 125 + 125 + 220, -270, "LA.BT", TagX, TagY)
                    Addline1(705 + 345 + 125 + 125 + 220 + 220, 90, 705 + 345 + 125 + 125 + 220 + 220, -270, "LA.BT", TagX, TagY)

                    ' With four levels, the loop draws inner rules at 0, -90 and -180, and the
                    ' line after the loop closes the block at -270.
                    Dim Sodong As Decimal = 4

                    For J1 As Decimal = 0 To Sodong - 2 Step 1
                        Addline1(0, -90 * J1, 100, -90 * J1, "LA.BT", TagX, TagY)
                        Addline1(705, -90 * J1, 705 + 345 + 125 + 125 + 220 + 220, -90 * J1, "LA.BT", TagX, TagY)
                    Next
                    Addline1(-150, -90 * (Sodong - 1), 705 + 345 + 125 + 125 + 220 + 220, -90 * (Sodong - 1), "LA.BT", TagX, TagY)

                    AddTextok(-60, -180, "LOV-" & k, 25, "LA.TEXT", 0.7, 90, TagX, TagY)

                    'Ton Thep doc
                    '1
                    Dim Y31 As Decimal = ChieuDay_Lt
                    Dim w1 As Decimal = 0.00000616537558266997D
                    ' The mark-1 and mark-2 rows are worked out exactly as in type 1, with the B1
                    ' part treated as a type-1 section.
                    Dim Chieudai_Thep_Dai1 As Decimal = (Chieudai_Thep_Dai + 2 * NgamTuong - 50)

                    Dim Phi_Thep As Decimal = Fi1
                    Dim chieu_dai_t1 As Decimal = Chieudai_Thep_Dai1
                    Dim sl_thep1 As Decimal = SL1
                    Dim chieu_dai_tong1 As Decimal = sl_thep1 * Y31
                    Dim he_so_au1 As Decimal = w1
                    Dim cdo1 As Decimal = chieu_dai_t1 * chieu_dai_tong1
                    Dim tl1 As Decimal = Round(cdo1 * he_so_au1 * Phi_Thep ^ 2, 3)

                    Add_TK_Type1_Ex_MD(TagX, TagY, 1, chieu_dai_t1, Phi_Thep, sl_thep1, Y31)

                    If (SL1 = 4 Or SL1 = 6 Or SL1 = 8) Then

                        Dim Cdai_t2 As Decimal = (H1 - 2 * VesatvBo)
                        Dim Rong_t2 As Decimal = (B1 - 2 * VesatvBo)
                        Dim Moc_t2 As Decimal = 60

                        Dim Phi_Thep2 As Decimal = Fi2
                        Dim chieu_dai_t2 As Decimal = (Cdai_t2 + Rong_t2) * 2 + 120
                        Dim So_Dai As Decimal = Round(Chieudai_Thep_Dai1 / A2, 0) + 1
                        Dim chieu_dai_tong2 As Decimal = (So_Dai * Y31)

                        Dim cdo2 As Decimal = chieu_dai_t2 * chieu_dai_tong2
                        Dim tl2 As Decimal = Round(cdo2 * he_so_au1 * Phi_Thep2 ^ 2, 3)

                        Add_TK_Type13_Ex_MD(TagX, TagY - 90, 2, Cdai_t2, Rong_t2, Moc_t2, Phi_Thep2, So_Dai, Y31)

                    Else
                        If (SL1 = 2 Or SL1 = 3) Then

                            Dim Rong_t2 As Decimal = (B1 - 2 * VesatvBo)
                            Dim Moc_t2 As Decimal = 60
                            Dim Phi_Thep2 As Decimal = Fi2
                            Dim chieu_dai_t2 As Decimal = (Rong_t2 + 2 * Moc_t2)

                            Dim So_Dai As Decimal = Round(Chieudai_Thep_Dai1 / A2, 0) + 1
                            Dim chieu_dai_tong2 As Decimal = (So_Dai * Y31)

                            Dim cdo2 As Decimal = chieu_dai_t2 * chieu_dai_tong2
                            Dim tl2 As Decimal = Round(cdo2 * he_so_au1 * Phi_Thep2 ^ 2, 3)

                            Add_TK_Type3333_Ex(TagX, TagY - 90, 2, Rong_t2, Moc_t2, Phi_Thep2, So_Dai, Y31)
                        End If

                    End If

                    'Thep ngang tang
                    '3
                    Dim ChieuDaiTh2 As Decimal = (B1 + B2 - 2 * VesatvBo)
                    ' The mark-3 bar has legs H2 - 25 and B1 + B2 - 50; H2 = 100 with B1 + B2 =
                    ' 820 gives 75 and 770, for a length of 845.
                    Dim Dap_ung_ngang As Decimal = H2 - VesatvBo
                    Dim Phi_Thep3 As Decimal = Fi3

                    Dim ChieuDaiThepd2 As Decimal = ChieuDaiTh2 + Dap_ung_ngang

                    ' The mark-3 count per member is Round((Llto - 2 * NgamTuong - 50) / A3) + 1.
                    ' Example: Llto = 2000, NgamTuong = 200 and A3 = 200 give 1550 / 200 = 7.75,
                    ' which rounds to 8, giving 9.
                    Dim So_Dai2 As Decimal = Round((Chieudai_Thep_Dai - 50) / A3, 0) + 1
                    Dim chieu_dai_tong3 As Decimal = (So_Dai2 * Y31)

                    Dim cdo3 As Decimal = ChieuDaiThepd2 * chieu_dai_tong3
                    Dim tl3 As Decimal = Round(cdo3 * he_so_au1 * Phi_Thep3 ^ 2, 3)

                    ' The mark-3 row goes at TagY - 180, the third row of the block. The two leg
                    ' lengths are passed separately, with the count and the member count.
                    Add_TK_Type5_Ex_MD(TagX, TagY - 180, 3, Dap_ung_ngang, ChieuDaiTh2, Phi_Thep3, So_Dai2, Y31)

                    '4
                    Dim ChieuDai4 As Decimal = Chieudai_Thep_Dai + 2 * NgamTuong - 50
                    ' Like mark 1, the mark-4 bars run the full Llto - 50.
                    Dim Phi_Thep4 As Decimal = Fi4
                    Dim chieu_dai_t4 As Decimal = ChieuDai4
                    ' The scheduled count Round(B2 / A4) + 1 is computed apart from the drawn
                    ' count sovong2, so the two can differ. B2 = 600 and A4 = 200 give 4 for both,
                    ' but B2 = 500 and A4 = 100 give 6 here and Round(5.2) = 5 drawn.
                    Dim So_Dai4 As Decimal = Round(B2 / A4, 0) + 1
                    Dim chieu_dai_tong4 As Decimal = So_Dai4 * Y31
                    Dim cdo4 As Decimal = chieu_dai_t4 * chieu_dai_tong4
                    Dim tl4 As Decimal = Round(cdo4 * he_so_au1 * Phi_Thep4 ^ 2, 3)

                    ' The mark-4 row goes at TagY - 270, the fourth row of the block.
                    Add_TK_Type1_Ex_MD(TagX, TagY - 270, 4, chieu_dai_t4, Phi_Thep4, So_Dai4, Y31)

                    'Ghi ten o vang tai vi tri
                    Dim Xtam As Decimal = P1X / 2 + P2X / 2
                    Dim Ytam As Decimal = P1Y / 2 + P2Y / 2
                    ' The labels use the LOV- prefix but the same rotation, offsets and height as
                    ' types 1 and 2.
                    Dim GocXoay As Decimal = Atan2(P2Y - P1Y, P2X - P1X)
                    GocXoay = Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(GocXoay)
                    Dim KcText As Decimal = 1.5
                    Xtam = Xtam - KcText * Sin(GocXoay)
                    Ytam = Ytam + KcText * Cos(GocXoay)
                    Dim ChieuCao_Text As Decimal = 150
                    For Each Pnt As Point3d In Thong_Ke_List_LT(k).Point3dCollection
                        Add_Text_M_SMText_LT_with_Height_Rotation1(New Decimal(Pnt.X - 100), New Decimal(Pnt.Y + 100), "LOV-" & k, ChieuCao_Text, GocXoay)
                    Next
                End If

            Next
        End If

    End Sub

End Class
