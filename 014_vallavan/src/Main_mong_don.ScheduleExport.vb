' Builds footing drawings and a steel schedule from selected lines that carry footing values as
' extended data. XuatMongThongKe reads its settings from the registry, then reads 22 values from
' each selected Line inside a read-only transaction. Lines whose values all match are grouped into
' Thong_Ke_List, which keeps a count and member midpoints for each group; Thong_Ke_Num is the last
' filled index. Only after grouping does it ask for the base point pt. It then draws, for each
' group, a plan, sections A-A and B-B, a schedule row, labels on the member lines and entities
' that record the group's data.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.GraphicsSystem
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO.Path
Imports Autodesk.AutoCAD.Colors.ColorMethod
Imports acaddocument = Autodesk.AutoCAD.ApplicationServices.Document
Imports access = Autodesk.AutoCAD.DatabaseServices
Imports System.Threading.Thread

Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

#Region "Phần 9 Xuất móng thống kê"
    ''' <summary>
    ''' Runs as one command in two phases: grouping finishes before pt is picked, because every
    ''' drawing call uses the per-group values and counts built first. Nothing is returned; results
    ''' go into the drawing and into Thong_Ke_List and Thong_Ke_Num.
    ''' </summary>
    Sub XuatMongThongKe()
        ' These reads run before On Error Resume Next, so a stored value that cannot convert to
        ' Decimal stops the command here. A missing value comes back as Nothing, which VB turns
        ' into 0 for the Decimal settings. DuongKinhDaiMD is used below as a multiplier of the bar
        ' diameter fa_cc for how far the column bars reach above the footing top.
        Dim DuongKinhDaiMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "Neo_thep_MD", Nothing)
        ' DuongKinhXienMD is the horizontal reach of the foot at the bottom of each column bar; it
        ' moves the foot corner in both sections and is added to that bar's length in the
        ' schedule.
        Dim DuongKinhXienMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
        ' This value is the cover: copied into Cdaid and CdaidM for each type, it insets bars,
        ' stirrups and dot arrays from the footing and column faces.
        Dim DuogKinhBVMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)
        ' HatchBtMD is the pattern scale passed to every AR-CONC hatch below.
        Dim HatchBtMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "hatch_bt_MD", Nothing)
        ' CaoChuMD is the base text height; titles and section letters use 1.5 times it.
        Dim CaoChuMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "caochu_MD", Nothing)
        ' KetCapDimMD is the extra distance that the overall dimensions are pushed out past the
        ' chain dimensions, so the two rows do not overlap.
        Dim KetCapDimMD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "kc2dim_MD", Nothing)
        ' KyHieuCuaThep is the separator placed between a bar diameter and its spacing in every
        ' bar label.
        Dim KyHieuCuaThep As String = My.Computer.Registry.GetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", Nothing)
        ' CaodoThunhien is the depth of the natural ground line below the footing top; the level
        ' text shows it divided by 1000, so 450 reads -0.45.
        Dim CaodoThunhien As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "cao_do_tu_nhien", Nothing)

        ' From here on, every runtime error is skipped and execution continues with the next
        ' statement, inside the transaction and the drawing loop as well. A failing call therefore
        ' leaves its piece of drawing out instead of stopping the command.
        On Error Resume Next
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' No selection filter is applied, so any entity type can be picked; non-curves and
        ' non-lines are sorted out below.
        Dim res As PromptSelectionResult = ed.GetSelection()
        ' OK continues and Cancel ends the command; any other status falls through to the checks
        ' after it.
        If res.Status = PromptStatus.OK Then
        ElseIf res.Status = PromptStatus.Cancel Then
            Exit Sub
        End If
        Dim ss As SelectionSet = res.Value

        ' With nothing selected, no grouping or drawing happens and Thong_Ke_Num keeps its
        ' previous value.
        If ss.Count = 0 Then
            Exit Sub
        End If

        ' Thong_Ke_Num is the highest filled index in Thong_Ke_List. The grouping below writes new
        ' types from index 1 upward, so 0 means no type yet.
        Thong_Ke_Num = 0 'gan lai bang 0 sau khi dung ham
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction is only used for reading and is disposed without a commit. The drawing
        ' phase after End Using works from the numbers copied into Thong_Ke_List, not from the
        ' opened entities.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim curves As New List(Of Curve)
            Dim ents As SelectedObject
            Dim ent As Curve
            ' Collects every selected entity that is a Curve; TryCast yields Nothing for anything
            ' else, which is skipped.
            For Each ents In ss
                ent = TryCast(tr.GetObject(ents.ObjectId, OpenMode.ForRead), _
                   Curve)
                If ent Is Nothing Then Continue For
                curves.Add(ent)
            Next
            ' Orders curves by bounding-box centre: X rounded to 0.1 first, then Y descending, so
            ' the sheet is read column by column from left to right and top to bottom within a
            ' column. For example, centres (1000.04, 500) and (1000.02, 800) share X 1000.0, and
            ' the one at Y 800 comes first. This order decides which type becomes MĐ-1, MĐ-2 and
            ' so on.
            curves = curves.OrderBy(Function(x) Math.Round(Mat_Bang_Cot.Coords.Center(x.Bounds.Value).X, 1)).ThenBy(Function(x) Math.Round(-Mat_Bang_Cot.Coords.Center(x.Bounds.Value).Y, 1)).ToList()
            ' Resets the midpoint lists of indices 0 through curves.Count. There can never be more
            ' types than lines, so every index the grouping can reach starts empty instead of
            ' holding points from an earlier run.
            For a As Decimal = 0 To curves.Count
                Thong_Ke_List(a).Point3dCollection = New Point3dCollection
            Next
            For Each curve As Curve In curves
                ' Only entities whose runtime type is exactly Line are grouped; arcs, polylines
                ' and other curves were collected and sorted but are passed over here.
                If curve.GetType.Name = "Line" Then
                    Dim line As Line = curve
                    Dim vtcdstart As Point3d = line.StartPoint
                    Dim vtcdend As Point3d = line.EndPoint
                    ' All 22 values start at 0, so a line that lacks one application's data groups
                    ' as if that value were 0.
                    Dim lxx As Decimal = 0, lyy As Decimal = 0, xccx As Decimal = 0, yccy As Decimal = 0, btl As Decimal = 0, hdmx As Decimal = 0, hcmy As Decimal = 0,
                        hcomy As Decimal = 0, hgx As Decimal = 0, xcotx As Decimal = 0, ycoty As Decimal = 0, x1y1 As Decimal = 0, y1y1 As Decimal = 0, faxx As Decimal = 0,
                        fayy As Decimal = 0, a_fa_xx As Decimal = 0, a_fa_yy As Decimal = 0, sl_fa_x_ccxx As Decimal = 0, sl_fa_y_ccyy As Decimal = 0, fa_ccxx As Decimal = 0,
                        fa_dai_ccxx As Decimal = 0, a_fa_dai_ccxx As Decimal = 0
                    ' Reopens the same entity by its ObjectId so the extended data is read through
                    ' a DBObject.
                    Dim lot As ObjectId = line.ObjectId
                    Dim entry As DBObject = tr.GetObject(lot, OpenMode.ForRead)
                    ' Each value sits under its own registered application name. Only items
                    ' with group code 1040 (a real, as the window writes them) or 1070 (a
                    ' 16-bit integer) are read. If an application holds several such items,
                    ' the last one wins. The 21 blocks below repeat this pattern for the other
                    ' values.
                    Dim xd1 As ResultBuffer = entry.GetXDataForApplication(XData_App01)
                    If xd1 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd1.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                lxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd2 As ResultBuffer = entry.GetXDataForApplication(XData_App02)
                    If xd2 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd2.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                lyy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd3 As ResultBuffer = entry.GetXDataForApplication(XData_App1)
                    If xd3 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd3.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                xccx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd4 As ResultBuffer = entry.GetXDataForApplication(XData_App2)
                    If xd4 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd4.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                yccy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd5 As ResultBuffer = entry.GetXDataForApplication(XData_App3)
                    If xd5 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd5.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                btl = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd6 As ResultBuffer = entry.GetXDataForApplication(XData_App4)
                    If xd6 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd6.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                hdmx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd7 As ResultBuffer = entry.GetXDataForApplication(XData_App5)
                    If xd7 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd7.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                hcmy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd8 As ResultBuffer = entry.GetXDataForApplication(XData_App6)
                    If xd8 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd8.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                hcomy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd9 As ResultBuffer = entry.GetXDataForApplication(XData_App7)
                    If xd9 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd9.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                hgx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd10 As ResultBuffer = entry.GetXDataForApplication(XData_App8)
                    If xd10 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd10.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                xcotx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd11 As ResultBuffer = entry.GetXDataForApplication(XData_App9)
                    If xd11 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd11.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                ycoty = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd12 As ResultBuffer = entry.GetXDataForApplication(XData_App10)
                    If xd12 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd12.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                x1y1 = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd13 As ResultBuffer = entry.GetXDataForApplication(XData_App11)
                    If xd13 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd13.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                y1y1 = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd14 As ResultBuffer = entry.GetXDataForApplication(XData_App12)
                    If xd14 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd14.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                faxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd15 As ResultBuffer = entry.GetXDataForApplication(XData_App13)
                    If xd15 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd15.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                fayy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd16 As ResultBuffer = entry.GetXDataForApplication(XData_App14)
                    If xd16 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd16.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                a_fa_xx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd17 As ResultBuffer = entry.GetXDataForApplication(XData_App15)
                    If xd17 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd17.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                a_fa_yy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd18 As ResultBuffer = entry.GetXDataForApplication(XData_App16)
                    If xd18 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd18.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                sl_fa_x_ccxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd19 As ResultBuffer = entry.GetXDataForApplication(XData_App17)
                    If xd19 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd19.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                sl_fa_y_ccyy = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd20 As ResultBuffer = entry.GetXDataForApplication(XData_App18)
                    If xd20 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd20.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                fa_ccxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd21 As ResultBuffer = entry.GetXDataForApplication(XData_App19)
                    If xd21 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd21.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                fa_dai_ccxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    Dim xd22 As ResultBuffer = entry.GetXDataForApplication(XData_App20)
                    If xd22 IsNot Nothing Then
                        Dim xds As ResultBufferEnumerator = xd22.GetEnumerator()
                        Dim ts As TypedValue
                        While xds.MoveNext()
                            ts = xds.Current
                            If (ts.TypeCode = 1070 Or ts.TypeCode = 1040) Then
                                a_fa_dai_ccxx = CDec(ts.Value)
                            End If
                        End While
                    End If
                    ' kohoda records whether this line joined an existing type.
                    Dim kohoda As Boolean = False
                    ' Searches indices 0 through Thong_Ke_Num. New types are written from index 1,
                    ' but index 0 is compared too, so a line whose values equal those held in slot
                    ' 0 is counted there. The output loop reads only indices 1 and up.
                    For a As Decimal = 0 To Thong_Ke_Num
                        ' A line joins a type only if all 22 values are exactly equal as Decimal;
                        ' a difference of 0.001 in any one of them makes a separate type. The
                        ' first match wins and the search stops.
                        If lxx = Thong_Ke_List(a).Lx And lyy = Thong_Ke_List(a).Ly And xccx = Thong_Ke_List(a).Xcc And yccy = Thong_Ke_List(a).Ycc And
                                btl = Thong_Ke_List(a).BTL And hdmx = Thong_Ke_List(a).HDM And hcmy = Thong_Ke_List(a).HCM And hcomy = Thong_Ke_List(a).Hcom And
                                hgx = Thong_Ke_List(a).Hg And xcotx = Thong_Ke_List(a).Xcot And ycoty = Thong_Ke_List(a).Ycot And x1y1 = Thong_Ke_List(a).X1 And
                                y1y1 = Thong_Ke_List(a).Y1 And faxx = Thong_Ke_List(a).FaX And
                                fayy = Thong_Ke_List(a).FaY And a_fa_xx = Thong_Ke_List(a).A_Fa_X And a_fa_yy = Thong_Ke_List(a).A_Fa_Y And
                                sl_fa_x_ccxx = Thong_Ke_List(a).SL_FA_X_CC And sl_fa_y_ccyy = Thong_Ke_List(a).SL_FA_Y_CC And
                                fa_ccxx = Thong_Ke_List(a).FA_CC And fa_dai_ccxx = Thong_Ke_List(a).FA_DAI_CC And a_fa_dai_ccxx = Thong_Ke_List(a).A_FA_DAI_CC Then

                            ' Counts one more footing of this type and stores the line's midpoint,
                            ' so a type label can be placed there later.
                            Thong_Ke_List(a).SoLuong += 1
                            If Thong_Ke_List(a).Point3dCollection Is Nothing Then Thong_Ke_List(a).Point3dCollection = New Point3dCollection
                            ' The midpoint is the average of the end points with Z set to 0: a
                            ' line from (0,0) to (1000,200) gives (500,100,0).
                            Thong_Ke_List(a).Point3dCollection.Add(New Point3d(0.5 * (vtcdstart.X + vtcdend.X), 0.5 * (vtcdstart.Y + vtcdend.Y), 0))
                            kohoda = True
                            Exit For
                        End If
                    Next
                    ' No match was found, so the line opens a new type.
                    If kohoda = False Then
                        ' The index is increased before writing, so the first type lands at index
                        ' 1, matching the output loop that starts at 1.
                        Thong_Ke_Num += 1
                        Thong_Ke_List(Thong_Ke_Num).Lx = lxx
                        Thong_Ke_List(Thong_Ke_Num).Ly = lyy
                        Thong_Ke_List(Thong_Ke_Num).Xcc = xccx
                        Thong_Ke_List(Thong_Ke_Num).Ycc = yccy
                        Thong_Ke_List(Thong_Ke_Num).BTL = btl
                        Thong_Ke_List(Thong_Ke_Num).HDM = hdmx
                        Thong_Ke_List(Thong_Ke_Num).HCM = hcmy
                        Thong_Ke_List(Thong_Ke_Num).Hcom = hcomy
                        Thong_Ke_List(Thong_Ke_Num).Hg = hgx
                        Thong_Ke_List(Thong_Ke_Num).Xcot = xcotx
                        Thong_Ke_List(Thong_Ke_Num).Ycot = ycoty
                        Thong_Ke_List(Thong_Ke_Num).X1 = x1y1
                        Thong_Ke_List(Thong_Ke_Num).Y1 = y1y1
                        Thong_Ke_List(Thong_Ke_Num).FaX = faxx
                        Thong_Ke_List(Thong_Ke_Num).FaY = fayy
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_X = a_fa_xx
                        Thong_Ke_List(Thong_Ke_Num).A_Fa_Y = a_fa_yy
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_X_CC = sl_fa_x_ccxx
                        Thong_Ke_List(Thong_Ke_Num).SL_FA_Y_CC = sl_fa_y_ccyy
                        Thong_Ke_List(Thong_Ke_Num).FA_CC = fa_ccxx
                        Thong_Ke_List(Thong_Ke_Num).FA_DAI_CC = fa_dai_ccxx
                        Thong_Ke_List(Thong_Ke_Num).A_FA_DAI_CC = a_fa_dai_ccxx
                        ' The end points of the first line of a type are kept; later members of
                        ' the type only add midpoints.
                        Thong_Ke_List(Thong_Ke_Num).P1X = vtcdstart.X
                        Thong_Ke_List(Thong_Ke_Num).P1Y = vtcdstart.Y
                        Thong_Ke_List(Thong_Ke_Num).P2X = vtcdend.X
                        Thong_Ke_List(Thong_Ke_Num).P2Y = vtcdend.Y
                        If Thong_Ke_List(Thong_Ke_Num).Point3dCollection Is Nothing Then Thong_Ke_List(Thong_Ke_Num).Point3dCollection = New Point3dCollection
                        Thong_Ke_List(Thong_Ke_Num).Point3dCollection.Add(New Point3d(0.5 * (vtcdstart.X + vtcdend.X), 0.5 * (vtcdstart.Y + vtcdend.Y), 0))
                        ' The count is set rather than increased, because the slot may hold a
                        ' count from an earlier use of the list.
                        Thong_Ke_List(Thong_Ke_Num).SoLuong = 1
                    End If
                End If
            Next
        End Using
        ' The base point is asked for only after grouping. pt becomes the origin of the first
        ' type's plan, and every later placement is measured from it.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn điểm đặt"})

        ' Nothing is drawn when no Line formed a type.
        If Thong_Ke_Num > 0 Then
            Dim dich_md As Decimal = 0
            ' One pass per type. Each type is drawn as a band: the plan at pt shifted down by
            ' dich_md, both sections 1500 above the plan, and one schedule row at pt.X + 8000 that
            ' does not follow dich_md.
            For i As Decimal = 1 To Thong_Ke_Num
                ' Copies the type's values into a flat array in a fixed order that the unpacking
                ' below depends on; reordering either side shifts every value. The last two
                ' entries, the end point of the first line, are not unpacked.
                Dim mang_mong_don() As Decimal = {Thong_Ke_List(i).Lx, Thong_Ke_List(i).Ly, Thong_Ke_List(i).Xcc, Thong_Ke_List(i).Ycc, Thong_Ke_List(i).BTL, Thong_Ke_List(i).HDM, Thong_Ke_List(i).HCM,
                            Thong_Ke_List(i).Hcom, Thong_Ke_List(i).Hg, Thong_Ke_List(i).Xcot, Thong_Ke_List(i).Ycot, Thong_Ke_List(i).X1, Thong_Ke_List(i).Y1, Thong_Ke_List(i).FaX, Thong_Ke_List(i).FaY,
                            Thong_Ke_List(i).A_Fa_X, Thong_Ke_List(i).A_Fa_Y, Thong_Ke_List(i).SL_FA_X_CC, Thong_Ke_List(i).SL_FA_Y_CC, Thong_Ke_List(i).FA_CC, Thong_Ke_List(i).FA_DAI_CC, Thong_Ke_List(i).A_FA_DAI_CC,
                            Thong_Ke_List(i).SoLuong, Thong_Ke_List(i).P1X, Thong_Ke_List(i).P1Y, Thong_Ke_List(i).P2X, Thong_Ke_List(i).P2Y}
                ' The suffixes on these locals do not name the axis: hcomxxx holds Hcom, xcotyyy
                ' holds Xcot and ycotxxx holds Ycot. As the column outline below shows, xcotyyy is
                ' the column size along X and ycotxxx the size along Y.
                Dim lx As Decimal = mang_mong_don(0)
                Dim ly As Decimal = mang_mong_don(1)
                Dim xccxxx As Decimal = mang_mong_don(2)
                Dim yccyyy As Decimal = mang_mong_don(3)
                Dim btl As Decimal = mang_mong_don(4)
                Dim hdmxxx As Decimal = mang_mong_don(5)
                Dim hcmyyy As Decimal = mang_mong_don(6)
                Dim hcomxxx As Decimal = mang_mong_don(7)
                Dim hgxxx As Decimal = mang_mong_don(8)
                Dim xcotyyy As Decimal = mang_mong_don(9)
                Dim ycotxxx As Decimal = mang_mong_don(10)
                Dim x1xxx As Decimal = mang_mong_don(11)
                Dim y1yyy As Decimal = mang_mong_don(12)
                Dim fax As Decimal = mang_mong_don(13)
                Dim fay As Decimal = mang_mong_don(14)
                Dim a_fa_x As Decimal = mang_mong_don(15)
                Dim a_fa_y As Decimal = mang_mong_don(16)
                Dim sl_fa_x_cc As Decimal = mang_mong_don(17)
                Dim sl_fa_y_cc As Decimal = mang_mong_don(18)
                Dim fa_cc As Decimal = mang_mong_don(19)
                Dim fa_dai_cc As Decimal = mang_mong_don(20)
                Dim a_fa_dai_cc As Decimal = mang_mong_don(21)
                Dim sl_mong_don As Decimal = mang_mong_don(22)
                Dim p1xpl As Decimal = mang_mong_don(23)
                Dim p1ypl As Decimal = mang_mong_don(24)
                ' Sets the resume-next handler again for the drawing of each type.
                On Error Resume Next
                ' kc_md is computed from the current type's own sizes before it is added, so the
                ' gap above type i depends on type i, not on the type drawn above it.
                Dim kc_md As Decimal = -(4000 + ly + 1000 + hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc)
                ' From type 2 on, each type sits its own pitch below the one before, so the
                ' offsets add up. For example, types 2 and 3 with the pitch above sit 8980
                ' and 17960 below pt.
                If i > 1 Then dich_md += kc_md
                ' Draws the footing outline, lx by ly, with its lower-left corner at the plan
                ' origin. Every helper in the plan takes local coordinates followed by the plan
                ' origin pt.X, pt.Y + dich_md.
                Addline1(0, 0, lx, 0, "LA.BT", pt.X, pt.Y + dich_md)
                Addline1(lx, 0, lx, ly, "LA.BT", pt.X, pt.Y + dich_md)
                Addline1(lx, ly, 0, ly, "LA.BT", pt.X, pt.Y + dich_md)
                Addline1(0, ly, 0, 0, "LA.BT", pt.X, pt.Y + dich_md)
                ' Picks the block by rounding lx up to the next step of 200 between 1000 and 2200:
                ' lx 1500 uses X1600 and lx 2200 uses X2200. Widths over 2200 fall back to X1000,
                ' the same block used for the smallest widths.
                If lx <= 1000 Then
                    ' NewProject is called with the block name and the template path just before
                    ' each Insert_Block1 that uses that name; the same pairing repeats for every
                    ' block in this routine.
                    NewProject("X1000", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1000", pt.X, pt.Y + dich_md)
                ElseIf lx <= 1200 Then
                    NewProject("X1200", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1200", pt.X, pt.Y + dich_md)
                ElseIf lx <= 1400 Then
                    NewProject("X1400", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1400", pt.X, pt.Y + dich_md)
                ElseIf lx <= 1600 Then
                    NewProject("X1600", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1600", pt.X, pt.Y + dich_md)
                ElseIf lx <= 1800 Then
                    NewProject("X1800", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1800", pt.X, pt.Y + dich_md)
                ElseIf lx <= 2000 Then
                    NewProject("X2000", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X2000", pt.X, pt.Y + dich_md)
                ElseIf lx <= 2200 Then
                    NewProject("X2200", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X2200", pt.X, pt.Y + dich_md)
                Else
                    NewProject("X1000", "Data\Template.dwg")
                    Insert_Block1(lx, ly, "X1000", pt.X, pt.Y + dich_md)
                End If
                ' Draws axis lines through xccxxx and yccyyy that reach past the footing. Their
                ' crossing is the reference from which the column offsets x1xxx and y1yyy are
                ' measured.
                Addline3(xccxxx, btl - 100, xccxxx, ly + btl + 100, "LA.TRUC", "ByLayer", 5, pt.X, pt.Y + dich_md)
                Addline3(btl - 100, yccyyy, lx + btl + 100, yccyyy, "LA.TRUC", "ByLayer", 5, pt.X, pt.Y + dich_md)
                ' TX is placed on the horizontal axis line just beyond the right side, and TY on
                ' the vertical axis line below the footing.
                NewProject("TX", "Data\Template.dwg")
                Insert_Block1(lx + btl + 90, yccyyy, "TX", pt.X, pt.Y + dich_md)
                NewProject("TY", "Data\Template.dwg")
                Insert_Block1(xccxxx, -btl - 420, "TY", pt.X, pt.Y + dich_md)
                ' Horizontal dimension chain below the plan: left edge to the X axis, then the X
                ' axis to the right edge, then the overall width pushed out by KetCapDimMD. The
                ' next three calls do the same on the left side, rotated 90.
                AddDimSXC(0, -250, 0 + xccxxx, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                AddDimSXC(0 + xccxxx, -250, 0 + lx, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                AddDimSXC(0, -250, 0 + lx, -250, 0, -400 - KetCapDimMD, 0, pt.X, pt.Y + dich_md)
                AddDimSXC(-250, 0, -250, 0 + yccyyy, -400, 0, 90, pt.X, pt.Y + dich_md)
                AddDimSXC(-250, 0 + yccyyy, -250, 0 + ly, -400, 0, 90, pt.X, pt.Y + dich_md)
                AddDimSXC(-250, 0, -250, 0 + ly, -400 - KetCapDimMD, 0, 90, pt.X, pt.Y + dich_md)
                ' Builds the bar labels. %%c is the AutoCAD diameter code, so fax 12 and fay 200
                ' give the diameter sign, 12, the separator and 200. Mark 1 uses fax and fay; mark
                ' 2 uses a_fa_x and a_fa_y.
                Dim ssx As String = "%%c" & fax & KyHieuCuaThep & fay
                Dim sxcot As String = "%%c" & a_fa_x & KyHieuCuaThep & a_fa_y
                AddTextSXC(lx - 509, ly + 227, ssx, CaoChuMD, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddTextSXC(lx + 120, ly - 237, sxcot, CaoChuMD, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddTextSXC(lx - 606, ly + 169, "1", CaoChuMD, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddTextSXC(lx + 525, ly - 286, "2", CaoChuMD, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                ' Cdaid and CdaidM hold the same cover value; the Double form is passed to some
                ' helpers and the Decimal form to others.
                Dim Cdaid As Double = DuogKinhBVMD
                Dim CdaidM As Decimal = DuogKinhBVMD
                ' dt is the offset by which the column neck outline grows beyond the column on its
                ' free sides.
                Dim dt As Decimal = 50
                ' Draws the column outline. Its right edge is at xccxxx + x1xxx and its top at
                ' yccyyy + y1yyy, so x1xxx and y1yyy place the column's upper-right corner from
                ' the axes. For example, xccxxx 600, x1xxx 200 and xcotyyy 400 put the column
                ' between X 400 and X 800.
                AddPL4(xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy, xccxxx + x1xxx, yccyyy + y1yyy, xccxxx + x1xxx, yccyyy + y1yyy - ycotxxx, xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy - ycotxxx, "LA.BT", 0, True, pt.X, pt.Y + dich_md)
                ' The five cases below are tested in order. They decide which sides the neck
                ' outline grows on by dt, which footing corners get slope lines, and on which
                ' sides the blinding band of width btl, its hatch and its dimensions are drawn. A
                ' side that stays flush gets no offset, no slope line and no blinding.
                If x1xxx = xccxxx AndAlso yccyyy > y1yyy Then
                    ' Left side flush: the neck grows right, up and down, slope lines run from the
                    ' two right corners, and the blinding extends right, above and below, but not
                    ' to the left.
                    AddPL4(xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx - dt, xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", 0, True, pt.X, pt.Y + dich_md)
                    Addline1(lx, 0, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx, ly, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, -btl, lx + btl, -btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, -btl, lx + btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, ly + btl, 0, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, ly + btl, 0, -btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    ' Two L-shaped regions together cover the blinding band: this one along the
                    ' lower and left part, the next one above and to the right.
                    Hacth6(0, 0, lx + btl, 0, lx + btl, -btl, 0, -btl, 0, ly + btl, 0, ly + btl, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    Hacth6(0, ly, 0, ly + btl, lx + btl, ly + btl, lx + btl, 0, lx, 0, lx, ly, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    AddDimSXC(0 + lx, -250, 0 + lx + btl, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 - btl, -250, 0, -400, 0, 90, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 + ly, -250, 0 + ly + btl, -400, 0, 90, pt.X, pt.Y + dich_md)
                ElseIf y1yyy = yccyyy AndAlso xccxxx > x1xxx Then
                    AddPL4(xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy - ycotxxx, "LA.KHAC", 0, True, pt.X, pt.Y + dich_md)
                    Addline1(0, ly, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx, ly, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(-btl, 0, lx + btl, 0, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, 0, lx + btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, ly + btl, -btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(-btl, ly + btl, -btl, 0, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Hacth6(0, 0, lx + btl, 0, lx + btl, 0, -btl, 0, -btl, ly + btl, 0, ly + btl, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    Hacth6(0, ly, 0, ly + btl, lx + btl, ly + btl, lx + btl, 0, lx, 0, lx, ly, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    AddDimSXC(-btl, -250, 0, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(0 + lx, -250, 0 + lx + btl, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 + ly, -250, 0 + ly + btl, -400, 0, 90, pt.X, pt.Y + dich_md)
                ElseIf y1yyy = yccyyy AndAlso x1xxx = xccxxx Then
                    AddPL4(xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx, xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy - ycotxxx, "LA.KHAC", 0, True, pt.X, pt.Y + dich_md)
                    Addline1(lx, ly, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, 0, lx + btl, 0, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, 0, lx + btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, ly + btl, 0, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, ly + btl, 0, 0, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Hacth6(0, ly, 0, ly + btl, lx + btl, ly + btl, lx + btl, 0, lx, 0, lx, ly, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    AddDimSXC(0 + lx, -250, 0 + lx + btl, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 + ly, -250, 0 + ly + btl, -400, 0, 90, pt.X, pt.Y + dich_md)
                ElseIf x1xxx = lx - xccxxx Then
                    AddPL4(xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, xccxxx + x1xxx, yccyyy + y1yyy + dt, xccxxx + x1xxx, yccyyy + y1yyy - ycotxxx - dt, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", 0, True, pt.X, pt.Y + dich_md)
                    Addline1(0, ly, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, 0, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                Else
                    AddPL4(xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx - dt, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", 0, True, pt.X, pt.Y + dich_md)
                    Addline1(0, ly, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(0, 0, xccxxx + x1xxx - xcotyyy - dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx, 0, xccxxx + x1xxx + dt, yccyyy + y1yyy - ycotxxx - dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx, ly, xccxxx + x1xxx + dt, yccyyy + y1yyy + dt, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(-btl, -btl, lx + btl, -btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, -btl, lx + btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(lx + btl, ly + btl, -btl, ly + btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Addline1(-btl, ly + btl, -btl, -btl, "LA.KHAC", pt.X, pt.Y + dich_md)
                    Hacth6(0, 0, lx + btl, 0, lx + btl, -btl, -btl, -btl, -btl, ly + btl, 0, ly + btl, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    Hacth6(0, ly, 0, ly + btl, lx + btl, ly + btl, lx + btl, 0, lx, 0, lx, ly, _
                           "LA.KHAC", "LA.KHAC", "AR-CONC", True, HatchBtMD, pt.X, pt.Y + dich_md)
                    AddDimSXC(-btl, -250, 0, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(0 + lx, -250, 0 + lx + btl, -250, 0, -400, 0, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 - btl, -250, 0, -400, 0, 90, pt.X, pt.Y + dich_md)
                    AddDimSXC(-250, 0 + ly, -250, 0 + ly + btl, -400, 0, 90, pt.X, pt.Y + dich_md)
                End If
                ' Stirrup count for the plan: the height from base to top less 150, divided by the
                ' spacing, rounded, plus one. Heights 300, 200 and 1200 with spacing 200 give 1550
                ' / 200 = 7.75, which rounds to 8, so 9 stirrups. Math.Round on Decimal rounds
                ' halves to even, so 6.5 gives 6.
                Dim sld1d As Decimal = Math.Round((hdmxxx + hcmyyy + hcomxxx - 150) / a_fa_dai_cc, 0) + 1
                ' Draws the stirrup rectangle on the column corners, passing the cover, mark
                ' number 4, the stirrup diameter and the count just computed.
                VeDaiHCN_Xdata_thep(xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy - ycotxxx, xccxxx + x1xxx, yccyyy + y1yyy, "LA.TD", 2, Cdaid, pt.X, pt.Y + dich_md, 4, fa_dai_cc, sld1d)
                ' The column bar dots start at the column's lower-left corner inset by the cover
                ' plus 25. They span the inner size xcotyyy - 2 × (Cdaid + 25) by ycotxxx - 2 ×
                ' (Cdaid + 25); a 400 column with cover 30 gives 290. This call places two columns
                ' of sl_fa_y_cc / 2 + 2 dots; the next places sl_fa_x_cc / 2 columns in two rows.
                Hacth_Array2(xccxxx + x1xxx - xcotyyy + Cdaid + 25, yccyyy + y1yyy - ycotxxx + Cdaid + 25, 15, "LA.TC", "LA.TC", 2, sl_fa_y_cc / 2 + 2, xcotyyy - 2 * (Cdaid + 25), ycotxxx - 2 * (Cdaid + 25), pt.X, pt.Y + dich_md)
                Hacth_Array2(xccxxx + x1xxx - xcotyyy + Cdaid + 25, yccyyy + y1yyy - ycotxxx + Cdaid + 25, 15, "LA.TC", "LA.TC", sl_fa_x_cc / 2, 2, xcotyyy - 2 * (Cdaid + 25), ycotxxx - 2 * (Cdaid + 25), pt.X, pt.Y + dich_md)
                ' Dimensions the column: from the X axis to its right edge and its width, placed
                ' below it, then the same along Y on its right side.
                AddDimSXC(xccxxx, yccyyy + y1yyy - ycotxxx - 70, xccxxx + x1xxx, yccyyy + y1yyy - ycotxxx - 70, pt.X, yccyyy + y1yyy - ycotxxx - 150, 0, pt.X, pt.Y + dich_md)
                AddDimSXC(xccxxx + x1xxx - xcotyyy, yccyyy + y1yyy - ycotxxx - 70, xccxxx + x1xxx, yccyyy + y1yyy - ycotxxx - 70, pt.X, yccyyy + y1yyy - ycotxxx - 250, 0, pt.X, pt.Y + dich_md)
                AddDimSXC(xccxxx + x1xxx + 70, yccyyy, xccxxx + x1xxx + 70, yccyyy + y1yyy, xccxxx + x1xxx + 150, pt.Y + dich_md, 90, pt.X, pt.Y + dich_md)
                AddDimSXC(xccxxx + x1xxx + 70, yccyyy + y1yyy - ycotxxx, xccxxx + x1xxx + 70, yccyyy + y1yyy, xccxxx + x1xxx + 250, pt.Y + dich_md, 90, pt.X, pt.Y + dich_md)
                ' Draws two diagonals across the column, inside the cover inset, on the dimension
                ' layer.
                Addline1(xccxxx + x1xxx - xcotyyy + Cdaid + 25, yccyyy + y1yyy - Cdaid - 25, xccxxx + x1xxx - Cdaid - 25, yccyyy + y1yyy - ycotxxx + Cdaid + 25, "LA.DIM", pt.X, pt.Y + dich_md)
                Addline1(xccxxx + x1xxx - xcotyyy + Cdaid + 25, yccyyy + y1yyy - ycotxxx + Cdaid + 25, xccxxx + x1xxx - Cdaid - 25, yccyyy + y1yyy - Cdaid - 25, "LA.DIM", pt.X, pt.Y + dich_md)
                ' The column bar label adds both directions' counts: 4 and 4 with fa_cc 16 give
                ' 8%%c16 under mark 3.
                Dim sl_thep As Integer = sl_fa_x_cc + sl_fa_y_cc
                KyHieuL(xccxxx + x1xxx - xcotyyy / 2, yccyyy + y1yyy - ycotxxx / 2, xccxxx + x1xxx - xcotyyy / 2 - 55, yccyyy + y1yyy + 95, xccxxx + x1xxx - xcotyyy / 2 - 55 - 240, yccyyy + y1yyy + 95, "LA.DIM", CaoChuMD, sl_thep & "%%c" & fa_cc, "3", CaoChuMD, 0.7, "LA.TEXT", pt.X, pt.Y + dich_md)
                KyHieuL(xccxxx + x1xxx - xcotyyy + Cdaid, yccyyy + y1yyy - ycotxxx / 2, xccxxx + x1xxx - xcotyyy - CdaidM, yccyyy + y1yyy - ycotxxx / 2 - 100, xccxxx + x1xxx - xcotyyy - 50 - 290, yccyyy + y1yyy - ycotxxx / 2 - 100, "LA.DIM", CaoChuMD, "%%c" & fa_dai_cc & KyHieuCuaThep & a_fa_dai_cc, "4", CaoChuMD, 0.7, "LA.TEXT", pt.X, pt.Y + dich_md)
                ' Section marks: A on both sides at the Y axis plus 80, and B above and below at
                ' the X axis plus 100. They name the two sections drawn next.
                AddPL2(0 - 150, 0 + yccyyy + 80, 0 - 300, 0 + yccyyy + 80, "LA.KHAC", 2, pt.X, pt.Y + dich_md)
                AddTextSXC(0 - 150 - 109, 0 + yccyyy + 97, "A", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddPL2(0 + lx + 450, 0 + yccyyy + 80, 0 + lx + 600, 0 + yccyyy + 80, "LA.KHAC", 2, pt.X, pt.Y + dich_md)
                AddTextSXC(0 + lx + 492, 0 + yccyyy + 97, "A", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddPL2(0 + xccxxx + 100, 0 + ly + 250, 0 + xccxxx + 100, 0 + ly + 400, "LA.KHAC", 2, pt.X, pt.Y + dich_md)
                AddTextSXC(0 + xccxxx + 140, 0 + ly + 267, "B", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                AddPL2(0 + xccxxx + 100, 0 - 150, 0 + xccxxx + 100, 0 - 300, "LA.KHAC", 2, pt.X, pt.Y + dich_md)
                AddTextSXC(0 + xccxxx + 140, -283, "B", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)
                ' Plan title, underlined by %%u, with the type number and the number of footings
                ' that share it.
                AddTextSXC(0, -900 - CaoChuMD, "%%uMẶT BẰNG MÓNG MĐ" & i & " (SL : " & sl_mong_don & ")", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pt.X, pt.Y + dich_md)

                ' Mặt cắt A-A
                Dim psh As Decimal = pt.Y + ly + 1500 + dich_md
                ' Section A-A is cut along X. It sits 1500 above the plan's top edge at the plan's
                ' own X, so it moves down with dich_md like the plan. Its local Y is the height
                ' above the footing base.
                Dim pthp As Decimal = pt.X
                ' Draws the pad: a base of width lx and two sides of height hdmxxx.
                Addline1(lx, 0, 0, 0, "LA.BT", pthp, psh)
                Addline1(0, 0, 0, hdmxxx, "LA.BT", pthp, psh)
                Addline1(lx, 0, lx, hdmxxx, "LA.BT", pthp, psh)

                ' ddc widens the section A-A neck and ddcy the section B-B neck. The cases mirror
                ' the plan: 0 on a flush side and 50, the same as dt, otherwise.
                Dim ddc As Decimal
                Dim ddcy As Decimal
                If x1xxx = xccxxx AndAlso yccyyy > y1yyy Then
                    ddc = 0
                ElseIf y1yyy = yccyyy AndAlso xccxxx > x1xxx Then
                    ddcy = 0
                ElseIf y1yyy = yccyyy AndAlso x1xxx = xccxxx Then
                    ddc = 0
                    ddcy = 0
                ElseIf x1xxx = lx - xccxxx Then
                    ddc = 0
                Else
                    ddc = 50
                    ddcy = 50
                End If

                ' Sloped top from the pad edges at height hdmxxx up to the neck at hdmxxx +
                ' hcmyyy, followed by short flats to the column faces.
                Addline1(0, hdmxxx, xccxxx + x1xxx - xcotyyy - ddc, hdmxxx + hcmyyy, "LA.BT", pthp, psh)
                Addline1(lx, hdmxxx, xccxxx + x1xxx + ddc, hdmxxx + hcmyyy, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx - xcotyyy - ddc, hdmxxx + hcmyyy, xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx + ddc, hdmxxx + hcmyyy, xccxxx + x1xxx, hdmxxx + hcmyyy, "LA.BT", pthp, psh)
                ' The column faces rise to the bottom of a band of height hgxxx below the top. The
                ' band edges run out to both footing ends, where NetCatY break marks close them.
                ' With heights 300, 200 and 1200 and hgxxx 300, the band spans 1400 to 1700.
                Addline1(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy, xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx, hdmxxx + hcmyyy, xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, lx, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx, 0, hdmxxx + hcmyyy + hcomxxx, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx, lx, hdmxxx + hcmyyy + hcomxxx, "LA.BT", pthp, psh)
                ' Draws a column stub 100 above the top, ended by a break mark.
                Addline1(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx, xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx + 100, "LA.BT", pthp, psh)
                Addline1(xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx, xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx + 100, "LA.BT", pthp, psh)
                NetCatX(0 + xccxxx + x1xxx - xcotyyy, 0 + hdmxxx + hcmyyy + hcomxxx + 100, 0 + xccxxx + x1xxx, 0 + hdmxxx + hcmyyy + hcomxxx + 100, "LA.KHAC", 30, pthp, psh)
                NetCatY(0, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, 0 + hdmxxx + hcmyyy + hcomxxx, "LA.KHAC", 30, pthp, psh)
                NetCatY(0 + lx, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, 0 + lx, 0 + hdmxxx + hcmyyy + hcomxxx, "LA.KHAC", 30, pthp, psh)
                ' Draws the natural ground line CaodoThunhien below the top on both sides of the
                ' column, with a level block and its negative level in metres.
                AddPL2(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, 0, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "LA.KHAC", 2, pthp, psh)
                AddPL2(xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, lx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "LA.KHAC", 2, pthp, psh)
                NewProject("CAODO", "Data\Template.dwg")
                Insert_Block1(lx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "CAODO", pthp, psh)
                AddTextSXC(lx + 150, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien + 62, "-" & CaodoThunhien / 1000, CaoChuMD, "LA.TEXT", 0.7, 0, pthp, psh)
                ' Soil blocks go at both column faces on the ground line; both names are prepared
                ' before either is inserted.
                NewProject("dat_trai", "Data\Template.dwg")
                NewProject("dat_phai", "Data\Template.dwg")
                Insert_Block1(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "dat_trai", pthp, psh)
                Insert_Block1(xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "dat_phai", pthp, psh)
                ' The checkbox swaps which bar layer is raised by 30 in each section. Unchecked:
                ' here the mark 1 bar is lifted 30 above the base and its leader starts at 60,
                ' while in section B the mark 2 bar stays at the base. Checked: the reverse. The
                ' dots of the crossing layer stay at height 45 either way.
                If Not cob_lop_duoi_x.Checked Then
                    ' The mark 1 bar is inset 30 from the pad ends, with each end turned up 30
                    ' over a run of 40. The count passed is ly / fay rounded: for example 1600 /
                    ' 200 = 8.
                    AddPL4_Xdata_thep(70, 60, 30, 30, lx - 30, 30, lx - 70, 60, "LA.TC", 0, False, pthp, psh + 30, 1, fax, Math.Round(ly / fay, 0))
                    ' Dot count for the crossing bars: (lx - 160) / 200 + 1, not rounded, so lx
                    ' 1600 gives 8.2.
                    Dim sl_x As Decimal = (lx - 160) / 200 + 1
                    Hacth_Array2(80, 45, 15, "LA.TC", "LA.TC", sl_x, 0, lx - 160, 0, pthp, psh)
                    KyHieuR(80, 45, 80, -220, 460, -220, "LA.DIM", CaoChuMD, "%%c" & a_fa_x & KyHieuCuaThep & a_fa_y, "2", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                    AddLeader(280, 45, 80, -220, 460, -220, "LA.DIM", pthp, psh)
                    KyHieuL(lx - 130, 60, lx - 130, 190, lx - 130 - 315, 190, "LA.DIM", CaoChuMD, "%%c" & fax & KyHieuCuaThep & fay, "1", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                Else
                    AddPL4_Xdata_thep(70, 60, 30, 30, lx - 30, 30, lx - 70, 60, "LA.TC", 0, False, pthp, psh, 1, fax, Math.Round(ly / fay, 0))
                    Dim sl_x As Decimal = (lx - 160) / 200 + 1
                    Hacth_Array2(80, 45, 15, "LA.TC", "LA.TC", sl_x, 0, lx - 160, 0, pthp, psh)
                    KyHieuR(80, 45, 80, -220, 460, -220, "LA.DIM", CaoChuMD, "%%c" & a_fa_x & KyHieuCuaThep & a_fa_y, "2", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                    AddLeader(280, 45, 80, -220, 460, -220, "LA.DIM", pthp, psh)
                    KyHieuL(lx - 130, 30, lx - 130, 190, lx - 130 - 315, 190, "LA.DIM", CaoChuMD, "%%c" & fax & KyHieuCuaThep & fay, "1", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                End If
                ' Left-face starter bar: a hook at height 90 and a foot at 60 reaching
                ' DuongKinhXienMD outward. It then runs up the face, inset by the cover, to the
                ' top plus DuongKinhDaiMD × fa_cc, ending in a 40 hook. For example, a multiplier
                ' of 30 with fa_cc 16 puts the bar top 480 above the footing top. The px points
                ' mirror this shape on the right face.
                Dim tx1 As Decimal = xccxxx + x1xxx - xcotyyy - DuongKinhXienMD + Cdaid + 40
                Dim ty1 As Decimal = 90
                Dim tx2 As Decimal = xccxxx + x1xxx - xcotyyy - DuongKinhXienMD + Cdaid
                Dim ty2 As Decimal = 60
                ' tx3 reduces to the column's left face, because the cover terms cancel.
                Dim tx3 As Decimal = xccxxx + x1xxx - xcotyyy - Cdaid + Cdaid
                Dim ty3 As Decimal = 60
                Dim tx4 As Decimal = xccxxx + x1xxx - xcotyyy + Cdaid
                Dim ty4 As Decimal = 60 + Cdaid
                Dim tx5 As Decimal = tx4
                Dim ty5 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc
                Dim tx6 As Decimal = tx5 - 40
                Dim ty6 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - Cdaid
                Dim px1 As Decimal = xccxxx + x1xxx - Cdaid + DuongKinhXienMD - 40
                Dim py1 As Decimal = 90
                Dim px2 As Decimal = xccxxx + x1xxx - Cdaid + DuongKinhXienMD
                Dim py2 As Decimal = 60
                Dim px3 As Decimal = xccxxx + x1xxx - Cdaid + Cdaid
                Dim py3 As Decimal = 60
                Dim px4 As Decimal = xccxxx + x1xxx - Cdaid
                Dim py4 As Decimal = 60 + Cdaid
                Dim px5 As Decimal = px4
                Dim py5 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc
                Dim px6 As Decimal = px4 + 40
                Dim py6 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - Cdaid
                ' When x1xxx equals xccxxx, the left bar is the right-face shape moved across by
                ' xcotyyy - 2 × Cdaid, with its foot turned inward, and the blinding hatch starts
                ' at 0. Otherwise the left-face shape is used, the hatch starts at -btl, and a
                ' blinding dimension is added. The bulge argument changes sign with the side the
                ' shape faces.
                If x1xxx = xccxxx Then
                    Ve_Thep_Doc_Co_Cot1_XDATA_THEP(px1 - xcotyyy + 100, py1, px2 - xcotyyy + 2 * Cdaid, py2, px3 - xcotyyy + 2 * Cdaid, py3, px4 - xcotyyy + 2 * Cdaid, py4, px5 - xcotyyy + 2 * Cdaid, py5, px6 - xcotyyy + 2 * Cdaid, py6, "LA.TC", 0, -0.41421123542850447, pthp, psh, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                    HacthHCN(0, -btl, lx + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp, psh)
                Else
                    Ve_Thep_Doc_Co_Cot1_XDATA_THEP(tx1, ty1, tx2, ty2, tx3, ty3, tx4, ty4, tx5, ty5, tx6, ty6, "LA.TC", 0, 0.41421123542850447, pthp, psh, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                    HacthHCN(-btl, -btl, lx + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp, psh)
                    AddDimSXC(0 - btl, -250, 0, -250, 0, -400, 0, pthp, psh)
                End If
                ' The right-face bar is drawn in every case.
                Ve_Thep_Doc_Co_Cot1_XDATA_THEP(px1, py1, px2, py2, px3, py3, px4, py4, px5, py5, px6, py6, "LA.TC", 0, -0.41421123542850447, pthp, psh, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                ' Spacing of the intermediate bars along X: the inner width divided by the gaps
                ' between sl_fa_x_cc / 2 bars, stored as Integer. A 400 column, cover 30 and 8
                ' bars give 340 / 3 = 113.33, kept as 113.
                Dim kc_thep As Integer = (xcotyyy - 2 * Cdaid) / (sl_fa_x_cc / 2 - 1)
                If x1xxx = xccxxx Then
                    ' sl_fa_x_cc / 2 - 1 copies step from the right bar toward the left (negative
                    ' spacing) when x1xxx equals xccxxx, and otherwise from the left bar toward
                    ' the right.
                    Ve_Thep_Doc_Co_Cot_AR11(px1, ty1, px2, ty2, px3, ty3, px4, ty4, px5, ty5, px6, ty6, "LA.TC", 0, -0.41421123542850447, sl_fa_x_cc / 2 - 1, 0 - kc_thep, pthp, psh)
                    HacthHCN(0, -btl, lx + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp, psh)
                Else
                    Ve_Thep_Doc_Co_Cot_AR11(tx1, ty1, tx2, ty2, tx3, ty3, tx4, ty4, tx5, ty5, tx6, ty6, "LA.TC", 0, 0.41421123542850447, sl_fa_x_cc / 2 - 1, kc_thep, pthp, psh)
                    HacthHCN(-btl, -btl, lx + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp, psh)
                    AddDimSXC(0 - btl, -250, 0, -250, 0, -400, 0, pthp, psh)
                End If
                ' Stirrup count for the section: from 200 below the bar top, divided by the
                ' spacing and converted to Integer with rounding. A bar top of 2180 and spacing
                ' 200 give 1980 / 200 = 9.9, so 10. Ve_Line_Ar receives absolute coordinates that
                ' are already shifted by pthp and psh.
                Dim sl_dai As Integer = (hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - 200) / a_fa_dai_cc
                Ve_Line_Ar(pthp + xccxxx + x1xxx - xcotyyy + CdaidM, psh + 110, pthp + xccxxx + x1xxx - CdaidM, psh + 110, "LA.TD", 0, 0, sl_dai, a_fa_dai_cc)
                ' One leader per stirrup level, every a_fa_dai_cc from 0 up to the same limit, all
                ' meeting at one label point beside the column; 0 to 1980 in steps of 200 gives 10
                ' leaders.
                For kk As Integer = 0 To hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - 200 Step a_fa_dai_cc
                    AddLeader(xccxxx + x1xxx - 120, 110 + kk, xccxxx + x1xxx - 120, hdmxxx + hcmyyy + 190, xccxxx + x1xxx + 300, hdmxxx + hcmyyy + 190, "LA.DIM", pthp, psh)
                Next
                KyHieuR(xccxxx + x1xxx - 120, 110, xccxxx + x1xxx - 120, hdmxxx + hcmyyy + 190, xccxxx + x1xxx + 350, hdmxxx + hcmyyy + 190, "LA.DIM", CaoChuMD, "%%c" & fa_dai_cc & KyHieuCuaThep & a_fa_dai_cc, "4", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                ' Two bar lines run 30 inside the top and the bottom of the hgxxx band, across the
                ' full footing length.
                Addline1(0, hdmxxx + hcmyyy + hcomxxx - 30, lx, hdmxxx + hcmyyy + hcomxxx - 30, "LA.TC", pthp, psh)
                Addline1(0, hdmxxx + hcmyyy + hcomxxx - hgxxx + 30, lx, hdmxxx + hcmyyy + hcomxxx - hgxxx + 30, "LA.TC", pthp, psh)
                Dim sl_thep_doc As Decimal = sl_fa_x_cc + sl_fa_y_cc
                KyHieuL(xccxxx + x1xxx - CdaidM, hdmxxx + hcmyyy + 350, xccxxx + x1xxx - CdaidM, hdmxxx + hcmyyy + 350, xccxxx + x1xxx - xcotyyy - 300, hdmxxx + hcmyyy + 350, "LA.DIM", CaoChuMD, sl_thep_doc & "%%c" & fa_cc, "3", CaoChuMD, 0.7, "LA.TEXT", pthp, psh)
                AddLeader(xccxxx + x1xxx - xcotyyy + CdaidM, hdmxxx + hcmyyy + 350, xccxxx + x1xxx - xcotyyy + CdaidM, hdmxxx + hcmyyy + 350, xccxxx + x1xxx - xcotyyy - 300, hdmxxx + hcmyyy + 350, "LA.DIM", pthp, psh)
                AddDimSXC(xccxxx + x1xxx - xcotyyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, xccxxx + x1xxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, hdmxxx + hcmyyy + hcomxxx - hgxxx - 150, 0, pthp, psh)
                ' Level marks: %%p0.00 (%%p is the plus-minus code) at the footing top, and the
                ' full height in metres at the base, so a height of 1700 reads -1.7.
                NewProject("CAODO", "Data\Template.dwg")
                Insert_Block1(lx, hdmxxx + hcmyyy + hcomxxx, "CAODO", pthp, psh)
                AddTextSXC(lx + 150, hdmxxx + hcmyyy + hcomxxx + 62, "%%p0.00", CaoChuMD, "LA.TEXT", 0.7, 0, pthp, psh)
                Insert_Block1(lx, 0, "CAODO", pthp, psh)
                AddTextSXC(lx + 150, 62, "-" & (hdmxxx + hcmyyy + hcomxxx) / 1000, CaoChuMD, "LA.TEXT", 0.7, 0, pthp, psh)
                ' Axis line through xccxxx from below the blinding up to the bar top.
                Addline3(xccxxx, -btl - 100, xccxxx, hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc, "LA.TRUC", "ByLayer", 5, pthp, psh)
                ' Vertical chain on the left: blinding, pad, slope, neck up to the band, band and
                ' bar projection, then the total from base to top pushed out by KetCapDimMD. The
                ' horizontal chain below repeats the plan's X split plus the blinding on the
                ' right.
                AddDimSXC(-250, -btl, -250, 0, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0, -250, hdmxxx, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0 + hdmxxx, -250, 0 + hdmxxx + hcmyyy, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy, -250, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, -250, 0 + hdmxxx + hcmyyy + hcomxxx, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy + hcomxxx, -250, 0 + hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc, -400, 0, 90, pthp, psh)
                AddDimSXC(-250, 0, -250, 0 + hdmxxx + hcmyyy + hcomxxx, -400 - KetCapDimMD, 0, 90, pthp, psh)
                AddDimSXC(0, -250, 0 + xccxxx, -250, 0, -400, 0, pthp, psh)
                AddDimSXC(0 + xccxxx, -250, 0 + lx, -250, 0, -400, 0, pthp, psh)
                AddDimSXC(0 + lx, -250, 0 + lx + btl, -250, 0, -400, 0, pthp, psh)
                AddDimSXC(0, -250, 0 + lx, -250, 0, -400 - KetCapDimMD, 0, pthp, psh)
                ' The title is placed two text heights above the bar top.
                AddTextSXC(0, hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc + CaoChuMD * 2, "%%uMẶT CẮT A-A", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pthp, psh)

                ' Mặt cắt B-B
                Dim psh2 As Decimal = pt.Y + ly + 1500 + dich_md
                ' Section B-B is the same drawing taken along Y. It sits at the same height as
                ' A-A, 2000 beyond that section's far end, and uses ly, yccyyy, y1yyy, ycotxxx and
                ' ddcy where A-A uses lx, xccxxx, x1xxx, xcotyyy and ddc.
                Dim pthp2 As Decimal = pt.X + lx + 2000
                Addline1(ly, 0, 0, 0, "LA.BT", pthp2, psh2)
                Addline1(0, 0, 0, hdmxxx, "LA.BT", pthp2, psh2)
                Addline1(ly, 0, ly, hdmxxx, "LA.BT", pthp2, psh2)
                Addline1(0, hdmxxx, yccyyy + y1yyy - ycotxxx - ddcy, hdmxxx + hcmyyy, "LA.BT", pthp2, psh2)
                Addline1(ly, hdmxxx, yccyyy + y1yyy + ddcy, hdmxxx + hcmyyy, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy - ycotxxx - ddcy, hdmxxx + hcmyyy, yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy + ddcy, hdmxxx + hcmyyy, yccyyy + y1yyy, hdmxxx + hcmyyy, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy, yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy, hdmxxx + hcmyyy, yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, ly, hdmxxx + hcmyyy + hcomxxx - hgxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx, 0, hdmxxx + hcmyyy + hcomxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx, ly, hdmxxx + hcmyyy + hcomxxx, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx, yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx + 100, "LA.BT", pthp2, psh2)
                Addline1(yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx, yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx + 100, "LA.BT", pthp2, psh2)
                NetCatX(0 + yccyyy + y1yyy - ycotxxx, 0 + hdmxxx + hcmyyy + hcomxxx + 100, 0 + yccyyy + y1yyy, 0 + hdmxxx + hcmyyy + hcomxxx + 100, "LA.KHAC", 30, pthp2, psh2)
                NetCatY(0, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, 0 + hdmxxx + hcmyyy + hcomxxx, "LA.KHAC", 30, pthp2, psh2)
                NetCatY(0 + ly, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, 0 + ly, 0 + hdmxxx + hcmyyy + hcomxxx, "LA.KHAC", 30, pthp2, psh2)
                ' Mirrors the section A-A bar layers with the checkbox reversed: unchecked keeps
                ' mark 2 at the base, and checked lifts it by 30. The mark 2 count is lx / a_fa_y
                ' rounded.
                If Not cob_lop_duoi_x.Checked Then
                    AddPL4_Xdata_thep(70, 60, 30, 30, ly - 30, 30, ly - 70, 60, "LA.TC", 0, False, pthp2, psh2, 2, a_fa_x, Math.Round(lx / a_fa_y, 0))
                    Dim sl_y As Decimal = (ly - 160) / 200 + 1
                    Hacth_Array2(80, 45, 15, "LA.TC", "LA.TC", sl_y, 0, ly - 160, 0, pthp2, psh2)
                    KyHieuR(80, 45, 80, -220, 460, -220, "LA.DIM", CaoChuMD, "%%c" & fax & KyHieuCuaThep & fay, "1", CaoChuMD, 0.7, "LA.TEXT", pthp2, psh2)
                    AddLeader(280, 45, 80, -220, 460, -220, "LA.DIM", pthp2, psh2)
                    KyHieuL(ly - 130, 30, ly - 130, 190, ly - 130 - 315, 190, "LA.DIM", CaoChuMD, "%%c" & a_fa_x & KyHieuCuaThep & a_fa_y, "2", CaoChuMD, 0.7, "LA.TEXT", pthp2, psh2)
                Else
                    AddPL4_Xdata_thep(70, 60, 30, 30, ly - 30, 30, ly - 70, 60, "LA.TC", 0, False, pthp2, psh2 + 30, 2, a_fa_x, Math.Round(lx / a_fa_y, 0))
                    Dim sl_y As Decimal = (ly - 160) / 200 + 1
                    Hacth_Array2(80, 45, 15, "LA.TC", "LA.TC", sl_y, 0, ly - 160, 0, pthp2, psh2)
                    KyHieuR(80, 45, 80, -220, 460, -220, "LA.DIM", CaoChuMD, "%%c" & fax & KyHieuCuaThep & fay, "1", CaoChuMD, 0.7, "LA.TEXT", pthp2, psh2)
                    AddLeader(280, 45, 80, -220, 460, -220, "LA.DIM", pthp2, psh2)
                    KyHieuL(ly - 130, 60, ly - 130, 190, ly - 130 - 315, 190, "LA.DIM", CaoChuMD, "%%c" & a_fa_x & KyHieuCuaThep & a_fa_y, "2", CaoChuMD, 0.7, "LA.TEXT", pthp2, psh2)
                End If
                Dim tbx1 As Decimal = yccyyy + y1yyy - ycotxxx - DuongKinhXienMD + Cdaid + 40
                Dim tby1 As Decimal = 90
                Dim tbx2 As Decimal = yccyyy + y1yyy - ycotxxx - DuongKinhXienMD + Cdaid
                Dim tby2 As Decimal = 60
                Dim tbx3 As Decimal = yccyyy + y1yyy - ycotxxx - Cdaid + Cdaid
                Dim tby3 As Decimal = 60
                Dim tbx4 As Decimal = yccyyy + y1yyy - ycotxxx + Cdaid
                Dim tby4 As Decimal = 60 + Cdaid
                Dim tbx5 As Decimal = tbx4
                Dim tby5 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc
                Dim tbx6 As Decimal = tbx5 - 40
                Dim tby6 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - Cdaid
                Dim pbx1 As Decimal = yccyyy + y1yyy - Cdaid + DuongKinhXienMD - 40
                Dim pby1 As Decimal = 90
                Dim pbx2 As Decimal = yccyyy + y1yyy - Cdaid + DuongKinhXienMD
                Dim pby2 As Decimal = 60
                Dim pbx3 As Decimal = yccyyy + y1yyy - Cdaid + Cdaid
                Dim pby3 As Decimal = 60
                Dim pbx4 As Decimal = yccyyy + y1yyy - Cdaid
                Dim pby4 As Decimal = 60 + Cdaid
                Dim pbx5 As Decimal = pbx4
                Dim pby5 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc
                Dim pbx6 As Decimal = pbx4 + 40
                Dim pby6 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - Cdaid
                ' Same left-bar choice as in section A-A, keyed on y1yyy being equal to yccyyy.
                If y1yyy = yccyyy Then
                    Ve_Thep_Doc_Co_Cot1_XDATA_THEP(pbx1 - ycotxxx + 100, pby1, pbx2 - ycotxxx + 2 * Cdaid, pby2, pbx3 - ycotxxx + 2 * Cdaid, pby3, pbx4 - ycotxxx + 2 * Cdaid, pby4, pbx5 - ycotxxx + 2 * Cdaid, pby5, pbx6 - ycotxxx + 2 * Cdaid, pby6, "LA.TC", 0, -0.41421123542850447, pthp2, psh2, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                    HacthHCN(0, -btl, ly + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp2, psh2)
                Else
                    Ve_Thep_Doc_Co_Cot1_XDATA_THEP(tbx1, tby1, tbx2, tby2, tbx3, tby3, tbx4, tby4, tbx5, tby5, tbx6, tby6, "LA.TC", 0, 0.41421123542850447, pthp2, psh2, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                    HacthHCN(-btl, -btl, ly + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp2, psh2)
                    AddDimSXC(0 - btl, -250, 0, -250, 0, -400, 0, pthp2, psh2)
                End If
                Ve_Thep_Doc_Co_Cot1_XDATA_THEP(pbx1, pby1, pbx2, pby2, pbx3, pby3, pbx4, pby4, pbx5, pby5, pbx6, pby6, "LA.TC", 0, -0.41421123542850447, pthp2, psh2, 3, fa_cc, sl_fa_x_cc + sl_fa_y_cc)
                ' Intermediate bar spacing along Y: the inner size divided by sl_fa_y_cc / 2 + 1,
                ' and the array below adds that many copies. A 400 column, cover 30 and sl_fa_y_cc
                ' 4 give 340 / 3 = 113.
                Dim kc_thep2 As Integer = (ycotxxx - 2 * Cdaid) / (sl_fa_y_cc / 2 + 1)
                If y1yyy = yccyyy Then
                    Ve_Thep_Doc_Co_Cot_AR11(pbx1, tby1, pbx2, tby2, pbx3, tby3, pbx4, tby4, pbx5, tby5, pbx6, tby6, "LA.TC", 0, -0.41421123542850447, sl_fa_y_cc / 2 + 1, 0 - kc_thep2, pthp2, psh2)
                    HacthHCN(0, -btl, ly + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp2, psh2)
                Else
                    Ve_Thep_Doc_Co_Cot_AR11(tbx1, tby1, tbx2, tby2, tbx3, tby3, tbx4, tby4, tbx5, tby5, tbx6, tby6, "LA.TC", 0, 0.41421123542850447, sl_fa_y_cc / 2 + 1, kc_thep2, pthp2, psh2)
                    HacthHCN(-btl, -btl, ly + btl, 0, "LA.KHAC", "LA.KHAC", "AR-CONC", False, HatchBtMD, pthp2, psh2)
                    AddDimSXC(0 - btl, -250, 0, -250, 0, -400, 0, pthp2, psh2)
                End If
                ' Same stirrup count as in section A-A.
                Dim sl_dai2 As Integer = (hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - 200) / a_fa_dai_cc
                Ve_Line_Ar(pthp2 + yccyyy + y1yyy - ycotxxx + CdaidM, psh2 + 110, pthp2 + yccyyy + y1yyy - CdaidM, psh2 + 110, "LA.TD", 0, 0, sl_dai2, a_fa_dai_cc)
                For kk2 As Integer = 0 To hdmxxx + hcmyyy + hcomxxx + 30 * fa_cc - 200 Step a_fa_dai_cc
                    AddLeader(yccyyy + y1yyy - 120, 110 + kk2, yccyyy + y1yyy - 120, hdmxxx + hcmyyy + 190, yccyyy + y1yyy + 300, hdmxxx + hcmyyy + 190, "LA.DIM", pthp2, psh2)
                Next
                KyHieuR(yccyyy + y1yyy - 120, 110, yccyyy + y1yyy - 120, hdmxxx + hcmyyy + 190, yccyyy + y1yyy + 350, hdmxxx + hcmyyy + 190, "LA.DIM", CaoChuMD, "%%c" & fa_dai_cc & KyHieuCuaThep & a_fa_dai_cc, "4", 70, 0.7, "LA.TEXT", pthp2, psh2)
                Addline1(0, hdmxxx + hcmyyy + hcomxxx - 30, ly, hdmxxx + hcmyyy + hcomxxx - 30, "LA.TC", pthp2, psh2)
                Addline1(0, hdmxxx + hcmyyy + hcomxxx - hgxxx + 30, ly, hdmxxx + hcmyyy + hcomxxx - hgxxx + 30, "LA.TC", pthp2, psh2)
                Dim sl_thep_doc2 As Decimal = sl_fa_x_cc + sl_fa_y_cc
                KyHieuL(yccyyy + y1yyy - CdaidM, hdmxxx + hcmyyy + 350, yccyyy + y1yyy - CdaidM, hdmxxx + hcmyyy + 350, yccyyy + y1yyy - ycotxxx - 300, hdmxxx + hcmyyy + 350, "LA.DIM", CaoChuMD, sl_thep_doc2 & "%%c" & fa_cc, "3", CaoChuMD, 0.7, "LA.TEXT", pthp2, psh2)
                AddLeader(yccyyy + y1yyy - ycotxxx + CdaidM, hdmxxx + hcmyyy + 350, yccyyy + y1yyy - ycotxxx + CdaidM, hdmxxx + hcmyyy + 350, yccyyy + y1yyy - ycotxxx - 300, hdmxxx + hcmyyy + 350, "LA.DIM", pthp2, psh2)
                AddDimSXC(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx - hgxxx, yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx - hgxxx, 0, hdmxxx + hcmyyy + hcomxxx - hgxxx - 150, 0, pthp2, psh2)
                ' Ground line, soil blocks and level marks as in section A-A, placed at ly instead
                ' of lx.
                AddPL2(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, 0, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "LA.KHAC", 2, pthp2, psh2)
                AddPL2(yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, ly, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "LA.KHAC", 2, pthp2, psh2)
                NewProject("CAODO", "Data\Template.dwg")
                Insert_Block1(ly, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "CAODO", pthp2, psh2)
                AddTextSXC(ly + 150, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien + 62, "-" & CaodoThunhien / 1000, CaoChuMD, "LA.TEXT", 0.7, 0, pthp2, psh2)
                NewProject("dat_trai", "Data\Template.dwg")
                NewProject("dat_phai", "Data\Template.dwg")
                Insert_Block1(yccyyy + y1yyy - ycotxxx, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "dat_trai", pthp2, psh2)
                Insert_Block1(yccyyy + y1yyy, hdmxxx + hcmyyy + hcomxxx - CaodoThunhien, "dat_phai", pthp2, psh2)
                NewProject("CAODO", "Data\Template.dwg")
                Insert_Block1(ly, hdmxxx + hcmyyy + hcomxxx, "CAODO", pthp2, psh2)
                AddTextSXC(ly + 150, hdmxxx + hcmyyy + hcomxxx + 62, "%%p0.00", CaoChuMD, "LA.TEXT", 0.7, 0, pthp2, psh2)
                Insert_Block1(ly, 0, "CAODO", pthp2, psh2)
                AddTextSXC(ly + 150, 62, "-" & (hdmxxx + hcmyyy + hcomxxx) / 1000, CaoChuMD, "LA.TEXT", 0.7, 0, pthp2, psh2)
                Addline3(yccyyy, -btl - 100, yccyyy, hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc, "LA.TRUC", "ByLayer", 5, pthp2, psh2)
                ' Same vertical and horizontal dimension chains as in section A-A, laid out along
                ' ly.
                AddDimSXC(-250, -btl, -250, 0, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0, -250, hdmxxx, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0 + hdmxxx, -250, 0 + hdmxxx + hcmyyy, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy, -250, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy + hcomxxx - hgxxx, -250, 0 + hdmxxx + hcmyyy + hcomxxx, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0 + hdmxxx + hcmyyy + hcomxxx, -250, 0 + hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc, -400, 0, 90, pthp2, psh2)
                AddDimSXC(-250, 0, -250, 0 + hdmxxx + hcmyyy + hcomxxx, -400 - KetCapDimMD, 0, 90, pthp2, psh2)
                AddDimSXC(0, -250, 0 + yccyyy, -250, 0, -400, 0, pthp2, psh2)
                AddDimSXC(0 + yccyyy, -250, 0 + ly, -250, 0, -400, 0, pthp2, psh2)
                AddDimSXC(0 + ly, -250, 0 + ly + btl, -250, 0, -400, 0, pthp2, psh2)
                AddDimSXC(0, -250, 0 + ly, -250, 0, -400 - KetCapDimMD, 0, pthp2, psh2)
                AddTextSXC(0, hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc + CaoChuMD * 2, "%%uMẶT CẮT B-B", CaoChuMD * 1.5, "LA.TEXT", 0.7, 0, pthp2, psh2)

                ' Bảng thống kê thép
                Dim pthpms As Decimal = pt.X + 8000
                ' Each type gets one schedule row of height 360, stacked downward: type 1 at pt.Y
                ' + 1640 and type 2 at pt.Y + 1280. The rows sit at pt.X + 8000 and do not follow
                ' dich_md, so they stay together beside the first plan.
                Dim psbl As Decimal = pt.Y + 2000 - i * 360
                ' The header sits at the first row's fixed position and is inserted again on every
                ' pass at the same place.
                Dim psblbt As Decimal = pt.Y + 2000 - 360
                NewProject("TIEUDE.BTKD", "Data\Template.dwg")
                Insert_Block1(-150, 90 + 90 + 260, "TIEUDE.BTKD", pthpms, psblbt)
                ' Vertical grid lines at fixed X from -150 to 1740, each spanning four sub-rows of
                ' height 90 from +90 to -270, one sub-row for each bar mark 1 to 4.
                Addline1(-150, 0 + 90, -150, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0, 0 + 90, 0, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 100, 0 + 90, 0 + 100, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 705, 0 + 90, 0 + 705, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 830, 0 + 90, 0 + 830, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 1050, 0 + 90, 0 + 1050, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 1175, 0 + 90, 0 + 1175, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 1300, 0 + 90, 0 + 1300, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 1520, 0 + 90, 0 + 1520, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 + 1740, 0 + 90, 0 + 1740, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                Addline1(0 - 150, 0 - 90 - 180, 0 + 1740, 0 - 90 - 180, "LA.BT", pthpms, psbl)
                ' Horizontal separators are drawn only across the 0 to 100 and 705 to 1740
                ' columns; the 100 to 705 column stays open across all four sub-rows.
                Addline1(0, 0, 0 + 100, 0, "LA.BT", pthpms, psbl)
                Addline1(0, 0 - 90, 0 + 100, 0 - 90, "LA.BT", pthpms, psbl)
                Addline1(0, 0 - 90 - 90, 0 + 100, 0 - 90 - 90, "LA.BT", pthpms, psbl)
                Addline1(0 + 705, 0, 0 + 1740, 0, "LA.BT", pthpms, psbl)
                Addline1(0 + 705, 0 - 90, 0 + 1740, 0 - 90, "LA.BT", pthpms, psbl)
                Addline1(0 + 705, 0 - 90 - 90, 0 + 1740, 0 - 90 - 90, "LA.BT", pthpms, psbl)
                ' Rotated type name in the -150 to 0 column.
                AddTextSXC(0 - 60, 0 - 90 - 120, "MÓNG MĐ" & i & " (SL: " & sl_mong_don & ")", 25, "LA.TEXT", 0.7, 90, pthpms, psbl)
                ' he_so_tl scales total length × diameter² into each mark's xlm, rounded to two
                ' places. The four xlm values are only summed into sum_xlm for the tagging
                ' entities at the end.
                Dim he_so_tl As Decimal = 0.00000616537558266997D
                ' Mark 1: bar length is lx less the cover at both ends, and bars per footing are
                ' ly / fay rounded, times the footing count. With lx 1600, cover 30, ly 1600, fay
                ' 200 and 2 footings, that gives bars 1540 long, 8 per footing, 16 in all and a
                ' total length of 24640.
                Dim DaiDuoi As Decimal = lx - 2 * Cdaid
                Dim DuongKinhD As Decimal = fax
                Dim xx As Decimal = lx - 2 * Cdaid
                Dim yy As Decimal = Math.Round(ly / fay, 0)
                Dim zz As Decimal = yy * sl_mong_don
                Dim sl1dm As Decimal = xx * zz
                Dim xlm As Decimal = Math.Round(sl1dm * he_so_tl * fax ^ 2, 2)
                ' The schedule row receives the length, the diameter, the per-footing count and
                ' the footing count, not the computed xlm.
                Add_TK_Type1_Ex_MD(pthpms, psbl, 1, xx, DuongKinhD, yy, sl_mong_don)
                ' Mark 2 swaps the directions: length ly less the cover, count lx / a_fa_y
                ' rounded.
                Dim DaiDuoi2 As Decimal = ly - 2 * Cdaid
                Dim DuongKinh As Decimal = a_fa_x
                Dim xx2 As Decimal = ly - 2 * Cdaid
                Dim yy2 As Decimal = Math.Round(lx / a_fa_y, 0)
                Dim zz2 As Decimal = yy2 * sl_mong_don
                Dim sl1dm2 As Decimal = xx2 * zz2
                Dim xlm2 As Decimal = Math.Round(sl1dm2 * he_so_tl * a_fa_x ^ 2, 2)
                Add_TK_Type1_Ex_MD(pthpms, psbl - 90, 2, xx2, DuongKinh, yy2, sl_mong_don)
                ' Mark 3: vertical length from the base to the bar top less the cover, plus the
                ' foot DuongKinhXienMD for the cut length; sl_fa_x_cc + sl_fa_y_cc bars per
                ' footing.
                Dim L4 As Decimal = hdmxxx + hcmyyy + hcomxxx + DuongKinhDaiMD * fa_cc - Cdaid
                Dim DuongKinh4 As Decimal = fa_cc
                Dim KC4h As Decimal = L4 + DuongKinhXienMD
                Dim sl4d As Decimal = sl_fa_x_cc + sl_fa_y_cc
                Dim zz4 As Decimal = sl4d * sl_mong_don
                Dim sl1dm4 As Decimal = KC4h * zz4
                Dim xlm4 As Decimal = Math.Round(sl1dm4 * he_so_tl * fa_cc ^ 2, 2)
                Add_TK_Type5_Ex_MD(pthpms, psbl - 180, 3, DuongKinhXienMD, L4, DuongKinh4, sl4d, sl_mong_don)
                ' Mark 4 stirrup: the legs are the column sizes less the cover, 60 per hook, and
                ' the cut length is twice the sum of the legs plus 120. A 400 by 400 column with
                ' cover 30 gives (340 + 340) × 2 + 120 = 1480. The count uses the same formula as
                ' the plan's stirrup count.
                Dim xx6 As Decimal = ycotxxx - 2 * Cdaid
                Dim yy6 As Decimal = xcotyyy - 2 * Cdaid
                Dim zz6 As Decimal = 60
                Dim DuongKinh6 As Decimal = fa_dai_cc
                Dim zzz6 As Decimal = (xx6 + yy6) * 2 + 120
                Dim sl_de4 As Decimal = Math.Round((hdmxxx + hcmyyy + hcomxxx - 150) / a_fa_dai_cc, 0) + 1
                Dim sl_de8 As Decimal = sl_de4 * sl_mong_don
                Dim sl16 As Decimal = zzz6 * sl_de8
                Dim xlm6 As Decimal = Math.Round(sl16 * he_so_tl * fa_dai_cc ^ 2, 2)
                Add_TK_Type13_Ex_MD(pthpms, psbl - 270, 4, xx6, yy6, zz6, DuongKinh6, sl_de4, sl_mong_don)
                ' Labels every grouped line with MĐ- and its type number at its midpoint, shifted
                ' 100 left and 100 up, with text height 200; the midpoints come from the grouping
                ' pass.
                Dim aass As Decimal = 200
                For Each pl As Point3d In Thong_Ke_List(i).Point3dCollection
                    molDraw_ORGLT.Add_Text_M_SMText_LT_with_Height_Rotation1(pl.X - 100, pl.Y + 100, "MĐ-" & i, aass, 0)
                Next

                ' sum_xlm totals the xlm values of the four marks.
                Dim sum_xlm As Decimal = xlm + xlm2 + xlm4 + xlm6
                ' Caret-joined record of nine values in this order: btl, lx, ly, hdmxxx, hcmyyy,
                ' hcomxxx, xcotyyy, ycotxxx and sum_xlm, for example
                ' 100^1600^1600^300^200^1200^400^400^52.3.
                Dim Thong_Ke_Filedl As String = (btl & "^" & lx & "^" & ly & "^" & hdmxxx & "^" & hcmyyy & "^" & hcomxxx & "^" & xcotyyy & "^" & ycotxxx & "^" & sum_xlm)
                ' A line of length 10 at the plan origin carries the record.
                Add_Line_Xdata_MONGDON(0, 0, 10, 0, Thong_Ke_Filedl, pt.X, pt.Y + dich_md)
                ' A line of length 1 carrying all 22 values of the type is placed at pt itself,
                ' without dich_md, so the line of every type lands at the same spot.
                Add_Line_With_XData(0, 0, 1, 0, lx, ly, xccxxx, yccyyy, btl, hdmxxx, hcmyyy, hcomxxx, hgxxx, xcotyyy, ycotxxx, x1xxx, y1yyy, fax, fay, a_fa_x, a_fa_y, sl_fa_x_cc, sl_fa_y_cc, fa_cc, fa_dai_cc, a_fa_dai_cc, pt.X, pt.Y)
                ' A polyline along the plan's bottom edge carries the summary values, including
                ' sum_xlm.
                Add_PL_Xdata_MD(0, 0, lx, 0, btl, lx, ly, hdmxxx, hcmyyy, hcomxxx, xcotyyy, ycotxxx, sum_xlm, pt.X, pt.Y + dich_md)
            Next
        End If
    End Sub
#End Region '  ket thuc thong ke
End Class
