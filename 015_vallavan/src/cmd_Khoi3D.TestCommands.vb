Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.HinhKhoi3d
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic

''' <summary>
''' The two commands of cmd_Khoi3D that pick their point through mdl_ve (moved here from cmd_Khoi3D.vb).
''' </summary>
Partial Public Class cmd_Khoi3D

    ''' <summary>
    ''' Draws a fixed six-sided prism in plan view, on layer LA.TC, at a picked point.
    ''' </summary>
    <CommandMethod("VEKHOI_SXCAD")>
    Sub ve_khoi3d_test()
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt khối...")
        If SYS_GET_OUT2 = True Then Exit Sub
        Using EDs.DOC.LockDocument

            Hinh6Canh(pt.X, pt.Y, "Lưu chuỗi HTT", "LA.TC", 200, 300, 400,
                 10, 20, 30, 40,
                "MB", mdl_khoi3Ds.Khoi3dMongCoc6Canh)

        End Using
    End Sub

    ''' <summary>
    ''' Reads the selected tagged outlines, merges equal shapes, prints each one's values, and
    ''' redraws the merged set as single footings above a picked point.
    ''' </summary>
    <CommandMethod("DOCKHOI_SXCAD")>
    Sub doc_khoi3d_test()
        '$$ Chọn đối tượng đã được tạo thành KHOI3d (ktra Object Data)
        Dim Tths = Tao_Thep.EDs.Select(EDs.ED, 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH")
        ' With no tagged outline selected, the command ends before asking for a point; Tths(0)
        ' below relies on this check.
        If Tths.Count = 0 Then Exit Sub

        '$$ Chọn tất cả đối tượng khác của KHOI3D  (objectdata chứa [MIVELIA.HK3])
        Dim TCT = Tao_Thep.EDs.SelectAll(EDs.ED, 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT")
        '$$ Chọn điểm chèn

        mdl_ve.ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt khối...")
        If SYS_GET_OUT2 = True Then Exit Sub

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument

            '$$ Lần lượt đọc khối
            Using Trans = Curs.StartTransaction(Tths(0).Database)
                Dim All_TCT = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(TCT, Nothing)
                Dim All_Tths As New List(Of Khoi3d)
                For Each IdTh In Tths
                    Dim TT = TryCast(Trans.GetObject(IdTh, OpenMode.ForRead, False, True), Polyline)
                    If TT.IsNN Then
                        ' Each outline is paired with the first curve in All_TCT whose bounds'
                        ' MiddleCenter lies inside the outline's bounds. With several such curves
                        ' only the first counts, and with none, Nothing goes to ReadFrom.
                        Dim ChInsidePoly = All_TCT.FirstOrDefault(Function(x) Tao_Thep.GeometryExtensions.Inside(x.Bounds.Value.MiddleCenter, TT.Bounds.Value))
                        Dim K3d = Khoi3d.ReadFrom(TT, ChInsidePoly, True, True)
                        ' Results that are Nothing, have no Block name, or have a type not in
                        ' SupportSteelDrawing are dropped without a message.
                        If K3d IsNot Nothing AndAlso
                            Not String.IsNullOrEmpty(K3d.Block) AndAlso
                            Khoi3d.SupportSteelDrawing.Contains(K3d.LoaiKhoi) Then

                            All_Tths.Add(K3d)
                            EDs.ED.WriteMessage(K3d.ToString)
                            EDs.ED.WriteMessage(vbCrLf)

                            For Each R In Khoi3d.BlockTH(K3d.LoaiKhoi)
                                ' GetProperty returns Nothing for a name that is not a public
                                ' property of Khoi3d, and GetValue then throws, so every name in
                                ' BlockTH must match a property.
                                EDs.ED.WriteMessage(vbTab & R & "=" & K3d.GetType.GetProperty(R).GetValue(K3d))
                            Next
                            EDs.ED.WriteMessage(vbCrLf)
                        End If
                    End If
                Next

                ' Shapes are merged in reading order, so the first outline of each group decides
                ' its position in the redraw.
                Dim DictM_M3d As New List(Of Khoi3d)
                If All_Tths.Count > 0 Then
                    For Each M In All_Tths
                        ' Eq decides which shapes count as the same. The first one found stays in
                        ' the list and takes the summed SL1 and SLA, so its GhiChu and other
                        ' fields are kept. For example, three equal footings read with SL1 = 1, 2,
                        ' 1 leave one entry with SL1 = 4.
                        Dim MM = DictM_M3d.FirstOrDefault(Function(x) x.Eq(M))
                        If MM Is Nothing Then
                            DictM_M3d.Add(M)
                        Else
                            MM.SL1 += M.SL1
                            MM.SLA += M.SLA
                        End If
                    Next
                End If
                If DictM_M3d.Count > 0 Then
                    ' Each merged shape is redrawn as a section ("MD") of its own LoaiKhoi; single
                    ' footings and unknown shapes go through HinhMongDon. SLCauKien is passed as 1,
                    ' so HinhMongDon rebuilds SLA from SL1, and the summed M.SLA is not used there.
                    For Each M In DictM_M3d
                        ' Each shape is stacked above pt by its list index times its own height
                        ' plus 1000. For example, a shape at index 2 with H+H1+H2+H3 = 1500 lands at
                        ' pt.Y + 2 × 2500 = pt.Y + 5000.
                        Dim y0 = pt.Y + DictM_M3d.IndexOf(M) * (M.H + M.H1 + M.H2 + M.H3 + 1000)
                        Select Case M.LoaiKhoi
                            Case Khoi3dType.HinhHopChuNhat : HinhHopChuNhat(pt.X, y0, M.GhiChu, "LA.TC", M.L1, M.L2, M.H, "MD", M.SH, M.SL1, M.SLA)
                            Case Khoi3dType.HinhMong : HinhMong(pt.X, y0, M.GhiChu, "LA.TC", M.B1, M.B2, M.B3, M.L1, M.L2, M.L3, M.H1, M.H2, "MD", M.SH, M.SL1, M.SLA)
                            Case Khoi3dType.HinhTruTron : HinhTruTron(pt.X, y0, M.GhiChu, "LA.TC", M.D, M.H, "MD", M.SH, M.SL1, M.SLA)
                            Case Khoi3dType.Hinh5Canh : Hinh5Canh(pt.X, y0, M.GhiChu, "LA.TC", M.L1, M.L2, M.H, M.V1, M.V2, "MD", M.SH, M.SL1, M.SLA)
                            Case Khoi3dType.Hinh6Canh : Hinh6Canh(pt.X, y0, M.GhiChu, "LA.TC", M.L1, M.L2, M.H, M.V1, M.V2, M.V3, M.V4, "MD", M.SH, M.SL1, M.SLA)
                            Case Else : HinhMongDon(pt.X, y0,
                                     M.GhiChu, "LA.TC", M.B1, M.B2, M.B3,
                                     M.L1, M.L2, M.L3, M.H1, M.H2, M.H3,
                                     M.V1, M.V2, M.V3, M.V4, "MD", mdl_khoi3Ds.Khoi3dMongDon, M.SL1, M.SLA, "TENCK", 1)
                        End Select

                        MsgBox(M.GhiChu)
                    Next
                End If
                Trans.Commit()
            End Using

        End Using
    End Sub


End Class
