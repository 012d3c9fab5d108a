Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.Curves
Imports vallavan.Mat_Bang_Dam.Coords
Imports vallavan.Mat_Bang_Dam.MarkupExtensions1
Imports vallavan.Panel_in_place
Imports vallavan.Tao_Thep
Imports vallavan.Tao_Thep.MyCommands

Namespace Shop_Thep_Dam
Module BeThepMdl
    ''' <summary>
    ''' Registry-style path under which the bend height "BeThepD" is stored and read back later in
    ''' this module.
    ''' </summary>
    Property kpath = "vallaVan\\BeTHep"

    ''' <summary>
    ''' Bends a steel bar curve at a picked line by raising every vertex beyond the line's end by a
    ''' stored height, then re-saves the bar's steel data.
    ''' </summary>
    Sub CutPolyline_auto()
        Dim ed = Curs.Editor
        Dim line = Voids.GetLine(ed)
        If line Is Nothing Then Return
        ' Picked lines shorter than one drawing unit are ignored.
        If line.Length < 1 Then Return

        ' Only line-type entities (DXF type code 0) on the layer returned by LA_TC (code 8) can be
        ' picked.
        Dim ss = New SelectionFilter({New TypedValue(0, "*LINE"),
                                     New TypedValue(8, LA_TC())})

        Dim pps As PromptSelectionResult
        pps = ed.SelectFence(line.Coordinates, ss)
        ' If the fence crosses no bar, the user picks one bar directly instead.
        If pps.Status <> PromptStatus.OK Then
            EDs.WriteLine("Vui lòng chọn thanh thép cần Nhấn Thép", "")
            Dim t As New DBText
            t.Height = Math.Max(0.01, VIEWSIZE() * 0.005)
            t.TextString = "Chọn thanh thép cần Nhấn thép"
            t.Position = line.StartPoint
            Dim opt As New PromptSelectionOptions With {.SingleOnly = True,
                .MessageForAdding = "Select a single object: "
            }
            pps = ed.GetSelection(opt, ss)
            MarkupExtensions1.ClearMarkup(ed)
            If pps.Status <> PromptStatus.OK Then Return
        End If

        ' Asks for the bend height, defaulting to 50, and stores it under kpath so the Regs.Get
        ' call below can read it.
        Dim stt = Vars.Get(kpath, "BeThepD", "NHẬP CHIỀU CAO NHẤN THÉP", 50, True, False, True)
        If stt <> PromptStatus.OK Then Return
        Dim db = Curs.Database
        Using ts = Curs.StartTransaction(db)
            Dim msp = ts.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            ' Only the first selected curve is bent; the final True also opens it if it sits on a
            ' locked layer.
            Dim cr As Curve = ts.GetObject(pps.Value.GetObjectIds()(0), OpenMode.ForWrite, False, True)
            Dim cl As Tao_Thep.SteelInfor = Tao_Thep.SteelInfor.ReadFrom(cr)
            ReadStFromTaoThep(cl)
            Dim lowerleft = InsertSteelBlocks2.GetLowerLeft(line.StartPoint, line.EndPoint)
            Dim upperright = InsertSteelBlocks2.GetUpperRight(line.StartPoint, line.EndPoint)
            ' The rotation turns the work about the line's midpoint so the comparison and shift
            ' below run along the X and Y axes; it is undone at the end.
            Dim mt = Matrix3d.Rotation(Mat_Bang_Dam.Point3dExtensions.GetAngleTo(lowerleft, upperright), Vector3d.ZAxis, line.MidPoint)
            If cr.IsNN Then
                Dim l As Line = TryCast(cr, Line)
                ' A plain Line is swapped for a polyline with the same ends and properties so
                ' vertices can be inserted.
                If l.IsNN Then 'dam phu
                    Dim p = FromVertexs(l.StartPoint, l.EndPoint)
                    p.SetPropertiesFrom(l)
                    p.ToDatabase(ts, msp)
                    l.Erase(True)
                    cr = p
                End If
                ' The picked line and the curve get the same rotation so their coordinates stay
                ' comparable.
                line.TransformBy(mt)
                cr.TransformBy(mt)
                Dim xh = Panel_in_place.Regs.Get(kpath, "BeThepD", 0, Nothing)
                Dim vtrack = Vector3d.YAxis * xh
                If xh <> 0 Then
                    line.EndPoint += vtrack
                End If
                ' Example: height 50, vertex X values 0, 100 and 200, line end X 150: only the
                ' vertex at 200 moves up 50, min becomes 2, and the line's two ends are inserted
                ' at index 2 to form the bend.
                Dim coor = cr.Coordinates
                Dim min = -1
                For i = 0 To coor.Count - 1
                    If coor(i).X > line.EndPoint.X Then
                        If min < 0 Then min = i
                        coor(i) += vtrack
                    End If
                Next
                If min > 0 Then
                    coor.Insert(min, line.StartPoint)
                    coor.Insert(min + 1, line.EndPoint)
                    coor = coor.RemoveDuplicate().RemoveStraight(0.01)
                    Mat_Bang_Dam.Coords.Set(cr, coor, ts)
                End If

                ' Matches the bar again from its new shape before its data is saved onto it.
                cl.FindMatchSteel(cr, False)
                cl.SaveTo(cr)
                cr.TransformBy(mt.Inverse)
            End If

            ts.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Fills blank member name and quantities from the open Tao_Thep window, if there is one.
    ''' </summary>
    Sub ReadStFromTaoThep(cl As Tao_Thep.SteelInfor)
        If _TaoThepWPF Is Nothing Then Return
        If String.IsNullOrEmpty(cl.CauKien) Then
            cl.CauKien = _TaoThepWPF.TenCK.Text
        End If
        If String.IsNullOrEmpty(cl.SL1) Then
            cl.SL1 = "1"
        End If
        ' Total count is per-member count times member count, each at least 1: "2" and "3" give
        ' "6".
        If String.IsNullOrEmpty(cl.SLA) Then
            cl.SLA = (Math.Max(Maths.CInt(cl.SL1, 1), 1) *
                      Math.Max(1, Maths.CInt(_TaoThepWPF.SoluongCK.Text, 1))).ToString
        End If
    End Sub

End Module
End Namespace
