' Reads polylines the user picks into Khoi3d descriptions, merges equal ones, and draws three
' views plus a steel schedule for each single-foundation entry below a picked point. Inputs are
' picked polylines tagged "MIVELIA.HK3.TTH". Clones of every polyline tagged "MIVELIA.HK3.TCT" are
' passed to ReadFrom with each input. Reading, merging and drawing share one transaction on the
' database of the first picked polyline. The summary table is drawn after the commit, while the
' document lock is still held.
Imports ACSMGR = Autodesk.AutoCAD.Internal.Utils
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports mgd = Autodesk.AutoCAD.Internal.Utils
Imports vallavan.sxBasic
Imports sxcad.sxCurd
Imports sxcad.mdl_selects
Imports sxcad.mdl_entGets
Imports sxcad.mdl_Utils
Imports sxcad.sxCadWriter
Imports vallavan.sxBasic.VbLanguageExts
Imports System.Runtime.CompilerServices
Partial Public Class cls_mongDonNew
    <CommandMethod("XMD_SXCAD")>
    Public Shared Sub doc_khoi3d_test()
        molSYS_VAR2.TuyenTinh = sys_MongDonNew.TuyenTinh_MD

        ' If nothing is picked, the command ends before it asks for a point.
        Dim EDs = Mat_Bang_Dam.EDs.Select(ED, {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH"})

        If EDs.Count = 0 Then Exit Sub

        Dim EDSplit = Mat_Bang_Dam.EDs.SelectAll(ED, {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT"})


        ' A cancelled pick sets SYS_GET_OUT2, and the command ends before the document is locked.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt mặt cắt...")
        If SYS_GET_OUT2 Then Exit Sub


        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using dc = doc.LockDocument

            Dim ThT As New List(Of Mat_Bang_Dam.CauKienInfor)

            Using acTrans As Transaction = StartTransaction(EDs(0).Database)
                Dim Curves = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(EDSplit, Nothing)

                Dim ListKhoi3D As New List(Of HinhKhoi3d.Khoi3d)
                For Each tt As ObjectId In EDs
                    ' TryCast gives Nothing for ids that are not polylines.
                    Dim T As Polyline = TryCast(acTrans.GetObject(tt, OpenMode.ForRead, False, True), Polyline)
                    If T.IsNN Then
                        ' E is the clone with the same ObjectId, or Nothing when no clone matches.
                        Dim E = Curves.FirstOrDefault(Function(x) x.ObjectId = T.ObjectId)
                        Dim Khoi3d = HinhKhoi3d.Khoi3d.ReadFrom(T, E, True, True)
                        ' Entries with no block name, or whose LoaiKhoi is not in
                        ' SupportSteelDrawing, are dropped without a message.
                        If Khoi3d IsNot Nothing AndAlso
                Not String.IsNullOrEmpty(Khoi3d.Block) AndAlso
                HinhKhoi3d.Khoi3d.SupportSteelDrawing.Contains(Khoi3d.LoaiKhoi) Then

                            ListKhoi3D.Add(Khoi3d)
                            ED.WriteMessage(Khoi3d.ToString)
                            ED.WriteMessage(vbCrLf)

                            ' Each property that BlockTH names for this type is read by reflection
                            ' and echoed to the command line.
                            For Each x As String In HinhKhoi3d.Khoi3d.BlockTH(Khoi3d.LoaiKhoi)
                                ED.WriteMessage(vbTab & x & "=" & Khoi3d.GetType.GetProperty(x).GetValue(Khoi3d))
                            Next
                            ED.WriteMessage(vbCrLf)

                        End If
                    End If
                Next

                Dim Khoi3ds As New List(Of HinhKhoi3d.Khoi3d)

                If ListKhoi3D.Count > 0 Then
                    For Each k3d In ListKhoi3D
                        ' Duplicates are found with Equals, and the first occurrence keeps the
                        ' summed counts. For example, SL1 values of 2 and 3 merge into one entry
                        ' with SL1 5.
                        Dim Khoi3D0 As HinhKhoi3d.Khoi3d = Khoi3ds.FirstOrDefault(Function(x) x.Equals(k3d))
                        If Khoi3D0 Is Nothing Then
                            Khoi3ds.Add(k3d)
                        Else
                            With Khoi3D0
                                .SL1 += k3d.SL1
                                .SLA += k3d.SLA
                            End With
                        End If
                    Next
                End If

                If Khoi3ds.Count > 0 Then
                    Dim x0 As Double = 0
                    Dim w As Double = 2000, h As Double = 2000
                    ' Only single-foundation entries are drawn, and x0 is how far the current row
                    ' sits below the picked point.
                    For Each Khoi3d In Khoi3ds.Where(Function(x) x.LoaiKhoi = HinhKhoi3d.Khoi3dType.HinhMongDon)
                        ' With L1+L2+L3 = 2500 and B1+B2+B3 = 2000, X2 = 4500 and Y2 = 4000. These
                        ' place the second view to the right and the third view below.
                        Dim Y1 = x0, X2 As Double = h + (Khoi3d.L1 + Khoi3d.L2 + Khoi3d.L3), Y2 = h + (Khoi3d.B1 + Khoi3d.B2 + Khoi3d.B3)

                        ' The last argument is SLCauKien times the merged SLA.
                        VeMongMDDon(pt.X, pt.Y - Y1, Khoi3d.GhiChu, Khoi3d.B1, Khoi3d.B2, Khoi3d.B3, Khoi3d.L1, Khoi3d.L2, Khoi3d.L3, Khoi3d.H1, Khoi3d.H2, Khoi3d.H3, Khoi3d.V1, Khoi3d.V2, Khoi3d.V3, Khoi3d.V4, Khoi3d.SH, Khoi3d.SL1, Khoi3d.SLA, Khoi3d.CauKien, Khoi3d.SLCauKien * Khoi3d.SLA)
                        VeMongMCDon(pt.X + X2, pt.Y - Y1, Khoi3d.GhiChu, Khoi3d.B1, Khoi3d.B2, Khoi3d.B3, Khoi3d.L1, Khoi3d.L2, Khoi3d.L3, Khoi3d.H1, Khoi3d.H2, Khoi3d.H3, Khoi3d.V1, Khoi3d.V2, Khoi3d.V3, Khoi3d.V4, Khoi3d.SH, Khoi3d.SL1, Khoi3d.SLA, Khoi3d.CauKien, Khoi3d.SLCauKien * Khoi3d.SLA)
                        VeMongMBDon(pt.X, pt.Y - Y1 - Y2, Khoi3d.GhiChu, Khoi3d.B1, Khoi3d.B2, Khoi3d.B3, Khoi3d.L1, Khoi3d.L2, Khoi3d.L3, Khoi3d.H1, Khoi3d.H2, Khoi3d.H3, Khoi3d.V1, Khoi3d.V2, Khoi3d.V3, Khoi3d.V4, Khoi3d.SH, Khoi3d.SL1, Khoi3d.SLA, Khoi3d.CauKien, Khoi3d.SLCauKien * Khoi3d.SLA)

                        ' The schedule sits at twice the total L to the right, and its result
                        ' feeds the summary table.
                        Dim MatBang = ThongKeThep(pt.X + 2 * (Khoi3d.L1 + Khoi3d.L2 + Khoi3d.L3), pt.Y - Y1, Khoi3d.GhiChu, Khoi3d.B1, Khoi3d.B2, Khoi3d.B3, Khoi3d.L1, Khoi3d.L2, Khoi3d.L3, Khoi3d.H1, Khoi3d.H2, Khoi3d.H3, Khoi3d.V1, Khoi3d.V2, Khoi3d.V3, Khoi3d.V4, Khoi3d.SH, Khoi3d.SL1, Khoi3d.SLA, Khoi3d.CauKien, Khoi3d.SLCauKien * Khoi3d.SLA)
                        ThT.Add(MatBang)
                        ' Continuing the example with H1+H2+H3 = 800, the next row starts 800 +
                        ' 4000 + 2000 + 2000 = 8800 lower.
                        x0 += Khoi3d.H1 + Khoi3d.H2 + Khoi3d.H3 + Y2 + (Khoi3d.B1 + Khoi3d.B2 + Khoi3d.B3) + w
                    Next

                End If

                acTrans.Commit()

            End Using

            ' The table is placed 10,000 units right of the picked point, at the same height. It
            ' is drawn even when ThT is empty.
            Dim dx As Double = pt.X + 10_000
            Dim pt2 = New Point3d(dx, pt.Y, 0)
            Mat_Bang_Dam.TongHopBlockSteels.DrawTable(ThT, pt2)

        End Using

    End Sub


End Class
