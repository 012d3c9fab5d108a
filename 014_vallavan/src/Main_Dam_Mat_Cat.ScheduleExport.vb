' Collects beam section values stored as XData on selected Line entities and draws one schedule
' table for each distinct set of values. The single method first reads twenty-five XData
' applications per line inside a transaction that only opens objects for reading. It folds lines
' with identical values into entries of the class-level Thong_Ke_List_MCD array, counted by
' Thong_Ke_Num_MCD, and only then asks for an insertion point. Each stored group is then drawn as
' a band below that point through the class and module helpers for lines, text, blocks and table
' rows, and a section title is placed at the start point of the group's first line. The array and
' counter are shared by both phases, so grouping must finish before the drawing loop reads them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows

Partial Public Class Main_Dam_Mat_Cat
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads the beam dimensions stored as XData on each selected Line and groups lines whose
    ''' values all match. After the user picks a point, it draws one schedule table per group plus a
    ''' section title. A failing statement, such as a division by a zero stirrup spacing, ends the
    ''' command and its error is written on the command line.
    ''' </summary>
    Public Shared Sub XuatThongKe_MC_Dam()
        ' From here on, any failing statement, such as a division by a zero spacing in the count
        ' steps below, jumps to Loi_Xuat, and the rest of the command is skipped.
        On Error GoTo Loi_Xuat
        ' The editor comes from the active document, and the same document's database is read
        ' below.
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim prSso As PromptSelectionResult = ed.GetSelection()
        ' A cancelled or failed selection ends the command quietly, before the group counter is
        ' touched.
        If prSso.Status <> PromptStatus.OK Then Exit Sub
        Dim ss As SelectionSet = prSso.Value
        ' An empty set also returns before the counter is reset, so the previous run's count stays
        ' as it was.
        If ss.Count = 0 Then Exit Sub
        ' The counter is reset so each run starts with no groups; new entries are appended from
        ' index 1 upward, and earlier array contents are only overwritten as new groups are added.
        Thong_Ke_Num_MCD = 0
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core. _
                                  Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction is never committed, and all drawing happens after it is disposed.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim id As SelectedObject
            For Each id In ss
                Dim ent_temp = acTrans.GetObject(id.ObjectId, OpenMode.ForRead)
                Dim kk1 As String = ent_temp.GetType().Name
                ' Only entities whose runtime type name is exactly Line are read; every other
                ' selected object is skipped without error.
                If kk1 = "Line" Then
                    '----Khai Norlazo bien--
                    Dim eline As Line = ent_temp
                    ' This start point is local to the loop pass and is stored only when the line
                    ' starts a new group.
                    Dim pt As Point3d
                    pt = eline.StartPoint
                    ' All twenty-five values default to 0, so a line lacking an XData application
                    ' takes 0 for that value and groups with other lines whose value is also 0.
                    Dim L As Decimal = 0 'Chiều rộng bán dầm giữa
                    Dim H As Decimal = 0 'Chiều cao dầm giữa
                    Dim H1 As Decimal = 0 'Chiều cao bản giữa
                    Dim Hs As Decimal = 0 'chamfer top phải trái 
                    Dim H2 As Decimal = 0 'Chamfer  bottom  phải trái
                    Dim B As Decimal = 0 'Chiều rộng 2 bên
                    Dim B1 As Decimal = 0 'Chiều rộng bản dưới
                    Dim bv As Decimal = 0 'Bề dày bản dưới
                    Dim S1 As Decimal = 0
                    Dim S2 As Decimal = 0
                    Dim S3 As Decimal = 0
                    Dim S4 As Decimal = 0
                    Dim S5 As Decimal = 0
                    Dim S11 As Decimal = 0
                    Dim S22 As Decimal = 0
                    Dim S33 As Decimal = 0
                    Dim S44 As Decimal = 0
                    Dim S55 As Decimal = 0
                    Dim S555 As Decimal = 0
                    Dim S6 As Decimal = 0
                    Dim S66 As Decimal = 0
                    Dim S7 As Decimal = 0
                    Dim S77 As Decimal = 0
                    Dim name_dam As Decimal = 0
                    Dim sl_dam As Decimal = 0

                    '-----------------------------------------------

                    Dim obj = acTrans.GetObject(eline.ObjectId, OpenMode.ForRead)
                    '--1--
                    Dim rb1 As ResultBuffer = obj.GetXDataForApplication(XData_MCD1)
                    ' Each of the twenty-five blocks follows this pattern: a missing application
                    ' leaves the default, and if one application holds several 1070 entries, the
                    ' last one wins because the loop keeps assigning.
                    If (rb1 IsNot Nothing) Then
                        For Each tv As TypedValue In rb1
                            ' DXF group code 1070 marks a 16-bit integer in XData, so every value
                            ' read is a whole number; other entries in the buffer, such as the
                            ' application name, are ignored.
                            If (tv.TypeCode = 1070) Then
                                L = tv.Value
                            End If
                        Next
                    End If
                    '--2--
                    Dim rb2 As ResultBuffer = obj.GetXDataForApplication(XData_MCD2)
                    If (rb2 IsNot Nothing) Then
                        For Each tv As TypedValue In rb2
                            If (tv.TypeCode = 1070) Then
                                H = tv.Value
                            End If
                        Next
                    End If

                    '--3--
                    Dim rb3 As ResultBuffer = obj.GetXDataForApplication(XData_MCD3)
                    If (rb3 IsNot Nothing) Then
                        For Each tv As TypedValue In rb3
                            If (tv.TypeCode = 1070) Then
                                H1 = tv.Value
                            End If
                        Next
                    End If

                    '--4--
                    Dim rb4 As ResultBuffer = obj.GetXDataForApplication(XData_MCD4)
                    If (rb4 IsNot Nothing) Then
                        For Each tv As TypedValue In rb4
                            If (tv.TypeCode = 1070) Then
                                Hs = tv.Value
                            End If
                        Next
                    End If
                    '--5--
                    Dim rb5 As ResultBuffer = obj.GetXDataForApplication(XData_MCD5)
                    If (rb5 IsNot Nothing) Then
                        For Each tv As TypedValue In rb5
                            If (tv.TypeCode = 1070) Then
                                H2 = tv.Value
                            End If
                        Next
                    End If
                    '--6--
                    Dim rb6 As ResultBuffer = obj.GetXDataForApplication(XData_MCD6)
                    If (rb6 IsNot Nothing) Then
                        For Each tv As TypedValue In rb6
                            If (tv.TypeCode = 1070) Then
                                B = tv.Value
                            End If
                        Next
                    End If

                    '--7--
                    Dim rb7 As ResultBuffer = obj.GetXDataForApplication(XData_MCD7)
                    If (rb7 IsNot Nothing) Then
                        For Each tv As TypedValue In rb7
                            If (tv.TypeCode = 1070) Then
                                B1 = tv.Value
                            End If
                        Next
                    End If
                    '--8--
                    Dim rb8 As ResultBuffer = obj.GetXDataForApplication(XData_MCD8)
                    If (rb8 IsNot Nothing) Then
                        For Each tv As TypedValue In rb8
                            If (tv.TypeCode = 1070) Then
                                bv = tv.Value
                            End If
                        Next
                    End If
                    '--9--
                    Dim rb9 As ResultBuffer = obj.GetXDataForApplication(XData_MCD9)
                    If (rb9 IsNot Nothing) Then
                        For Each tv As TypedValue In rb9
                            If (tv.TypeCode = 1070) Then
                                S1 = tv.Value
                            End If
                        Next
                    End If
                    '--10--
                    Dim rb10 As ResultBuffer = obj.GetXDataForApplication(XData_MCD10)
                    If (rb10 IsNot Nothing) Then
                        For Each tv As TypedValue In rb10
                            If (tv.TypeCode = 1070) Then
                                S2 = tv.Value
                            End If
                        Next
                    End If
                    '--11--
                    Dim rb11 As ResultBuffer = obj.GetXDataForApplication(XData_MCD11)
                    If (rb11 IsNot Nothing) Then
                        For Each tv As TypedValue In rb11
                            If (tv.TypeCode = 1070) Then
                                S3 = tv.Value
                            End If
                        Next
                    End If
                    '--12--
                    Dim rb12 As ResultBuffer = obj.GetXDataForApplication(XData_MCD12)
                    If (rb12 IsNot Nothing) Then
                        For Each tv As TypedValue In rb12
                            If (tv.TypeCode = 1070) Then
                                S4 = tv.Value
                            End If
                        Next
                    End If
                    '--13--
                    Dim rb13 As ResultBuffer = obj.GetXDataForApplication(XData_MCD13)
                    If (rb13 IsNot Nothing) Then
                        For Each tv As TypedValue In rb13
                            If (tv.TypeCode = 1070) Then
                                S5 = tv.Value
                            End If
                        Next
                    End If
                    '--14--
                    Dim rb14 As ResultBuffer = obj.GetXDataForApplication(XData_MCD14)
                    If (rb14 IsNot Nothing) Then
                        For Each tv As TypedValue In rb14
                            If (tv.TypeCode = 1070) Then
                                S11 = tv.Value
                            End If
                        Next
                    End If
                    '--15--
                    Dim rb15 As ResultBuffer = obj.GetXDataForApplication(XData_MCD15)
                    If (rb15 IsNot Nothing) Then
                        For Each tv As TypedValue In rb15
                            If (tv.TypeCode = 1070) Then
                                S22 = tv.Value
                            End If
                        Next
                    End If
                    '--16--
                    Dim rb16 As ResultBuffer = obj.GetXDataForApplication(XData_MCD16)
                    If (rb16 IsNot Nothing) Then
                        For Each tv As TypedValue In rb16
                            If (tv.TypeCode = 1070) Then
                                S33 = tv.Value
                            End If
                        Next
                    End If
                    '--17--
                    Dim rb17 As ResultBuffer = obj.GetXDataForApplication(XData_MCD17)
                    If (rb17 IsNot Nothing) Then
                        For Each tv As TypedValue In rb17
                            If (tv.TypeCode = 1070) Then
                                S44 = tv.Value
                            End If
                        Next
                    End If
                    '--18--
                    Dim rb18 As ResultBuffer = obj.GetXDataForApplication(XData_MCD18)
                    If (rb18 IsNot Nothing) Then
                        For Each tv As TypedValue In rb18
                            If (tv.TypeCode = 1070) Then
                                S55 = tv.Value
                            End If
                        Next
                    End If
                    '--19--
                    Dim rb19 As ResultBuffer = obj.GetXDataForApplication(XData_MCD19)
                    If (rb19 IsNot Nothing) Then
                        For Each tv As TypedValue In rb19
                            If (tv.TypeCode = 1070) Then
                                S555 = tv.Value
                            End If
                        Next
                    End If
                    '--20--
                    Dim rb20 As ResultBuffer = obj.GetXDataForApplication(XData_MCD20)
                    If (rb20 IsNot Nothing) Then
                        For Each tv As TypedValue In rb20
                            If (tv.TypeCode = 1070) Then
                                S6 = tv.Value
                            End If
                        Next
                    End If
                    '--21--
                    Dim rb21 As ResultBuffer = obj.GetXDataForApplication(XData_MCD21)
                    If (rb21 IsNot Nothing) Then
                        For Each tv As TypedValue In rb21
                            If (tv.TypeCode = 1070) Then
                                S66 = tv.Value
                            End If
                        Next
                    End If
                    '--22--
                    Dim rb22 As ResultBuffer = obj.GetXDataForApplication(XData_MCD22)
                    If (rb22 IsNot Nothing) Then
                        For Each tv As TypedValue In rb22
                            If (tv.TypeCode = 1070) Then
                                S7 = tv.Value
                            End If
                        Next
                    End If
                    '--23--
                    Dim rb23 As ResultBuffer = obj.GetXDataForApplication(XData_MCD23)
                    If (rb23 IsNot Nothing) Then
                        For Each tv As TypedValue In rb23
                            If (tv.TypeCode = 1070) Then
                                S77 = tv.Value
                            End If
                        Next
                    End If
                    '--24--
                    Dim rb24 As ResultBuffer = obj.GetXDataForApplication(XData_MCD24)
                    If (rb24 IsNot Nothing) Then
                        For Each tv As TypedValue In rb24
                            If (tv.TypeCode = 1070) Then
                                ' The beam number is a whole number and is later appended after
                                ' "D" in both labels.
                                name_dam = tv.Value
                            End If
                        Next
                    End If
                    '--25--
                    Dim rb25 As ResultBuffer = obj.GetXDataForApplication(XData_MCD25)
                    If (rb25 IsNot Nothing) Then
                        For Each tv As TypedValue In rb25
                            If (tv.TypeCode = 1070) Then
                                ' This quantity, not the count of matching lines kept in SoLuong,
                                ' is what the labels and rows below use.
                                sl_dam = tv.Value
                            End If
                        Next
                    End If

                    '------

                    Dim Flag As Boolean = False
                    ' A line joins an existing group only when all twenty-five values equal that
                    ' group's values, and the first match ends the search.
                    For i = 0 To Thong_Ke_Num_MCD
                        If (H = Thong_Ke_List_MCD(i).H And L = Thong_Ke_List_MCD(i).L And H = Thong_Ke_List_MCD(i).H And H1 = Thong_Ke_List_MCD(i).H1 And Hs = Thong_Ke_List_MCD(i).Hs And H2 = Thong_Ke_List_MCD(i).H2 And _
                            B = Thong_Ke_List_MCD(i).B And B1 = Thong_Ke_List_MCD(i).B1 And bv = Thong_Ke_List_MCD(i).bv And S1 = Thong_Ke_List_MCD(i).S1 And S2 = Thong_Ke_List_MCD(i).S2 And S3 = Thong_Ke_List_MCD(i).S3 And S4 = Thong_Ke_List_MCD(i).S4 And S5 = Thong_Ke_List_MCD(i).S5 And S11 = Thong_Ke_List_MCD(i).S11 And S22 = Thong_Ke_List_MCD(i).S22 And S33 = Thong_Ke_List_MCD(i).S33 And S44 = Thong_Ke_List_MCD(i).S44 And S55 = Thong_Ke_List_MCD(i).S55 And S555 = Thong_Ke_List_MCD(i).S555 And S6 = Thong_Ke_List_MCD(i).S6 And S66 = Thong_Ke_List_MCD(i).S66 And S7 = Thong_Ke_List_MCD(i).S7 And S77 = Thong_Ke_List_MCD(i).S77 And name_dam = Thong_Ke_List_MCD(i).name_dam And sl_dam = Thong_Ke_List_MCD(i).sl_dam) Then
                            ' SoLuong counts how many selected lines share this group's values.
                            Thong_Ke_List_MCD(i).SoLuong += 1
                            Flag = True
                            Exit For
                        End If
                    Next
                    If (Flag = False) Then
                        ' New groups go one past the current count, so indices run from 1 to
                        ' Thong_Ke_Num_MCD; for example, three distinct lines give entries 1, 2
                        ' and 3.
                        Thong_Ke_Num_MCD += 1
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).L = L
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).H = H
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).H1 = H1
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).Hs = Hs
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).H2 = H2
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).B = B
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).B1 = B1
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).bv = bv
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S1 = S1
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S2 = S2
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S3 = S3
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S4 = S4
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S5 = S5
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S11 = S11
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S22 = S22
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S33 = S33
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S44 = S44
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S55 = S55
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S555 = S555
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S6 = S6
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S66 = S66
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S7 = S7
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).S77 = S77
                        ' Only the first line of a group records its start point; later matching
                        ' lines do not move it, and the section title is placed there.
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).P1X = pt.X
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).P1Y = pt.Y
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).SoLuong = 1
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).name_dam = name_dam
                        Thong_Ke_List_MCD(Thong_Ke_Num_MCD).sl_dam = sl_dam
                    End If
                End If
            Next
        End Using
        ' pt here is the class-level point, not the loop's local of the same name, which is out of
        ' scope; its X and Y are read as the table origin after this call returns, and the prompt
        ' appears even when no Line was found.
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")

        ' With no Line in the selection the count stays 0 and nothing is drawn, though the point
        ' prompt has already been shown.
        If Thong_Ke_Num_MCD > 0 Then
            ' Groups are drawn in the order their first line appeared in the selection.
            For i = 1 To Thong_Ke_Num_MCD
                '-- GHI CHU CHI TIET DAM
                Dim L As Decimal = Thong_Ke_List_MCD(i).L 'Chiều rộng bán dầm giữa
                Dim H As Decimal = Thong_Ke_List_MCD(i).H 'Chiều cao dầm giữa
                Dim H1 As Decimal = Thong_Ke_List_MCD(i).H1 'Chiều cao bản giữa
                Dim Hs As Decimal = Thong_Ke_List_MCD(i).Hs 'chamfer top phải trái 
                Dim H2 As Decimal = Thong_Ke_List_MCD(i).H2 'Chamfer  bottom  phải trái
                Dim B As Decimal = Thong_Ke_List_MCD(i).B 'Chiều rộng 2 bên
                Dim B1 As Decimal = Thong_Ke_List_MCD(i).B1 'Chiều rộng bản dưới
                Dim bv As Decimal = Thong_Ke_List_MCD(i).bv 'Bề dày bản dưới
                Dim S1 As Decimal = Thong_Ke_List_MCD(i).S1
                Dim S2 As Decimal = Thong_Ke_List_MCD(i).S2
                Dim S3 As Decimal = Thong_Ke_List_MCD(i).S3
                Dim S4 As Decimal = Thong_Ke_List_MCD(i).S4
                Dim S5 As Decimal = Thong_Ke_List_MCD(i).S5
                Dim S11 As Decimal = Thong_Ke_List_MCD(i).S11
                Dim S22 As Decimal = Thong_Ke_List_MCD(i).S22
                Dim S33 As Decimal = Thong_Ke_List_MCD(i).S33
                Dim S44 As Decimal = Thong_Ke_List_MCD(i).S44
                Dim S55 As Decimal = Thong_Ke_List_MCD(i).S55
                Dim S555 As Decimal = Thong_Ke_List_MCD(i).S555
                Dim S6 As Decimal = Thong_Ke_List_MCD(i).S6
                Dim S66 As Decimal = Thong_Ke_List_MCD(i).S66
                Dim S7 As Decimal = Thong_Ke_List_MCD(i).S7
                Dim S77 As Decimal = Thong_Ke_List_MCD(i).S77
                Dim sl_dam As Decimal = Thong_Ke_List_MCD(i).sl_dam
                Dim tendam As Decimal = Thong_Ke_List_MCD(i).name_dam
                ' The group's stored start point is used only for the section title at the end of
                ' this pass.
                Dim pX As Decimal = Thong_Ke_List_MCD(i).P1X
                Dim pY As Decimal = Thong_Ke_List_MCD(i).P1Y
                '-----------------------------------

                On Error GoTo Loi_Xuat
                'Chen bien dac
                Dim dX As Decimal = 4000
                Dim d1 As Decimal = i * dX
                '-----------

                Dim pX1 As Decimal = pt.X
                ' Each band is 630 units tall (from +90 down to -540 relative to pY0), so stepping
                ' pY0 down by 630 per group stacks the bands edge to edge; with pt.Y = 0, group 1
                ' sits at -630 and group 2 at -1260, their top edges at -540 and -1170.
                Dim pY0 As Decimal = pt.Y - (i * 630)
                ' pY1 does not depend on i, so the title block lands at the same point on every
                ' pass, pt.Y - 190 after its 440 offset.
                Dim pY1 As Decimal = pt.Y - 630
                'Insert block select
                Mat_Bang_Dam.DrawGrids2.NewProject("TIEUDE.BTKD", "Data\Template.dwg")
                Insert_Block1(-150, 440, "TIEUDE.BTKD", pX1, pY1)
                '
                Addline1(-150, 90, -150, -540, "LA.BT", pX1, pY0)
                Addline1(0, 90, 0, -540, "LA.BT", pX1, pY0)
                Addline1(100, 90, 100, -540, "LA.BT", pX1, pY0)
                Addline1(705, 90, 705, -540, "LA.BT", pX1, pY0)
                Addline1(830, 90, 830, -540, "LA.BT", pX1, pY0)
                Addline1(1050, 90, 1050, -540, "LA.BT", pX1, pY0)
                Addline1(1175, 90, 1175, -540, "LA.BT", pX1, pY0)
                Addline1(1300, 90, 1300, -540, "LA.BT", pX1, pY0)
                Addline1(1520, 90, 1520, -540, "LA.BT", pX1, pY0)
                Addline1(1740, 90, 1740, -540, "LA.BT", pX1, pY0)
                '
                For j As Decimal = 0 To 5
                    Addline1(0, -90 * j, 100, -90 * j, "LA.BT", pX1, pY0)
                    Addline1(705, -90 * j, 1740, -90 * j, "LA.BT", pX1, pY0)
                Next
                '
                Addline1(-150, -540, 1740, -540, "LA.BT", pX1, pY0)
                ' The label sits in the left strip at x -60 and is built from the beam number and
                ' sl_dam; for example, name_dam 3 and sl_dam 2 give "DẦM D3 (SL: 2)".
                AddTextSXC(-60, -300, "DẦM D" & tendam & " (SL: " & sl_dam & ")", 25, "LA.TEXT", 0.7, 90, pX1, pY0)

                '
                Dim r As Decimal = 0.00000616537558266997D

                '---them dam ke

                '1
                Dim w1 As Decimal = L - 2 * bv
                ' Inner sizes subtract bv twice; for example, L = 300, H = 500 and bv = 25 give
                ' 250 and 450, passed to row 1 as the legs 450, 250, 450.
                Dim w2 As Decimal = H - 2 * bv
                Dim d As Decimal = S11
                Dim bxh As Decimal = w1 + (w2 * 2)
                Dim L1 As Decimal = S1
                Dim so_luong As Decimal = L1 * sl_dam
                Dim tong_dai As Decimal = bxh * so_luong
                Dim kl As Decimal = System.Math.Round(tong_dai * r * (d ^ 2), 2)
                ' Row 1 is drawn for every group, at pY0 itself, with mark 1 and the values S11
                ' and S1 passed through.
                Add_TK_Type8_Ex_MD(pX1, pY0, 1, w2, w1, w2, d, L1, sl_dam)
                '
                '2
                Dim w11 As Decimal = L - 2 * bv
                Dim d2 As Decimal = S22
                ' The inner width L - 2*bv is passed in the place where row 1 passes its legs; row
                ' 2 is always drawn, three 30-unit steps below pY0 (-90).
                Dim so_thanh2 As Decimal = w11
                Dim chieu_dai2 As Decimal = S2
                Dim so_luong2 As Decimal = chieu_dai2 * sl_dam
                Dim tong_dai2 As Decimal = so_thanh2 * so_luong2
                Dim kl2 As Decimal = System.Math.Round(tong_dai2 * r * (d2 ^ 2), 2)
                Add_TK_Type1_Ex_MD(pX1, pY0 - 3 * 30, 2, so_thanh2, d2, chieu_dai2, sl_dam)
                '
                '3
                Dim w111 As Decimal = L - 2 * bv
                Dim w1111 As Decimal = H - 2 * bv
                Dim d3 As Decimal = S33
                Dim bxh1 As Decimal = w111 + (w1111 * 2)
                Dim chieu_dai3 As Decimal = S3
                Dim so_luong3 As Decimal = chieu_dai3 * sl_dam
                Dim tong_dai3 As Decimal = bxh1 * so_luong3
                Dim kl3 As Decimal = System.Math.Round(tong_dai3 * r * (d3 ^ 2), 2)
                ' The rows marked 3, 4, 5 and 6 are drawn only when S3, S4 and S6 are nonzero (S6
                ' guards both 5 and 6), leaving that row blank otherwise, while rows 1, 2 and the
                ' row marked D are always drawn.
                If S3 = 0 Then
                Else
                    ' Mark 3 uses the same three-leg shape as row 1, six steps of 30 below pY0
                    ' (-180).
                    Add_TK_Type8_Ex_MD(pX1, pY0 - 6 * 30, 3, w1111, w111, w1111, d3, chieu_dai3, sl_dam)
                End If
                '4
                Dim w1111111 As Decimal = L - 2 * bv
                Dim d4 As Decimal = S44
                Dim so_thanh4 As Decimal = w1111111
                Dim chieu_dai4 As Decimal = S4
                Dim so_luong4 As Decimal = chieu_dai4 * sl_dam
                Dim tong_dai4 As Decimal = so_thanh4 * so_luong4
                Dim kl4 As Decimal = System.Math.Round(tong_dai4 * r * (d4 ^ 2), 2)

                If S4 = 0 Then
                Else
                    ' Mark 4 sits nine steps of 30 below pY0 (-270).
                    Add_TK_Type1_Ex_MD(pX1, pY0 - 9 * 30, 4, so_thanh4, d4, chieu_dai4, sl_dam)
                End If
                '5
                Dim w1111111111 As Decimal = H - 2 * bv
                Dim w11111111111 As Decimal = B - 2 * bv
                Dim d5 As Decimal = S5
                Dim w1111111111111 As Decimal = (H - 2 * bv) * 2 + (B - 2 * bv) * 2 + 120
                ' The count is L divided by the mean of S55 and S555, rounded, plus one. For
                ' example, L = 3000 with spacings 150 and 250 gives 3000 / 200 = 15, plus 1 = 16.
                ' Math.Round rounds halves to even, so 12.5 becomes 12. If both spacings are 0,
                ' the division fails and the command stops, writing that error.
                Dim w22222222225 As Decimal = System.Math.Round(L / ((S555 + S55) / 2), 0) + 1
                Dim so_luong5 As Decimal = w22222222225 * sl_dam
                Dim tong_dai5 As Decimal = w1111111111111 * so_luong5
                Dim kl5 As Decimal = System.Math.Round(tong_dai5 * r * (d5 ^ 2), 2)
                Dim dthc As Decimal
                ' The value passed as dthc is 50 when d5 is 6 or 8 and 100 for any other value;
                ' for example, d5 = 10 gives 100.
                If d5 = 6 Then
                    dthc = 50
                Else
                    If d5 = 8 Then
                        dthc = 50
                    Else
                        dthc = 100
                    End If
                End If
                ' The row marked D is drawn for every group, lowest in the band at 18 steps of 30
                ' (-540), with width B - 2*bv, height H - 2*bv and the rounded count from above.
                Add_TK_Type13_Ex_MD(pX1, pY0 - 18 * 30, "D", w11111111111, w1111111111, dthc, d5, w22222222225, sl_dam)

                '6
                Dim w11111111111111 As Decimal = L - 2 * bv
                Dim d6 As Decimal = S66
                Dim so_thanh6 As Decimal = w11111111111111
                Dim chieu_dai6 As Decimal = S6
                Dim so_luong6 As Decimal = chieu_dai6 * sl_dam
                Dim tong_dai6 As Decimal = so_thanh6 * so_luong6
                Dim kl6 As Decimal = System.Math.Round(tong_dai6 * r * (d6 ^ 2), 2)
                ' S6 alone decides whether the mark 5 row, twelve steps of 30 below pY0 (-360),
                ' and the mark 6 row below are drawn.
                If S6 = 0 Then
                Else
                    Add_TK_Type1_Ex_MD(pX1, pY0 - 12 * 30, 5, so_thanh6, d6, chieu_dai6, sl_dam)
                End If
                '7
                Dim w111111111 As Decimal = B - 2 * bv
                Dim d7 As Decimal = S7
                Dim w222222222222 As Decimal = w111111111 + 100
                ' Rounded to even at halves, like the count above. A beam without side bars (S6 =
                ' 0) has no ties, and L2 is 0 whatever its tie spacing S77.
                Dim L2 As Decimal = If(S6 = 0, 0, System.Math.Round(L / S77, 0))
                Dim so_luong7 As Decimal = L2 * sl_dam
                Dim tong_dai7 As Decimal = w222222222222 * so_luong7
                Dim kl7 As Decimal = System.Math.Round(tong_dai7 * r * (d7 ^ 2), 2)
                ' The If operator above evaluates only the chosen branch, so with S6 = 0 S77 is
                ' never divided by; a zero S77 stops the command only when S6 is nonzero.
                If S6 = 0 Then
                Else
                    ' Unlike the other row helpers, this one is called through mdl_ve, fifteen
                    ' steps of 30 below pY0 (-450).
                    mdl_ve.Add_TK_Type3_MCD(pX1, pY0 - 15 * 30, 6, w111111111, 50, d7, L2, sl_dam)
                End If
                '----TÊN MẶT CẮT DẦM   
                Mat_Bang_Dam.DrawGrids2.NewProject("TEN_MAT_CAT_DAM_ATT", "Data\Template.dwg")
                ' %%u is the AutoCAD control code that toggles underlining; for example, name_dam
                ' 3 and L = 300 give an underlined "DẦM D3(L=300)" at the group's first line start
                ' point.
                THAYTENBLOCKATT_DAM(New Point3d(pX, pY, 0), "TEN_MAT_CAT_DAM_ATT", "MAT_CAT_DAM", "%%uDẦM D" & tendam & "(L=" & L & ")")
            Next
        End If
        ' Exit Sub keeps normal completion from falling into the error handler below.
        Exit Sub
Loi_Xuat:
        ' The line feed starts the message on a fresh command line; no further groups are drawn
        ' after a failure.
        ed.WriteMessage(vbLf & "Lỗi: " & Err.Description)
    End Sub

End Class
