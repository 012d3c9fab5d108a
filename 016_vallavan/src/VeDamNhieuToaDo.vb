' Draws reinforced concrete beam details in AutoCAD from two, three or four top points, giving a
' beam of one, two or three spans whose spans may slope. The points come either from the vertices
' of selected lightweight polylines, sorted left to right (ChonDamNhieuToaDo), or from point picks
' chosen by the span flags on a DamNhieuToaDo (bwp). Both paths check span lengths and levels,
' then hand the points and settings to VeDam1Nhip, VeDam2Nhip or VeDam3Nhip. Each of those builds
' numbered outline and bar corners in two parallel arrays, A for X and B for Y, and then asks for
' an insertion point through the shared pt and cancel flag SYS_GET_OUT2. Inside one lock and
' transaction it draws the outline, main bars, stirrup zones, labels, dimensions and cross-section
' views, shifted so that P1 lands on the picked point. The two commands at the end only print
' polyline vertices.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Keeps no fields of its own. The methods share pt and SYS_GET_OUT2, which this module uses
''' without declaring, so a vertex listing command and a beam drawing can overwrite each other's pt.
''' </summary>
Public Module VeDamNhieuToaDo
    ''' <summary>
    ''' Turns each selected lightweight polyline into one beam. Its vertices, ordered by X, are the
    ''' top points, and the vertex count picks the span count: 2 gives one span, 3 gives two, 4
    ''' gives three. A beam that fails a length or level check ends the whole method, so polylines
    ''' after it in the selection are not drawn. A wrong vertex count only prints a message and
    ''' moves on to the next polyline.
    ''' </summary>
    Public Sub ChonDamNhieuToaDo(cl As DamNhieuToaDo)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim tv(0) As TypedValue
        ' The DXF start code limits the prompt to LWPOLYLINE entities, so the TryCast below
        ' normally succeeds; the Nothing test still guards it.
        tv(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE")
        Dim f As New SelectionFilter(tv)
        Dim so As PromptSelectionResult = ed.GetSelection(f)
        ' A cancelled or empty selection leaves nothing to draw, and nothing has been opened yet.
        If so.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        ' Each polyline is read in its own transaction, which is committed before any drawing
        ' starts. The drawing methods therefore open their own lock and transaction with no read
        ' still pending.
        For Each polyid As ObjectId In so.Value.GetObjectIds()
            Dim Dams As New List(Of Point3d)
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim poly As Polyline = TryCast(tr.GetObject(polyid, OpenMode.ForRead), Polyline)
                ' Continue For leaves the Using block, which disposes the read-only transaction
                ' without Commit; nothing was changed, so nothing is lost.
                If poly Is Nothing Then Continue For

                For i As Integer = 0 To poly.NumberOfVertices - 1
                    Dams.Add(poly.GetPoint3dAt(i))
                Next
                ' Nếu polyline đóng thì bỏ điểm cuối
                If poly.Closed AndAlso Dams.Count > 1 Then
                    ' Only a closing vertex that repeats the first one is dropped. A closed
                    ' polyline that does not repeat its first vertex keeps its count, so a closed
                    ' three-vertex polyline still counts as three top points.
                    If Dams(0).IsEqualTo(Dams(Dams.Count - 1)) Then
                        Dams.RemoveAt(Dams.Count - 1)
                    End If
                End If
                tr.Commit()
            End Using
            ' Sắp xếp Dams theo trục X tăng dần
            Dams = Dams.OrderBy(Function(p) p.X).ToList()
            ' Dams was sorted by X just above, so P1 is the leftmost point whatever direction the
            ' polyline was drawn in. For example, vertices (5000,0) then (0,0) become P1 = (0,0)
            ' and P2 = (5000,0). LINQ OrderBy is stable, so equal X values keep their vertex
            ' order.
            Select Case Dams.Count
                Case 2
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    ' The beam is refused when DaiAB for P1 and P2 comes out under 999. Exit Sub
                    ' then ends the method, and any remaining selected polylines are skipped too.
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài dầm quá ngắn!")
                        Exit Sub
                    End If
                    ' No document lock is taken here, unlike the two-span and three-span cases;
                    ' VeDam1Nhip locks the document itself before it writes.
                    VeDam1Nhip(cl, P1, P2)

                Case 3
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    Dim P3 As Point3d = Dams(2)

                    ' Both spans, P1 to P2 and P2 to P3, must reach the 999 limit. The first short
                    ' span ends the method for all remaining polylines.
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 OrElse DaiAB(P3.X, P3.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài các nhịp dầm dầm quá ngắn!")
                        Exit Sub
                    End If
                    ' A beam is rejected only when every pair of the three points differs in Y by
                    ' less than 500, that is, a nearly level two-span beam. For example, Y values
                    ' 0, 300, 0 give differences 300, 0 and 300 and are rejected. Values 0, 600, 0
                    ' give 600, 0 and 600, so the first pair passes and drawing continues.
                    If Math.Abs(P1.Y - P2.Y) < 500 AndAlso Math.Abs(P1.Y - P3.Y) < 500 AndAlso Math.Abs(P2.Y - P3.Y) < 500 Then
                        NorlazoLoi("Dầm có cao độ Y không phù hợp!")
                        Exit Sub
                    End If
                    ' The same rule applies to X. Because the points are sorted by X, the outer
                    ' gap between P1 and P3 is at least either inner gap, so this test trips
                    ' exactly when P1 and P3 lie within 500 of each other in X.
                    If Math.Abs(P1.X - P2.X) < 500 AndAlso Math.Abs(P1.X - P3.X) < 500 AndAlso Math.Abs(P2.X - P3.X) < 500 Then
                        NorlazoLoi("Dầm có cao độ X không phù hợp!")
                        Exit Sub
                    End If
                    ' The lock is held for the whole drawing call; VeDam2Nhip also takes a lock of
                    ' its own inside it.
                    Using doc.LockDocument()
                        VeDam2Nhip(cl, P1, P2, P3)
                    End Using

                Case 4
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    Dim P3 As Point3d = Dams(2)
                    Dim P4 As Point3d = Dams(3)

                    ' These checks read P1, P2 and P3. P4 is used only by VeDam3Nhip, which
                    ' accepts just the two zigzag level patterns and stops with a message for any
                    ' other.
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 OrElse DaiAB(P3.X, P3.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài các nhịp dầm dầm quá ngắn!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.Y - P2.Y) < 500 AndAlso Math.Abs(P1.Y - P3.Y) < 500 AndAlso Math.Abs(P2.Y - P3.Y) < 500 Then
                        NorlazoLoi("Dầm có cao độ Y không phù hợp!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.X - P2.X) < 500 AndAlso Math.Abs(P1.X - P3.X) < 500 AndAlso Math.Abs(P2.X - P3.X) < 500 Then
                        NorlazoLoi("Dầm có cao độ X không phù hợp!")
                        Exit Sub
                    End If
                    Using doc.LockDocument()
                        VeDam3Nhip(cl, P1, P2, P3, P4)
                    End Using

                Case Else
                    ' Any other count prints the count and moves on to the next polyline. This is
                    ' the one rejection that does not end the method.
                    NorlazoLoi(vbLf & $"Polyline có {Dams.Count} đỉnh → Không phù hợp.")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Takes the top points from picks instead of a polyline. The flags Dam1Nhip, Dam2Nhip and
    ''' Dam3Nhip are tested in that order, so the first true one decides between two, three and four
    ''' picks. Points are used in pick order without sorting, so P1 is the first pick even if it
    ''' lies to the right. The same 999 length limit and 500 level limits as ChonDamNhieuToaDo
    ''' apply. The whole sequence, drawing included, runs under one document lock from EDs.DOC().
    ''' </summary>
    Sub bwp(cl As DamNhieuToaDo)

        Using EDs.DOC().LockDocument()
            If cl.Dam1Nhip Then
                ' Chọn 2 điểm
                Dim Dams As List(Of Point3d) = Get2Points()
                ' A Nothing result or fewer than two points gives a message instead of a drawing;
                ' any points beyond the second are ignored.
                If Dams IsNot Nothing AndAlso Dams.Count >= 2 Then
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    'Lưu ý kick thước ngắn nhất dầm là 999, bắt lỗi để người dùng biết
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài dầm quá ngắn!")
                        Exit Sub
                    End If
                    VeDam1Nhip(cl, P1, P2)
                Else
                    NorlazoLoi("Chưa chọn đủ 2 điểm!")
                End If
            ElseIf cl.Dam2Nhip Then
                ' Chọn 3 điểm
                Dim Dams As List(Of Point3d) = Get3Points()
                ' Three picks become P1, P2 and P3 in pick order. Because they are not sorted, the
                ' X test below looks at all three pairwise gaps and not just the outer one.
                If Dams IsNot Nothing AndAlso Dams.Count >= 3 Then
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    Dim P3 As Point3d = Dams(2)
                    'Lưu ý kick thước ngắn nhất dầm là 999, bắt lỗi để người dùng biết
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 OrElse DaiAB(P3.X, P3.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài các nhịp dầm dầm quá ngắn!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.Y - P2.Y) < 500 AndAlso Math.Abs(P1.Y - P3.Y) < 500 AndAlso Math.Abs(P2.Y - P3.Y) < 500 Then
                        NorlazoLoi("Dầm có cao độ Y không phù hợp!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.X - P2.X) < 500 AndAlso Math.Abs(P1.X - P3.X) < 500 AndAlso Math.Abs(P2.X - P3.X) < 500 Then
                        NorlazoLoi("Dầm có cao độ X không phù hợp!")
                        Exit Sub
                    End If
                    VeDam2Nhip(cl, P1, P2, P3)
                Else
                    NorlazoLoi("Chưa chọn đủ 3 điểm!")
                End If
            ElseIf cl.Dam3Nhip Then
                ' Chọn 4 điểm
                Dim Dams As List(Of Point3d) = Get4Points()
                ' Four picks give the three-span case. As in the polyline path, the checks below
                ' read only the first three points, and VeDam3Nhip decides whether the level
                ' pattern of all four can be drawn.
                If Dams IsNot Nothing AndAlso Dams.Count >= 4 Then
                    Dim P1 As Point3d = Dams(0)
                    Dim P2 As Point3d = Dams(1)
                    Dim P3 As Point3d = Dams(2)
                    Dim P4 As Point3d = Dams(3)
                    'Lưu ý kick thước ngắn nhất dầm là 999, bắt lỗi để người dùng biết
                    If DaiAB(P1.X, P1.Y, P2.X, P2.Y) < 999 OrElse DaiAB(P3.X, P3.Y, P2.X, P2.Y) < 999 Then
                        NorlazoLoi("Chiều dài các nhịp dầm dầm quá ngắn!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.Y - P2.Y) < 500 AndAlso Math.Abs(P1.Y - P3.Y) < 500 AndAlso Math.Abs(P2.Y - P3.Y) < 500 Then
                        NorlazoLoi("Dầm có cao độ Y không phù hợp!")
                        Exit Sub
                    End If
                    If Math.Abs(P1.X - P2.X) < 500 AndAlso Math.Abs(P1.X - P3.X) < 500 AndAlso Math.Abs(P2.X - P3.X) < 500 Then
                        NorlazoLoi("Dầm có cao độ X không phù hợp!")
                        Exit Sub
                    End If
                    VeDam3Nhip(cl, P1, P2, P3, P4)
                Else
                    NorlazoLoi("Chưa chọn đủ 4 điểm!")
                End If
            Else
                ' Reached when none of the three span flags is set.
                NorlazoLoi("Chưa hỗ trợ!")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Draws a three-span beam whose top points must zigzag in level: either P2 high and P3 low, or
    ''' P2 low and P3 high. Any other pattern prints a message before anything is drawn. Numbered
    ''' points sit in A (X) and B (Y) at the same index; the arrays reach 68, but the indices used
    ''' run only up to 50. All geometry is worked out in the picks' own coordinates first. The
    ''' insertion point is asked for only afterwards, and each draw call receives the shift
    ''' x_tam_cot, y_tam_cot rather than moved coordinates.
    ''' </summary>
    Sub VeDam3Nhip(cl As DamNhieuToaDo, P1 As Point3d, P2 As Point3d, P3 As Point3d, P4 As Point3d)
        Dim A(68) As Double, B(68) As Double
        ' Anchorage lengths are the factor Lneo times the bar diameter, rounded to whole units.
        ' For example, Lneo 30 with DK1 20 gives 600 for the top bars, and with DK2 16 gives 480
        ' for the bottom bars.
        Dim Thep_Neo_Tren As Double = Math.Round(cl.Lneo * cl.DK1, 0)
        Dim Thep_Neo_Duoi As Double = Math.Round(cl.Lneo * cl.DK2, 0)
        Dim Thep_Noi_Day As Double = Math.Round(cl.Lnoi * cl.DK1, 0)
        ' Bc1 is how far each support end drops below the top points. It is at least 650, and at
        ' least the top anchorage leg plus cover at both ends, so the leg fits inside the support.
        ' Lneo 30, DK1 20 and NorlazoVeThep 25 give Thep_Neo_Tren 600 and Bc1 = max(650, 650) = 650.
        ' With DK1 25 it becomes 750 + 50 = 800.
        Dim Bc1 As Double = Math.Max(Thep_Neo_Tren + 2 * cl.NorlazoVeThep, 650)

        'TỌA ĐỘ Cơ BẢN
        A(1) = P1.X
        B(1) = P1.Y
        A(2) = P2.X
        B(2) = P2.Y
        A(3) = P3.X
        B(3) = P3.Y
        A(4) = P4.X
        B(4) = P4.Y
        ' The support outlines hang below the end points. Point 5 lies Bc1 straight below P4 and
        ' point 6 a further Bc to the left, so the right support is Bc wide and its cut end lies
        ' Bc1 below the top point. Points 12 and 11 mirror this under P1, with 11 to the right of
        ' 12. For example, P1 at (0,0) with Bc 300 and Bc1 650 gives 12 at (0,−650) and 11 at
        ' (300,−650).
        A(5) = A(4)
        B(5) = B(4) - Bc1
        A(6) = A(5) - cl.Bc
        B(6) = B(5)
        A(12) = A(1)
        B(12) = B(1) - Bc1
        A(11) = A(12) + cl.Bc
        B(11) = B(12)

        ' offsetPointD returns a line as a pair of points. With distance H it gives the bottom
        ' face of the beam under each top span, and the crossings of these faces become the bottom
        ' outline corners 7 to 10.
        Dim toa_do_vuong_goc_ngoai_ve_trai = offsetPointD(A(1), B(1), A(2), B(2), cl.H)
        Dim toa_do_ngoai_ve_trai1 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item1
        Dim toa_do_ngoai_ve_trai2 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item2
        Dim toa_do_vuong_goc_ngoai_ve_giua = offsetPointD(A(2), B(2), A(3), B(3), cl.H)
        Dim toa_do_ngoai_ve_giua1 As Point3d = toa_do_vuong_goc_ngoai_ve_giua.Item1
        Dim toa_do_ngoai_ve_giua2 As Point3d = toa_do_vuong_goc_ngoai_ve_giua.Item2
        Dim toa_do_vuong_goc_ngoai_ve_phai = offsetPointD(A(3), B(3), A(4), B(4), cl.H)
        Dim toa_do_ngoai_ve_phai1 As Point3d = toa_do_vuong_goc_ngoai_ve_phai.Item1
        Dim toa_do_ngoai_ve_phai2 As Point3d = toa_do_vuong_goc_ngoai_ve_phai.Item2

        ' The vertical pair at A(6), 100 above and below B(6), stands for the line x = A(6), the
        ' inner face of the right support. Crossing it with the right span's bottom face gives
        ' corner 7, and corner 10 is found the same way at x = A(11) on the left.
        Dim T_A7 As Point3d = Giao(New Point3d(toa_do_ngoai_ve_phai1.X, toa_do_ngoai_ve_phai1.Y, 0), New Point3d(toa_do_ngoai_ve_phai2.X, toa_do_ngoai_ve_phai2.Y, 0), New Point3d(A(6), B(6) - 100, 0), New Point3d(A(6), B(6) + 100, 0))
        A(7) = T_A7.X
        B(7) = T_A7.Y

        ' Corner 8 is where the bottom faces of the middle and right spans meet, under P3. Corner
        ' 9 is the same for the left and middle spans, under P2. A sharper bend moves these
        ' corners further from the point above them.
        Dim T_A8 As Point3d = Giao(New Point3d(toa_do_ngoai_ve_giua1.X, toa_do_ngoai_ve_giua1.Y, 0), New Point3d(toa_do_ngoai_ve_giua2.X, toa_do_ngoai_ve_giua2.Y, 0), New Point3d(toa_do_ngoai_ve_phai1.X, toa_do_ngoai_ve_phai1.Y, 0), New Point3d(toa_do_ngoai_ve_phai2.X, toa_do_ngoai_ve_phai2.Y, 0))
        A(8) = T_A8.X
        B(8) = T_A8.Y

        Dim T_A9 As Point3d = Giao(toa_do_ngoai_ve_trai1, toa_do_ngoai_ve_trai2, toa_do_ngoai_ve_giua1, toa_do_ngoai_ve_giua2)
        A(9) = T_A9.X
        B(9) = T_A9.Y

        Dim T_A10 As Point3d = Giao(toa_do_ngoai_ve_trai1, toa_do_ngoai_ve_trai2, New Point3d(A(11), B(11) - 100, 0), New Point3d(A(11), B(11) + 100, 0))
        A(10) = T_A10.X
        B(10) = T_A10.Y

        ' These are lines at cover distance NorlazoVeThep inside each outline edge, including both
        ' support faces. Their crossings give the top bar corners 15, 16, 39 and 28, so the bar
        ' turns down inside each support.
        Dim toa_do_vuong_goc_trong_doc_trai = offsetPointD(A(12), B(12), A(1), B(1), cl.NorlazoVeThep)
        Dim toa_do_trong_doc_trai1 As Point3d = toa_do_vuong_goc_trong_doc_trai.Item1
        Dim toa_do_trong_doc_trai2 As Point3d = toa_do_vuong_goc_trong_doc_trai.Item2
        Dim toa_do_vuong_goc_trong_nhip1 = offsetPointD(A(1), B(1), A(2), B(2), cl.NorlazoVeThep)
        Dim toa_do_trong_nhip11 As Point3d = toa_do_vuong_goc_trong_nhip1.Item1
        Dim toa_do_trong_nhip12 As Point3d = toa_do_vuong_goc_trong_nhip1.Item2
        Dim toa_do_vuong_goc_trong_nhip2 = offsetPointD(A(2), B(2), A(3), B(3), cl.NorlazoVeThep)
        Dim toa_do_trong_nhip21 As Point3d = toa_do_vuong_goc_trong_nhip2.Item1
        Dim toa_do_trong_nhip22 As Point3d = toa_do_vuong_goc_trong_nhip2.Item2
        Dim toa_do_vuong_goc_trong_nhip3 = offsetPointD(A(3), B(3), A(4), B(4), cl.NorlazoVeThep)
        Dim toa_do_trong_nhip31 As Point3d = toa_do_vuong_goc_trong_nhip3.Item1
        Dim toa_do_trong_nhip32 As Point3d = toa_do_vuong_goc_trong_nhip3.Item2
        Dim toa_do_vuong_goc_trong_doc_phai = offsetPointD(A(4), B(4), A(5), B(5), cl.NorlazoVeThep)
        Dim toa_do_trong_doc_phai1 As Point3d = toa_do_vuong_goc_trong_doc_phai.Item1
        Dim toa_do_trong_doc_phai2 As Point3d = toa_do_vuong_goc_trong_doc_phai.Item2

        Dim toado_d15 As Point3d = Giao(toa_do_trong_doc_trai1, toa_do_trong_doc_trai2, toa_do_trong_nhip11, toa_do_trong_nhip12)
        A(15) = toado_d15.X
        B(15) = toado_d15.Y
        A(14) = A(15)
        B(14) = B(15) - Thep_Neo_Tren
        ' The top bar's left end is built here. Point 14 lies Thep_Neo_Tren straight below corner
        ' 15, so the leg runs down inside the support. Point 13 is the hook end, worked out from
        ' 14 and 15 with the cover and −45. For example, 15 at Y −25 with Thep_Neo_Tren 600 gives
        ' 14 at Y −625.
        Dim toado_d13 As Point3d = ToaDoMocthep_angle(New Point3d(A(14), B(14), 0), toado_d15, cl.NorlazoVeThep, -45, False)
        A(13) = toado_d13.X
        B(13) = toado_d13.Y

        Dim toado_d16 As Point3d = Giao(toa_do_trong_nhip11, toa_do_trong_nhip12, toa_do_trong_nhip21, toa_do_trong_nhip22)
        A(16) = toado_d16.X
        B(16) = toado_d16.Y

        Dim toado_d39 As Point3d = Giao(toa_do_trong_nhip21, toa_do_trong_nhip22, toa_do_trong_nhip31, toa_do_trong_nhip32)
        A(39) = toado_d39.X
        B(39) = toado_d39.Y

        Dim toado_d28 As Point3d = Giao(toa_do_trong_nhip31, toa_do_trong_nhip32, toa_do_trong_doc_phai1, toa_do_trong_doc_phai2)
        A(28) = toado_d28.X
        B(28) = toado_d28.Y
        ' The right support leg mirrors the left one: 27 lies the same anchorage length below 28,
        ' and hook 26 uses +45 instead of −45.
        A(27) = A(28)
        B(27) = B(28) - Thep_Neo_Tren
        Dim toado_d26 As Point3d = ToaDoMocthep_angle(New Point3d(A(27), B(27), 0), toado_d28, cl.NorlazoVeThep, 45, False)
        A(26) = toado_d26.X
        B(26) = toado_d26.Y

        'xác định đáp r thì phần bên trái dã ngược lại
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR6 = offsetPointT(A(11), B(11), A(10), B(10), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR61 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR6.Item1
        Dim toa_do_ngoai_ve_phai_dapR62 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR6.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR5 = offsetPointT(A(10), B(10), A(9), B(9), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR51 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR5.Item1
        Dim toa_do_ngoai_ve_phai_dapR52 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR5.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR4 = offsetPointT(A(9), B(9), A(8), B(8), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR41 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR4.Item1
        Dim toa_do_ngoai_ve_phai_dapR42 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR4.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR3 = offsetPointT(A(8), B(8), A(7), B(7), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR31 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR3.Item1
        Dim toa_do_ngoai_ve_phai_dapR32 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR3.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR2 = offsetPointT(A(7), B(7), A(6), B(6), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR21 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR2.Item1
        Dim toa_do_ngoai_ve_phai_dapR22 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR2.Item2

        Dim toado_d22 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR61, toa_do_ngoai_ve_phai_dapR62, toa_do_ngoai_ve_phai_dapR51, toa_do_ngoai_ve_phai_dapR52)
        A(22) = toado_d22.X
        B(22) = toado_d22.Y
        ' Both bottom bar legs stop at the level of the top bar legs. Point 21 takes its Y from
        ' 14, and point 33 takes its Y from 27, so the top and bottom legs in one support end at
        ' the same height.
        A(21) = A(22)
        B(21) = B(14)
        Dim toado_d20 As Point3d = ToaDoMocthep_angle(New Point3d(A(21), B(21), 0), toado_d22, cl.NorlazoVeThep, 45, False)
        A(20) = toado_d20.X
        B(20) = toado_d20.Y

        Dim toado_d40 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR51, toa_do_ngoai_ve_phai_dapR52, toa_do_ngoai_ve_phai_dapR41, toa_do_ngoai_ve_phai_dapR42)
        A(40) = toado_d40.X
        B(40) = toado_d40.Y

        Dim toado_d35 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR41, toa_do_ngoai_ve_phai_dapR42, toa_do_ngoai_ve_phai_dapR31, toa_do_ngoai_ve_phai_dapR32)
        A(35) = toado_d35.X
        B(35) = toado_d35.Y

        Dim toado_d34 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR31, toa_do_ngoai_ve_phai_dapR32, toa_do_ngoai_ve_phai_dapR21, toa_do_ngoai_ve_phai_dapR22)
        A(34) = toado_d34.X
        B(34) = toado_d34.Y
        A(33) = A(34)
        B(33) = B(27)
        Dim toado_d32 As Point3d = ToaDoMocthep_angle(New Point3d(A(33), B(33), 0), toado_d34, cl.NorlazoVeThep, -45, False)
        A(32) = toado_d32.X
        B(32) = toado_d32.Y

        'thep đai
        Dim ToaDOTD11 As Point3d
        Dim ToaDOTD21 As Point3d
        Dim ToaDOTD31 As Point3d
        Dim ToaDOTD41 As Point3d
        Dim ToaDOTD51 As Point3d
        Dim ToaDOTD61 As Point3d
        Dim ToaDOTD71 As Point3d
        Dim ToaDOTD81 As Point3d
        Dim Pt_MD51_17 As Point3d
        ' This branch covers up-down-up, with P2 a high point and P3 a low point; equal levels
        ' satisfy both comparisons. For example, Y values 0, 800, 0, 800 take this branch, while
        ' 800, 0, 800, 0 take the next one. Values 0, 800, 900, 0 match neither, because P2 is
        ' below P3 but P1 is below P2, so drawing stops.
        If P1.Y <= P2.Y AndAlso P2.Y >= P3.Y AndAlso P3.Y <= P4.Y Then
            ' Point 36 is where span 1's top cover line (15 to 16) meets span 2's bottom cover
            ' line (40 to 35). Bar 4 runs along the bottom from the right support and passes 35 to
            ' reach 36. DoanThangTrungAB then gives 37 from 36, 15 and Thep_Neo_Duoi, and 38 is
            ' the hook. At the high point P2, span 2's bottom bar therefore carries on into the
            ' top of span 1.
            Dim toado As Point3d = Giao(toado_d15, toado_d16, toado_d40, toado_d35)
            A(36) = toado.X
            B(36) = toado.Y

            ' vẽ đai 1
            Dim toado_d As Point3d = DoanThangTrungAB(toado, toado_d15, Thep_Neo_Duoi)
            A(37) = toado_d.X
            B(37) = toado_d.Y
            Dim toado_d11 As Point3d = ToaDoMocthep_angle(toado_d, toado, cl.NorlazoVeThep, -45, False)
            A(38) = toado_d11.X
            B(38) = toado_d11.Y
            'vẽ đai 2
            Dim toado_d1 As Point3d = Giao(toado_d16, toado_d39, toado_d22, toado_d40)
            A(23) = toado_d1.X
            B(23) = toado_d1.Y
            Dim toado_d100 As Point3d = DoanThangTrungAB(toado_d1, toado_d39, Thep_Neo_Duoi)
            A(24) = toado_d100.X
            B(24) = toado_d100.Y
            Dim toado_d2 As Point3d = ToaDoMocthep_angle(toado_d100, toado_d1, cl.NorlazoVeThep, 45, False)
            A(25) = toado_d2.X
            B(25) = toado_d2.Y
            'vẽ đai 3
            Dim toado_d31 As Point3d = Giao(toado_d40, toado_d35, toado_d39, toado_d28)
            A(29) = toado_d31.X
            B(29) = toado_d31.Y
            Dim toado_d4 As Point3d = DoanThangTrungAB(toado_d31, toado_d40, Thep_Neo_Tren)
            A(30) = toado_d4.X
            B(30) = toado_d4.Y
            Dim toado_d3 As Point3d = ToaDoMocthep_angle(toado_d4, toado_d31, cl.NorlazoVeThep, 45, False)
            A(31) = toado_d3.X
            B(31) = toado_d3.Y
            'vẽ đai 4
            Dim toado_d9 As Point3d = Giao(toado_d35, toado_d34, toado_d16, toado_d39)
            A(17) = toado_d9.X
            B(17) = toado_d9.Y
            Dim toado_d10 As Point3d = DoanThangTrungAB(toado_d9, toado_d34, Thep_Neo_Tren)
            A(18) = toado_d10.X
            B(18) = toado_d10.Y
            Dim toado_d50 As Point3d = ToaDoMocthep_angle(toado_d10, toado_d9, cl.NorlazoVeThep, -45, False)
            A(19) = toado_d50.X
            B(19) = toado_d50.Y

            ' Stirrup-zone ends are perpendiculars of length H − 2·NorlazoVeThep, the clear height
            ' between the top and bottom bar lines. H 500 with cover 25 gives 450. The True/False
            ' argument differs from zone to zone and belongs with its point pair.
            Dim toa_do_vuong_goc_tren_TRON41 = GiaoVuongGoc_DaiAB(New Point3d(A(22), B(22), 0), New Point3d(A(40), B(40), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(41) = toa_do_vuong_goc_tren_TRON41.X
            B(41) = toa_do_vuong_goc_tren_TRON41.Y
            Dim toa_do_vuong_goc_tren_TRON42 = GiaoVuongGoc_DaiAB(New Point3d(A(37), B(37), 0), New Point3d(A(15), B(15), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(42) = toa_do_vuong_goc_tren_TRON42.X
            B(42) = toa_do_vuong_goc_tren_TRON42.Y
            Dim toa_do_vuong_goc_tren_TRON43 = GiaoVuongGoc_DaiAB(New Point3d(A(40), B(40), 0), New Point3d(A(22), B(22), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(43) = toa_do_vuong_goc_tren_TRON43.X
            B(43) = toa_do_vuong_goc_tren_TRON43.Y
            Dim toa_do_vuong_goc_tren_TRON44 = GiaoVuongGoc_DaiAB(New Point3d(A(40), B(40), 0), New Point3d(A(35), B(35), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(44) = toa_do_vuong_goc_tren_TRON44.X
            B(44) = toa_do_vuong_goc_tren_TRON44.Y
            Dim toa_do_vuong_goc_tren_TRON45 = GiaoVuongGoc_DaiAB(New Point3d(A(24), B(24), 0), New Point3d(A(16), B(16), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(45) = toa_do_vuong_goc_tren_TRON45.X
            B(45) = toa_do_vuong_goc_tren_TRON45.Y
            Dim toa_do_vuong_goc_tren_TRON46 = GiaoVuongGoc_DaiAB(New Point3d(A(30), B(30), 0), New Point3d(A(35), B(35), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(46) = toa_do_vuong_goc_tren_TRON46.X
            B(46) = toa_do_vuong_goc_tren_TRON46.Y
            Dim toa_do_vuong_goc_tren_TRON47 = GiaoVuongGoc_DaiAB(New Point3d(A(39), B(39), 0), New Point3d(A(16), B(16), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(47) = toa_do_vuong_goc_tren_TRON47.X
            B(47) = toa_do_vuong_goc_tren_TRON47.Y
            Dim toa_do_vuong_goc_tren_TRON48 = GiaoVuongGoc_DaiAB(New Point3d(A(39), B(39), 0), New Point3d(A(28), B(28), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(48) = toa_do_vuong_goc_tren_TRON48.X
            B(48) = toa_do_vuong_goc_tren_TRON48.Y
            Dim toa_do_vuong_goc_tren_TRON49 = GiaoVuongGoc_DaiAB(New Point3d(A(18), B(18), 0), New Point3d(A(34), B(34), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(49) = toa_do_vuong_goc_tren_TRON49.X
            B(49) = toa_do_vuong_goc_tren_TRON49.Y
            Dim toa_do_vuong_goc_tren_TRON50 = GiaoVuongGoc_DaiAB(New Point3d(A(34), B(34), 0), New Point3d(A(18), B(18), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(50) = toa_do_vuong_goc_tren_TRON50.X
            B(50) = toa_do_vuong_goc_tren_TRON50.Y

            ' Each ToaDOTD point is the midpoint of one zone-end line, running from a bar point to
            ' its perpendicular partner. Pt_MD51_17 does the same for the line from 42 to 37.
            ' These midpoints are the ends of the leader lines drawn for the stirrup labels.
            ToaDOTD11 = MidPointAB(New Point3d(A(50), B(50), 0), New Point3d(A(34), B(34), 0))
            ToaDOTD21 = MidPointAB(New Point3d(A(18), B(18), 0), New Point3d(A(49), B(49), 0))
            ToaDOTD31 = MidPointAB(New Point3d(A(39), B(39), 0), New Point3d(A(48), B(48), 0))
            ToaDOTD41 = MidPointAB(New Point3d(A(39), B(39), 0), New Point3d(A(47), B(47), 0))
            ToaDOTD51 = MidPointAB(New Point3d(A(30), B(30), 0), New Point3d(A(46), B(46), 0))
            ToaDOTD61 = MidPointAB(New Point3d(A(24), B(24), 0), New Point3d(A(45), B(45), 0))
            ToaDOTD71 = MidPointAB(New Point3d(A(44), B(44), 0), New Point3d(A(40), B(40), 0))
            ToaDOTD81 = MidPointAB(New Point3d(A(43), B(43), 0), New Point3d(A(40), B(40), 0))
            Pt_MD51_17 = MidPointAB(New Point3d(A(42), B(42), 0), New Point3d(A(37), B(37), 0))

        ElseIf P1.Y >= P2.Y AndAlso P2.Y <= P3.Y AndAlso P3.Y >= P4.Y Then
            ' This branch covers down-up-down, the mirror of the first pattern. Point 36 now joins
            ' span 1's bottom cover line with span 2's top cover line at the low point P2. Bar 3
            ' comes from the right support along the top and turns there, then runs toward 22 by
            ' Thep_Neo_Duoi.
            Dim toado As Point3d = Giao(toado_d22, toado_d40, toado_d39, toado_d16)
            A(36) = toado.X
            B(36) = toado.Y
            ' vẽ đai 1
            Dim toado_d As Point3d = DoanThangTrungAB(toado, toado_d22, Thep_Neo_Duoi)
            A(37) = toado_d.X
            B(37) = toado_d.Y
            Dim toado_d11 As Point3d = ToaDoMocthep_angle(toado_d, toado, cl.NorlazoVeThep, 45, False)
            A(38) = toado_d11.X
            B(38) = toado_d11.Y
            'vẽ đai 2
            Dim toado_d1 As Point3d = Giao(toado_d40, toado_d35, toado_d15, toado_d16)
            A(23) = toado_d1.X
            B(23) = toado_d1.Y
            Dim toado_d100 As Point3d = DoanThangTrungAB(toado_d1, toado_d35, Thep_Neo_Duoi)
            A(24) = toado_d100.X
            B(24) = toado_d100.Y
            Dim toado_d2 As Point3d = ToaDoMocthep_angle(toado_d100, toado_d1, cl.NorlazoVeThep, -45, False)
            A(25) = toado_d2.X
            B(25) = toado_d2.Y
            'vẽ đai 3
            Dim toado_d31 As Point3d = Giao(toado_d16, toado_d39, toado_d35, toado_d34)
            A(29) = toado_d31.X
            B(29) = toado_d31.Y
            Dim toado_d4 As Point3d = DoanThangTrungAB(toado_d31, toado_d16, Thep_Neo_Tren)
            A(30) = toado_d4.X
            B(30) = toado_d4.Y
            Dim toado_d3 As Point3d = ToaDoMocthep_angle(toado_d4, toado_d31, cl.NorlazoVeThep, -45, False)
            A(31) = toado_d3.X
            B(31) = toado_d3.Y
            'vẽ đai 4
            Dim toado_d9 As Point3d = Giao(toado_d35, toado_d40, toado_d28, toado_d39)
            A(17) = toado_d9.X
            B(17) = toado_d9.Y
            Dim toado_d10 As Point3d = DoanThangTrungAB(toado_d9, toado_d28, Thep_Neo_Tren)
            A(18) = toado_d10.X
            B(18) = toado_d10.Y
            Dim toado_d50 As Point3d = ToaDoMocthep_angle(toado_d10, toado_d9, cl.NorlazoVeThep, 45, False)
            A(19) = toado_d50.X
            B(19) = toado_d50.Y

            ' The zone-end points 41 to 50 are rebuilt for this pattern and pair with different
            ' bar points than in the first branch. The True or False value changes with each pair,
            ' so the zone corner lists in the drawing section must be kept in step with this
            ' block.
            Dim toa_do_vuong_goc_tren_TRON41 = GiaoVuongGoc_DaiAB(New Point3d(A(22), B(22), 0), New Point3d(A(40), B(40), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(41) = toa_do_vuong_goc_tren_TRON41.X
            B(41) = toa_do_vuong_goc_tren_TRON41.Y
            Dim toa_do_vuong_goc_tren_TRON42 = GiaoVuongGoc_DaiAB(New Point3d(A(37), B(37), 0), New Point3d(A(40), B(40), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(42) = toa_do_vuong_goc_tren_TRON42.X
            B(42) = toa_do_vuong_goc_tren_TRON42.Y
            Dim toa_do_vuong_goc_tren_TRON43 = GiaoVuongGoc_DaiAB(New Point3d(A(16), B(16), 0), New Point3d(A(15), B(15), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(43) = toa_do_vuong_goc_tren_TRON43.X
            B(43) = toa_do_vuong_goc_tren_TRON43.Y
            Dim toa_do_vuong_goc_tren_TRON44 = GiaoVuongGoc_DaiAB(New Point3d(A(16), B(16), 0), New Point3d(A(39), B(39), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(44) = toa_do_vuong_goc_tren_TRON44.X
            B(44) = toa_do_vuong_goc_tren_TRON44.Y
            Dim toa_do_vuong_goc_tren_TRON45 = GiaoVuongGoc_DaiAB(New Point3d(A(24), B(24), 0), New Point3d(A(35), B(35), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(45) = toa_do_vuong_goc_tren_TRON45.X
            B(45) = toa_do_vuong_goc_tren_TRON45.Y
            Dim toa_do_vuong_goc_tren_TRON46 = GiaoVuongGoc_DaiAB(New Point3d(A(30), B(30), 0), New Point3d(A(39), B(39), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(46) = toa_do_vuong_goc_tren_TRON46.X
            B(46) = toa_do_vuong_goc_tren_TRON46.Y
            Dim toa_do_vuong_goc_tren_TRON47 = GiaoVuongGoc_DaiAB(New Point3d(A(35), B(35), 0), New Point3d(A(40), B(40), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(47) = toa_do_vuong_goc_tren_TRON47.X
            B(47) = toa_do_vuong_goc_tren_TRON47.Y
            Dim toa_do_vuong_goc_tren_TRON48 = GiaoVuongGoc_DaiAB(New Point3d(A(35), B(35), 0), New Point3d(A(34), B(34), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(48) = toa_do_vuong_goc_tren_TRON48.X
            B(48) = toa_do_vuong_goc_tren_TRON48.Y
            Dim toa_do_vuong_goc_tren_TRON49 = GiaoVuongGoc_DaiAB(New Point3d(A(18), B(18), 0), New Point3d(A(28), B(28), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(49) = toa_do_vuong_goc_tren_TRON49.X
            B(49) = toa_do_vuong_goc_tren_TRON49.Y
            Dim toa_do_vuong_goc_tren_TRON50 = GiaoVuongGoc_DaiAB(New Point3d(A(34), B(34), 0), New Point3d(A(35), B(35), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(50) = toa_do_vuong_goc_tren_TRON50.X
            B(50) = toa_do_vuong_goc_tren_TRON50.Y

            ToaDOTD11 = MidPointAB(New Point3d(A(50), B(50), 0), New Point3d(A(34), B(34), 0))
            ToaDOTD21 = MidPointAB(New Point3d(A(18), B(18), 0), New Point3d(A(49), B(49), 0))
            ToaDOTD31 = MidPointAB(New Point3d(A(35), B(35), 0), New Point3d(A(48), B(48), 0))
            ToaDOTD41 = MidPointAB(New Point3d(A(35), B(35), 0), New Point3d(A(47), B(47), 0))
            ToaDOTD51 = MidPointAB(New Point3d(A(30), B(30), 0), New Point3d(A(46), B(46), 0))
            ToaDOTD61 = MidPointAB(New Point3d(A(24), B(24), 0), New Point3d(A(45), B(45), 0))
            ToaDOTD71 = MidPointAB(New Point3d(A(44), B(44), 0), New Point3d(A(16), B(16), 0))
            ToaDOTD81 = MidPointAB(New Point3d(A(43), B(43), 0), New Point3d(A(16), B(16), 0))
            Pt_MD51_17 = MidPointAB(New Point3d(A(42), B(42), 0), New Point3d(A(37), B(37), 0))
        Else
            ' Any other level pattern stops here, before the insertion point is asked for and
            ' before a transaction is opened, so nothing is drawn.
            NorlazoLoi(vbCrLf & "Trường hợp chưa có thông tin")
            Exit Sub
        End If

        ' These are the label anchors. MD51_1 is the midpoint of the left end line from 41 to 22.
        ' Each later MD51 point is the midpoint between two zone-end midpoints, so every stirrup
        ' label sits halfway along one of the leader lines drawn later.
        Dim MD51_1 As Point3d = MidPointAB(New Point3d(A(41), B(41), 0), New Point3d(A(22), B(22), 0))
        Dim MD51_2 As Point3d = MidPointAB(MD51_1, Pt_MD51_17)
        Dim MD51_3 As Point3d = MidPointAB(ToaDOTD81, Pt_MD51_17)
        Dim MD51_4 As Point3d = MidPointAB(ToaDOTD71, ToaDOTD61)
        Dim MD51_5 As Point3d = MidPointAB(ToaDOTD51, ToaDOTD61)
        Dim MD51_6 As Point3d = MidPointAB(ToaDOTD51, ToaDOTD41)
        Dim MD51_7 As Point3d = MidPointAB(ToaDOTD31, ToaDOTD21)
        Dim MD51_8 As Point3d = MidPointAB(ToaDOTD11, ToaDOTD21)

        'VẼ MẶT BẰNG
        Dim dbdoc_goc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = dbdoc_goc.Database
        Using dbc As DocumentLock = dbdoc_goc.LockDocument()
            Using Tran As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()

                Khoi_Tao_sxcad()
                ' ChonDiemChen fills the shared pt with the picked insertion point, with Origin
                ' passed as its first argument.
                ChonDiemChen(Geometry.Point3d.Origin, pt, "Chọn vị trí đặt dầm...")
                ' On cancel, SYS_GET_OUT2 is set. Exit Sub then leaves both Using blocks,
                ' disposing the transaction without Commit and releasing the lock.
                If SYS_GET_OUT2 = True Then Exit Sub
                ' Every draw helper below takes raw beam coordinates plus this shift, which moves
                ' P1 onto the picked point. For example, P1 at (1000, 2000) and a pick at (50000,
                ' 0) give a shift of (49000, −2000).
                Dim x_tam_cot As Double = pt.X - P1.X
                Dim y_tam_cot As Double = pt.Y - P1.Y

                ' thep dai 2 ben
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(12), B(12), A(1), B(1), A(2), B(2), A(3), B(3), A(4), B(4), A(5), B(5)})
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(11), B(11), A(10), B(10), A(9), B(9), A(8), B(8), A(7), B(7), A(6), B(6)})
                NetCatX(A(12), B(12), A(11), B(11), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                NetCatX(A(6), B(6), A(5), B(5), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                'thep chinh
                If P1.Y <= P2.Y AndAlso P2.Y >= P3.Y AndAlso P3.Y <= P4.Y Then
                    ' In the up-down-up pattern each main bar is one point chain, drawn from hook
                    ' to hook. Bar 1 (top, DK1) goes from 13 over P2 and down into span 3's
                    ' bottom. Bar 2 (bottom, DK2) goes from 20 up into span 2's top. Bar 3 (top,
                    ' DK1) goes from 26 down into span 2's bottom. Bar 4 (bottom, DK2) goes from
                    ' 32 under P3 and up into span 1's top. AddTH24 takes seven points and AddTH63
                    ' six.
                    AddTH24(x_tam_cot, y_tam_cot, A(13), B(13), A(14), B(14), A(15), B(15), A(16), B(16), A(17), B(17), A(18), B(18), A(19), B(19), cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(20), B(20), A(21), B(21), A(22), B(22), A(23), B(23), A(24), B(24), A(25), B(25), cl.TenCK, cl.SoLuongCK, "2", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(26), B(26), A(27), B(27), A(28), B(28), A(29), B(29), A(30), B(30), A(31), B(31), cl.TenCK, cl.SoLuongCK, "3", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH24(x_tam_cot, y_tam_cot, A(32), B(32), A(33), B(33), A(34), B(34), A(35), B(35), A(36), B(36), A(37), B(37), A(38), B(38), cl.TenCK, cl.SoLuongCK, "4", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")

                    ' Vẽ thép đai
                    Dim toado1 As Point3d = New Point3d(A(41), B(41), 0)
                    Dim toado2 As Point3d = New Point3d(A(37), B(37), 0)
                    Dim toado3 As Point3d = New Point3d(A(22), B(22), 0)
                    Dim toado4 As Point3d = New Point3d(A(42), B(42), 0)
                    ' The stirrup zones run from left to right, and each RaiThepDai4P call gets
                    ' four zone corners, a spacing and the stirrup mark 5. The two end zones and
                    ' the mid-span zone use cl.adai; the four zones beside the bends at P2 and P3
                    ' use a fixed 100. For example, adai 200 gives stirrups at 200 near the
                    ' supports and at 100 around each bend. The last argument (0 or 1) and the
                    ' corner order differ from zone to zone and belong with their corners.
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado1, toado2, toado4, toado3, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado11 As Point3d = New Point3d(A(37), B(37), 0)
                    Dim toado21 As Point3d = New Point3d(A(43), B(43), 0)
                    Dim toado31 As Point3d = New Point3d(A(42), B(42), 0)
                    Dim toado41 As Point3d = New Point3d(A(40), B(40), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado11, toado21, toado41, toado31, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado12 As Point3d = New Point3d(A(44), B(44), 0)
                    Dim toado22 As Point3d = New Point3d(A(24), B(24), 0)
                    Dim toado32 As Point3d = New Point3d(A(45), B(45), 0)
                    Dim toado42 As Point3d = New Point3d(A(40), B(40), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado12, toado22, toado32, toado42, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado13 As Point3d = New Point3d(A(24), B(24), 0)
                    Dim toado23 As Point3d = New Point3d(A(46), B(46), 0)
                    Dim toado33 As Point3d = New Point3d(A(30), B(30), 0)
                    Dim toado43 As Point3d = New Point3d(A(45), B(45), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado13, toado23, toado33, toado43, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado14 As Point3d = New Point3d(A(46), B(46), 0)
                    Dim toado24 As Point3d = New Point3d(A(39), B(39), 0)
                    Dim toado34 As Point3d = New Point3d(A(47), B(47), 0)
                    Dim toado44 As Point3d = New Point3d(A(30), B(30), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado14, toado24, toado34, toado44, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado15 As Point3d = New Point3d(A(39), B(39), 0)
                    Dim toado25 As Point3d = New Point3d(A(49), B(49), 0)
                    Dim toado35 As Point3d = New Point3d(A(18), B(18), 0)
                    Dim toado45 As Point3d = New Point3d(A(48), B(48), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado15, toado25, toado35, toado45, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado16 As Point3d = New Point3d(A(49), B(49), 0)
                    Dim toado26 As Point3d = New Point3d(A(50), B(50), 0)
                    Dim toado36 As Point3d = New Point3d(A(34), B(34), 0)
                    Dim toado46 As Point3d = New Point3d(A(18), B(18), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado16, toado26, toado36, toado46, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    'kyhieu
                    KyHieuFaL1(A(13), B(13), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(20), B(20), 0, 0, cl.SL2 & "%%c" & cl.DK2, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(38), B(38), 200, 0, cl.SL2 & "%%c" & cl.DK2, "4", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(25), B(25), 200, 0, cl.SL2 & "%%c" & cl.DK2, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(31), B(31), -200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(19), B(19), -200, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(32), B(32), 0, 0, cl.SL2 & "%%c" & cl.DK2, "4", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(26), B(26), 0, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)

                    'tên thep đai
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {MD51_1.X, MD51_1.Y, Pt_MD51_17.X, Pt_MD51_17.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {Pt_MD51_17.X, Pt_MD51_17.Y, ToaDOTD81.X, ToaDOTD81.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD71.X, ToaDOTD71.Y, ToaDOTD61.X, ToaDOTD61.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD61.X, ToaDOTD61.Y, ToaDOTD51.X, ToaDOTD51.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD41.X, ToaDOTD41.Y, ToaDOTD51.X, ToaDOTD51.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD31.X, ToaDOTD31.Y, ToaDOTD21.X, ToaDOTD21.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD11.X, ToaDOTD11.Y, ToaDOTD21.X, ToaDOTD21.Y})
                    KyHieuFaR(MD51_2.X, MD51_2.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaR(MD51_3.X, MD51_3.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_4.X, MD51_4.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_5.X, MD51_5.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaR(MD51_6.X, MD51_6.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_7.X, MD51_7.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_8.X, MD51_8.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)

                    ''ky hieu mat cat
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(41), B(41), 0), New Point3d(A(37), B(37), 0), 100, 400, "1")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(22), B(22), 0), New Point3d(A(42), B(42), 0), 100, -400, "1")

                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(44), B(44), 0), New Point3d(A(24), B(24), 0), 100, 400, "2")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(40), B(40), 0), New Point3d(A(45), B(45), 0), 100, -400, "2")

                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(39), B(39), 0), New Point3d(A(49), B(49), 0), 100, 400, "3")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(48), B(48), 0), New Point3d(A(18), B(18), 0), 100, -400, "3")
                ElseIf P1.Y >= P2.Y AndAlso P2.Y <= P3.Y AndAlso P3.Y >= P4.Y Then
                    ' In the down-up-down pattern, bar 1 (DK1) goes from the left support over
                    ' span 1's top and down into span 2's bottom. Bar 2 (DK2) runs along the
                    ' bottom through 40 under P2 and up into span 3's top. Bar 3 (DK1) goes from
                    ' the right support along the top through 39 over P3 and down into span 1's
                    ' bottom. Bar 4 (DK2) goes from the right support's bottom up into span 2's
                    ' top.
                    AddTH63(x_tam_cot, y_tam_cot, A(13), B(13), A(14), B(14), A(15), B(15), A(23), B(23), A(24), B(24), A(25), B(25), cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH24(x_tam_cot, y_tam_cot, A(20), B(20), A(21), B(21), A(22), B(22), A(40), B(40), A(17), B(17), A(18), B(18), A(19), B(19), cl.TenCK, cl.SoLuongCK, "2", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")
                    AddTH24(x_tam_cot, y_tam_cot, A(26), B(26), A(27), B(27), A(28), B(28), A(39), B(39), A(36), B(36), A(37), B(37), A(38), B(38), cl.TenCK, cl.SoLuongCK, "3", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(32), B(32), A(33), B(33), A(34), B(34), A(29), B(29), A(30), B(30), A(31), B(31), cl.TenCK, cl.SoLuongCK, "4", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")
                    ' Vẽ thép đai
                    Dim toado11 As Point3d = New Point3d(A(41), B(41), 0)
                    Dim toado21 As Point3d = New Point3d(A(42), B(42), 0)
                    Dim toado31 As Point3d = New Point3d(A(22), B(22), 0)
                    Dim toado41 As Point3d = New Point3d(A(37), B(37), 0)
                    ' The zones keep the same split as in the first pattern: adai at the ends and
                    ' mid-span, and 100 beside each bend. Their corners come from this pattern's
                    ' points 41 to 50.
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado11, toado21, toado41, toado31, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado12 As Point3d = New Point3d(A(42), B(42), 0)
                    Dim toado22 As Point3d = New Point3d(A(16), B(16), 0)
                    Dim toado32 As Point3d = New Point3d(A(37), B(37), 0)
                    Dim toado42 As Point3d = New Point3d(A(43), B(43), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado12, toado22, toado42, toado32, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado13 As Point3d = New Point3d(A(16), B(16), 0)
                    Dim toado23 As Point3d = New Point3d(A(45), B(45), 0)
                    Dim toado33 As Point3d = New Point3d(A(44), B(44), 0)
                    Dim toado43 As Point3d = New Point3d(A(24), B(24), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado13, toado23, toado43, toado33, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado14 As Point3d = New Point3d(A(45), B(45), 0)
                    Dim toado24 As Point3d = New Point3d(A(30), B(30), 0)
                    Dim toado34 As Point3d = New Point3d(A(24), B(24), 0)
                    Dim toado44 As Point3d = New Point3d(A(46), B(46), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado14, toado24, toado44, toado34, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado15 As Point3d = New Point3d(A(30), B(30), 0)
                    Dim toado25 As Point3d = New Point3d(A(47), B(47), 0)
                    Dim toado35 As Point3d = New Point3d(A(46), B(46), 0)
                    Dim toado45 As Point3d = New Point3d(A(35), B(35), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado15, toado25, toado45, toado35, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado16 As Point3d = New Point3d(A(48), B(48), 0)
                    Dim toado26 As Point3d = New Point3d(A(18), B(18), 0)
                    Dim toado36 As Point3d = New Point3d(A(35), B(35), 0)
                    Dim toado46 As Point3d = New Point3d(A(49), B(49), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado16, toado26, toado46, toado36, 100, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado17 As Point3d = New Point3d(A(18), B(18), 0)
                    Dim toado27 As Point3d = New Point3d(A(50), B(50), 0)
                    Dim toado37 As Point3d = New Point3d(A(49), B(49), 0)
                    Dim toado47 As Point3d = New Point3d(A(34), B(34), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado17, toado27, toado47, toado37, cl.adai, "5", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    ' Marks and sizes keep the same pairing as in the first pattern: 1 and 3 with
                    ' SL1 and DK1, 2 and 4 with SL2 and DK2. The ±200 values at the inner hooks
                    ' have the opposite sign to the first pattern.
                    KyHieuFaL1(A(13), B(13), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(20), B(20), 0, 0, cl.SL2 & "%%c" & cl.DK2, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(38), B(38), -200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(25), B(25), -200, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(31), B(31), 200, 0, cl.SL2 & "%%c" & cl.DK2, "4", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(19), B(19), 200, 0, cl.SL2 & "%%c" & cl.DK2, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(32), B(32), 0, 0, cl.SL2 & "%%c" & cl.DK2, "4", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(26), B(26), 0, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)

                    'tên thep đai
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {MD51_1.X, MD51_1.Y, Pt_MD51_17.X, Pt_MD51_17.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {Pt_MD51_17.X, Pt_MD51_17.Y, ToaDOTD81.X, ToaDOTD81.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD71.X, ToaDOTD71.Y, ToaDOTD61.X, ToaDOTD61.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD61.X, ToaDOTD61.Y, ToaDOTD51.X, ToaDOTD51.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD41.X, ToaDOTD41.Y, ToaDOTD51.X, ToaDOTD51.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD31.X, ToaDOTD31.Y, ToaDOTD21.X, ToaDOTD21.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ToaDOTD11.X, ToaDOTD11.Y, ToaDOTD21.X, ToaDOTD21.Y})
                    ' The leaders are the same as in the first pattern; only the ±300 of each
                    ' stirrup label changes sign.
                    KyHieuFaR(MD51_2.X, MD51_2.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaR(MD51_3.X, MD51_3.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_4.X, MD51_4.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_5.X, MD51_5.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaR(MD51_6.X, MD51_6.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_7.X, MD51_7.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "5", x_tam_cot, y_tam_cot, -1)
                    KyHieuFaL(MD51_8.X, MD51_8.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "5", x_tam_cot, y_tam_cot, -1)

                    ''ky hieu mat cat
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(41), B(41), 0), New Point3d(A(42), B(42), 0), 100, 400, "1")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(22), B(22), 0), New Point3d(A(37), B(37), 0), 100, -400, "1")

                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(16), B(16), 0), New Point3d(A(45), B(45), 0), 100, 400, "2")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(44), B(44), 0), New Point3d(A(24), B(24), 0), 100, -400, "2")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(48), B(48), 0), New Point3d(A(19), B(19), 0), 100, 400, "3")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(35), B(35), 0), New Point3d(A(49), B(49), 0), 100, -400, "3")
                Else
                    Exit Sub
                End If

                'KICH THUOTS
                Dim Arr_Y() As Double = New Double() {B(1), B(2), B(3), B(4)}
                Dim cao_do_y_cao_nhat As Double = Arr_Y.Max + 300
                Dim cao_do_x_xa_nhat As Double = A(4) + 300

                AddDimSXC(A(1), cao_do_y_cao_nhat, A(2), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + kc2dim(), 0, x_tam_cot, y_tam_cot)
                AddDimSXC(A(2), cao_do_y_cao_nhat, A(3), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + kc2dim(), 0, x_tam_cot, y_tam_cot)
                AddDimSXC(A(3), cao_do_y_cao_nhat, A(4), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + kc2dim(), 0, x_tam_cot, y_tam_cot)

                AddDimSXC(A(1), cao_do_y_cao_nhat, A(4), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + 2 * kc2dim(), 0, x_tam_cot, y_tam_cot)
                If B(1) <> B(2) Then AddDimSXC(cao_do_x_xa_nhat, B(1), cao_do_x_xa_nhat, B(2), cao_do_x_xa_nhat + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                If B(2) <> B(3) Then AddDimSXC(cao_do_x_xa_nhat, B(2), cao_do_x_xa_nhat, B(3), cao_do_x_xa_nhat + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                If B(3) <> B(4) Then AddDimSXC(cao_do_x_xa_nhat, B(3), cao_do_x_xa_nhat, B(4), cao_do_x_xa_nhat + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)

                AddDimSXC(cao_do_x_xa_nhat, B(1), cao_do_x_xa_nhat, B(4), cao_do_x_xa_nhat + 2 * kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                'chi tiet dam
                AddTextSXC(MidPointAB(New Point3d(A(1), B(1), 0), New Point3d(A(4), B(4), 0)).X - 500, cao_do_y_cao_nhat + 600, "%%uCHI TIẾT DẦM " & cl.TenCK & " (SL:" & cl.SoLuongCK & ")", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, x_tam_cot, y_tam_cot)
                'chi tiet VẼ DẦM
                Dim x_ctiet_mat_bang As Double = pt.X - P1.X + A(4) + 1500
                Dim y_ctiet_mat_bang As Double = Math.Min(B(1), B(4)) + pt.Y - P1.Y
                Dim y_ctiet_mat_cat As Double = Math.Min(B(1), B(4)) + pt.Y - P1.Y + 5 * cl.H
                Dim y_ctiet_mat_cat_TN As Double = y_ctiet_mat_cat + 5 * cl.H
                If P1.Y <= P2.Y AndAlso P2.Y >= P3.Y AndAlso P3.Y <= P4.Y Then
                    ' Up-down-up: section 1 cuts bars 2 and 1, section 2 cuts bars 4 and 2, and
                    ' section 3 cuts bars 1 and 3.
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_bang, 2, 1, 5, 1)
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat, 4, 2, 5, 2)
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat_TN, 1, 3, 5, 3)
                ElseIf P1.Y >= P2.Y AndAlso P2.Y <= P3.Y AndAlso P3.Y >= P4.Y Then
                    ' Down-up-down: section 1 is the same as in the other pattern, while sections
                    ' 2 and 3 cut bars 1 and 3 and bars 4 and 2.
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_bang, 2, 1, 5, 1)
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat, 1, 3, 5, 2)
                    VeDamNhieuToaDos_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat_TN, 4, 2, 5, 3)
                End If
                Tran.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws a two-span beam from top points P1, P2 and P3 along the same lines as VeDam3Nhip,
    ''' using arrays sized to 46 with indices up to 36. One main bar runs unbroken across the middle
    ''' bend, on the bottom when P2 is low and on the top otherwise, and two shorter bars cross over
    ''' at the bend. All three main bars carry DK1 and SL1 in both branches. Every level pattern is
    ''' drawn, and two cross-section views are added.
    ''' </summary>
    Sub VeDam2Nhip(cl As DamNhieuToaDo, P1 As Point3d, P2 As Point3d, P3 As Point3d)
        Dim A(46) As Double, B(46) As Double
        Dim Thep_Neo_Tren As Double = Math.Round(cl.Lneo * cl.DK1, 0)
        Dim Thep_Neo_Duoi As Double = Math.Round(cl.Lneo * cl.DK2, 0)
        Dim Thep_Noi_Day As Double = Math.Round(cl.Lnoi * cl.DK1, 0)
        Dim Bc1 As Double = Math.Max(Thep_Neo_Tren + 2 * cl.NorlazoVeThep, 650)
        'TỌA ĐỘ Cơ BẢN
        A(1) = P1.X
        B(1) = P1.Y
        A(2) = P2.X
        B(2) = P2.Y
        A(3) = P3.X
        B(3) = P3.Y
        ' The right support hangs below P3: point 4 lies Bc1 below it and point 5 Bc to the left
        ' of 4. The left support mirrors this, with 10 below P1 and 9 Bc to its right.
        A(4) = A(3)
        B(4) = B(3) - Bc1
        A(5) = A(4) - cl.Bc
        B(5) = B(4)
        A(10) = A(1)
        B(10) = B(1) - Bc1
        A(9) = A(10) + cl.Bc
        B(9) = B(10)

        Dim toa_do_vuong_goc_ngoai_ve_trai = offsetPointD(A(1), B(1), A(2), B(2), cl.H)
        Dim toa_do_ngoai_ve_trai1 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item1
        Dim toa_do_ngoai_ve_trai2 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item2
        Dim toa_do_vuong_goc_ngoai_ve_phai = offsetPointD(A(2), B(2), A(3), B(3), cl.H)
        Dim toa_do_ngoai_ve_phai1 As Point3d = toa_do_vuong_goc_ngoai_ve_phai.Item1
        Dim toa_do_ngoai_ve_phai2 As Point3d = toa_do_vuong_goc_ngoai_ve_phai.Item2

        ' Point 6 is where the right span's bottom face meets the vertical x = A(5), and point 8
        ' where the left span's bottom face meets x = A(9). Point 7 is where both bottom faces
        ' meet under P2. The right face line's points are passed in reverse order, which names the
        ' same line.
        Dim T_A6 As Point3d = Giao(New Point3d(toa_do_ngoai_ve_phai2.X, toa_do_ngoai_ve_phai2.Y, 0), New Point3d(toa_do_ngoai_ve_phai1.X, toa_do_ngoai_ve_phai1.Y, 0), New Point3d(A(5), B(5) - 100, 0), New Point3d(A(5), B(5) + 100, 0))
        A(6) = T_A6.X
        B(6) = T_A6.Y

        Dim ToaDoNeoTren As Point3d = Giao(New Point3d(toa_do_ngoai_ve_trai1.X, toa_do_ngoai_ve_trai1.Y, 0), New Point3d(toa_do_ngoai_ve_trai2.X, toa_do_ngoai_ve_trai2.Y, 0), New Point3d(A(9), B(9) - 100, 0), New Point3d(A(9), B(9) + 100, 0))
        A(8) = ToaDoNeoTren.X
        B(8) = ToaDoNeoTren.Y

        Dim ToaDoGocNgoai As Point3d = Giao(toa_do_ngoai_ve_trai1, toa_do_ngoai_ve_trai2, toa_do_ngoai_ve_phai1, toa_do_ngoai_ve_phai2)
        A(7) = ToaDoGocNgoai.X
        B(7) = ToaDoGocNgoai.Y

        Dim toa_do_vuong_goc_trong_doc_trai = offsetPointD(A(10), B(10), A(1), B(1), cl.NorlazoVeThep)
        Dim toa_do_trong_doc_trai1 As Point3d = toa_do_vuong_goc_trong_doc_trai.Item1
        Dim toa_do_trong_doc_trai2 As Point3d = toa_do_vuong_goc_trong_doc_trai.Item2
        Dim toa_do_vuong_goc_trong_ve_trai = offsetPointD(A(1), B(1), A(2), B(2), cl.NorlazoVeThep)
        Dim toa_do_trong_ve_trai1 As Point3d = toa_do_vuong_goc_trong_ve_trai.Item1
        Dim toa_do_trong_ve_trai2 As Point3d = toa_do_vuong_goc_trong_ve_trai.Item2
        Dim toa_do_vuong_goc_trong_ve_phai = offsetPointD(A(2), B(2), A(3), B(3), cl.NorlazoVeThep)
        Dim toa_do_trong_ve_phai1 As Point3d = toa_do_vuong_goc_trong_ve_phai.Item1
        Dim toa_do_trong_ve_phai2 As Point3d = toa_do_vuong_goc_trong_ve_phai.Item2
        Dim toa_do_vuong_goc_trong_doc_phai = offsetPointD(A(3), B(3), A(4), B(4), cl.NorlazoVeThep)
        Dim toa_do_trong_doc_phai1 As Point3d = toa_do_vuong_goc_trong_doc_phai.Item1
        Dim toa_do_trong_doc_phai2 As Point3d = toa_do_vuong_goc_trong_doc_phai.Item2

        ' The top bar corners lie at cover distance inside the outline: 13 at the left support
        ' face, 17 at the bend under P2 and 21 at the right support face. Points 12 and 22 drop by
        ' Thep_Neo_Tren into the supports, and hooks 11 and 23 use −45 on the left and 45 on the
        ' right.
        Dim toado_d13 As Point3d = Giao(toa_do_trong_doc_trai1, toa_do_trong_doc_trai2, toa_do_trong_ve_trai1, toa_do_trong_ve_trai2)
        A(13) = toado_d13.X
        B(13) = toado_d13.Y
        A(12) = A(13)
        B(12) = B(13) - Thep_Neo_Tren

        Dim toado_d17 As Point3d = Giao(toa_do_trong_ve_trai1, toa_do_trong_ve_trai2, toa_do_trong_ve_phai1, toa_do_trong_ve_phai2)
        A(17) = toado_d17.X
        B(17) = toado_d17.Y

        Dim toado_d21 As Point3d = Giao(toa_do_trong_ve_phai1, toa_do_trong_ve_phai2, toa_do_trong_doc_phai1, toa_do_trong_doc_phai2)
        A(21) = toado_d21.X
        B(21) = toado_d21.Y
        A(22) = A(21)
        B(22) = B(21) - Thep_Neo_Tren

        Dim toado_d11 As Point3d = ToaDoMocthep_angle(New Point3d(A(12), B(12), 0), toado_d13, cl.NorlazoVeThep, -45, False)
        A(11) = toado_d11.X
        B(11) = toado_d11.Y

        Dim toado_d23 As Point3d = ToaDoMocthep_angle(New Point3d(A(22), B(22), 0), toado_d21, cl.NorlazoVeThep, 45, False)
        A(23) = toado_d23.X
        B(23) = toado_d23.Y

        ' HÀNG DƯỚI
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR4 = offsetPointT(A(9), B(9), A(8), B(8), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR41 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR4.Item1
        Dim toa_do_ngoai_ve_phai_dapR42 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR4.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR3 = offsetPointT(A(8), B(8), A(7), B(7), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR31 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR3.Item1
        Dim toa_do_ngoai_ve_phai_dapR32 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR3.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR2 = offsetPointT(A(7), B(7), A(6), B(6), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR21 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR2.Item1
        Dim toa_do_ngoai_ve_phai_dapR22 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR2.Item2
        Dim toa_do_vuong_goc_ngoai_ve_trai_DAPR1 = offsetPointT(A(6), B(6), A(5), B(5), cl.NorlazoVeThep)
        Dim toa_do_ngoai_ve_phai_dapR11 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR1.Item1
        Dim toa_do_ngoai_ve_phai_dapR12 As Point3d = toa_do_vuong_goc_ngoai_ve_trai_DAPR1.Item2

        Dim toado_d28 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR41, toa_do_ngoai_ve_phai_dapR42, toa_do_ngoai_ve_phai_dapR31, toa_do_ngoai_ve_phai_dapR32)
        A(28) = toado_d28.X
        B(28) = toado_d28.Y

        Dim toado_d27 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR31, toa_do_ngoai_ve_phai_dapR32, toa_do_ngoai_ve_phai_dapR21, toa_do_ngoai_ve_phai_dapR22)
        A(27) = toado_d27.X
        B(27) = toado_d27.Y

        Dim toado_d26 As Point3d = Giao(toa_do_ngoai_ve_phai_dapR21, toa_do_ngoai_ve_phai_dapR22, toa_do_ngoai_ve_phai_dapR11, toa_do_ngoai_ve_phai_dapR12)
        A(26) = toado_d26.X
        B(26) = toado_d26.Y

        A(29) = A(28)
        B(29) = B(12)
        A(25) = A(26)
        B(25) = B(22)

        Dim toado_d30 As Point3d = ToaDoMocthep_angle(New Point3d(A(29), B(29), 0), toado_d28, cl.NorlazoVeThep, 45, False)
        A(30) = toado_d30.X
        B(30) = toado_d30.Y

        Dim toado_d24 As Point3d = ToaDoMocthep_angle(New Point3d(A(25), B(25), 0), toado_d26, cl.NorlazoVeThep, -45, False)
        A(24) = toado_d24.X
        B(24) = toado_d24.Y

        'VẼ ĐAI
        If P1.Y > P2.Y OrElse (P1.Y = P2.Y AndAlso P2.Y < P3.Y) Then
            ' Point 16 is where span 2's top cover line meets span 1's bottom cover line, and 18
            ' is where span 1's top cover line meets span 2's bottom cover line. Each top bar ends
            ' at one of these points and is extended by Thep_Neo_Tren toward the support corner 28
            ' or 26.
            Dim toado As Point3d = Giao(toado_d28, toado_d27, toado_d17, toado_d21)
            A(16) = toado.X
            B(16) = toado.Y

            Dim toado2 As Point3d = Giao(toado_d27, toado_d26, toado_d13, toado_d17)
            A(18) = toado2.X
            B(18) = toado2.Y
            'vẽ đai 1
            Dim toado_d As Point3d = DoanThangTrungAB(toado, toado_d28, Thep_Neo_Tren)
            A(14) = toado_d.X
            B(14) = toado_d.Y
            Dim toado_d15 As Point3d = ToaDoMocthep_angle(toado_d, toado_d17, cl.NorlazoVeThep, 45, False)
            A(15) = toado_d15.X
            B(15) = toado_d15.Y
            'vẽ đai 4
            Dim toado_d4 As Point3d = DoanThangTrungAB(toado2, toado_d26, Thep_Neo_Tren)
            A(20) = toado_d4.X
            B(20) = toado_d4.Y
            Dim toado_d3 As Point3d = ToaDoMocthep_angle(toado_d4, toado_d17, cl.NorlazoVeThep, -45, False)
            A(19) = toado_d3.X
            B(19) = toado_d3.Y

            ' These points mark the zone ends for this branch. Points 31 and 32 lie at the left,
            ' 35 and 36 at the right, and 33 and 34 on either side of the bend. Each is a
            ' perpendicular of clear height H − 2·cover from a bar point; for example, H 400 with
            ' cover 25 gives 350.
            Dim toa_do_vuong_goc_tren_TRON31 = GiaoVuongGoc_DaiAB(New Point3d(A(28), B(28), 0), New Point3d(A(27), B(27), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(31) = toa_do_vuong_goc_tren_TRON31.X
            B(31) = toa_do_vuong_goc_tren_TRON31.Y
            Dim toa_do_vuong_goc_tren_TRON32 = GiaoVuongGoc_DaiAB(New Point3d(A(14), B(14), 0), New Point3d(A(28), B(28), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(32) = toa_do_vuong_goc_tren_TRON32.X
            B(32) = toa_do_vuong_goc_tren_TRON32.Y
            Dim toa_do_vuong_goc_tren_TRON33 = GiaoVuongGoc_DaiAB(New Point3d(A(17), B(17), 0), New Point3d(A(13), B(13), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(33) = toa_do_vuong_goc_tren_TRON33.X
            B(33) = toa_do_vuong_goc_tren_TRON33.Y
            Dim toa_do_vuong_goc_tren_TRON34 = GiaoVuongGoc_DaiAB(New Point3d(A(17), B(17), 0), New Point3d(A(21), B(21), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(34) = toa_do_vuong_goc_tren_TRON34.X
            B(34) = toa_do_vuong_goc_tren_TRON34.Y
            Dim toa_do_vuong_goc_tren_TRON35 = GiaoVuongGoc_DaiAB(New Point3d(A(20), B(20), 0), New Point3d(A(26), B(26), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(35) = toa_do_vuong_goc_tren_TRON35.X
            B(35) = toa_do_vuong_goc_tren_TRON35.Y
            Dim toa_do_vuong_goc_tren_TRON36 = GiaoVuongGoc_DaiAB(New Point3d(A(26), B(26), 0), New Point3d(A(27), B(27), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(36) = toa_do_vuong_goc_tren_TRON36.X
            B(36) = toa_do_vuong_goc_tren_TRON36.Y
        Else
            ' This branch covers a high middle point, or level spans: the top bar runs unbroken
            ' over 17. Point 16 is where span 1's top cover line meets span 2's bottom cover line,
            ' and 18 is where span 2's top cover line meets span 1's bottom cover line. The bottom
            ' bars rise there and are extended by Thep_Neo_Duoi toward 13 and 21.
            Dim toado As Point3d = Giao(toado_d13, toado_d17, toado_d27, toado_d26)
            A(16) = toado.X
            B(16) = toado.Y

            Dim toado2 As Point3d = Giao(toado_d17, toado_d21, toado_d28, toado_d27)
            A(18) = toado2.X
            B(18) = toado2.Y
            'vẽ đai 1
            Dim toado_d As Point3d = DoanThangTrungAB(toado, toado_d13, Thep_Neo_Duoi)
            A(14) = toado_d.X
            B(14) = toado_d.Y
            Dim toado_d15 As Point3d = ToaDoMocthep_angle(toado_d, toado_d17, cl.NorlazoVeThep, -45, False)
            A(15) = toado_d15.X
            B(15) = toado_d15.Y
            'vẽ đai 4
            Dim toado_d4 As Point3d = DoanThangTrungAB(toado2, toado_d21, Thep_Neo_Duoi)
            A(20) = toado_d4.X
            B(20) = toado_d4.Y
            Dim toado_d3 As Point3d = ToaDoMocthep_angle(toado_d4, toado_d17, cl.NorlazoVeThep, 45, False)
            A(19) = toado_d3.X
            B(19) = toado_d3.Y

            Dim toa_do_vuong_goc_tren_TRON31 = GiaoVuongGoc_DaiAB(New Point3d(A(28), B(28), 0), New Point3d(A(27), B(27), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(31) = toa_do_vuong_goc_tren_TRON31.X
            B(31) = toa_do_vuong_goc_tren_TRON31.Y
            Dim toa_do_vuong_goc_tren_TRON32 = GiaoVuongGoc_DaiAB(New Point3d(A(14), B(14), 0), New Point3d(A(13), B(13), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(32) = toa_do_vuong_goc_tren_TRON32.X
            B(32) = toa_do_vuong_goc_tren_TRON32.Y
            Dim toa_do_vuong_goc_tren_TRON33 = GiaoVuongGoc_DaiAB(New Point3d(A(27), B(27), 0), New Point3d(A(28), B(28), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(33) = toa_do_vuong_goc_tren_TRON33.X
            B(33) = toa_do_vuong_goc_tren_TRON33.Y
            Dim toa_do_vuong_goc_tren_TRON34 = GiaoVuongGoc_DaiAB(New Point3d(A(27), B(27), 0), New Point3d(A(26), B(26), 0), cl.H - 2 * cl.NorlazoVeThep, True)
            A(34) = toa_do_vuong_goc_tren_TRON34.X
            B(34) = toa_do_vuong_goc_tren_TRON34.Y
            Dim toa_do_vuong_goc_tren_TRON35 = GiaoVuongGoc_DaiAB(New Point3d(A(20), B(20), 0), New Point3d(A(21), B(21), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(35) = toa_do_vuong_goc_tren_TRON35.X
            B(35) = toa_do_vuong_goc_tren_TRON35.Y
            Dim toa_do_vuong_goc_tren_TRON36 = GiaoVuongGoc_DaiAB(New Point3d(A(26), B(26), 0), New Point3d(A(27), B(27), 0), cl.H - 2 * cl.NorlazoVeThep, False)
            A(36) = toa_do_vuong_goc_tren_TRON36.X
            B(36) = toa_do_vuong_goc_tren_TRON36.Y
        End If

        Dim dbdoc_goc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = dbdoc_goc.Database
        Using dbc As DocumentLock = dbdoc_goc.LockDocument()
            Using Tran As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()

                Khoi_Tao_sxcad()
                ' The insertion point and cancel handling work as in the three-span method: on
                ' cancel, Exit Sub leaves both Using blocks and the transaction is not committed.
                ChonDiemChen(Geometry.Point3d.Origin, pt, "Chọn vị trí đặt dầm...")
                If SYS_GET_OUT2 = True Then Exit Sub

                Dim x_tam_cot As Double = pt.X - P1.X
                Dim y_tam_cot As Double = pt.Y - P1.Y
                'thep dai 2 ben
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(10), B(10), A(1), B(1), A(2), B(2), A(3), B(3), A(4), B(4)})
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(9), B(9), A(8), B(8), A(7), B(7), A(6), B(6), A(5), B(5)})
                NetCatX(A(10), B(10), A(9), B(9), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                NetCatX(A(5), B(5), A(4), B(4), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                'thep chinh
                If P1.Y > P2.Y OrElse (P1.Y = P2.Y AndAlso P2.Y < P3.Y) Then
                    ' Bar 1 is the unbroken bottom bar, with legs into both supports. Bars 2 and 3
                    ' start at the left and right top legs, cross at the bend, and end in the
                    ' bottom of the other span.
                    AddTH24(x_tam_cot, y_tam_cot, A(30), B(30), A(29), B(29), A(28), B(28), A(27), B(27), A(26), B(26), A(25), B(25), A(24), B(24), cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(11), B(11), A(12), B(12), A(13), B(13), A(18), B(18), A(20), B(20), A(19), B(19), cl.TenCK, cl.SoLuongCK, "2", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(23), B(23), A(22), B(22), A(21), B(21), A(16), B(16), A(14), B(14), A(15), B(15), cl.TenCK, cl.SoLuongCK, "3", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")

                    Dim toado1 As Point3d = New Point3d(A(31), B(31), 0)
                    Dim toado2 As Point3d = New Point3d(A(32), B(32), 0)
                    Dim toado3 As Point3d = New Point3d(A(28), B(28), 0)
                    Dim toado4 As Point3d = New Point3d(A(14), B(14), 0)
                    ' There are four zones: the two end zones use cl.adai and the two beside the
                    ' bend use 100. The stirrup mark is 4 here because there are only three main
                    ' bars.
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado1, toado2, toado4, toado3, cl.adai, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado11 As Point3d = New Point3d(A(32), B(32), 0)
                    Dim toado21 As Point3d = New Point3d(A(17), B(17), 0)
                    Dim toado31 As Point3d = New Point3d(A(14), B(14), 0)
                    Dim toado41 As Point3d = New Point3d(A(33), B(33), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado11, toado21, toado41, toado31, 100, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)

                    Dim toado12 As Point3d = New Point3d(A(17), B(17), 0)
                    Dim toado22 As Point3d = New Point3d(A(35), B(35), 0)
                    Dim toado32 As Point3d = New Point3d(A(34), B(34), 0)
                    Dim toado42 As Point3d = New Point3d(A(20), B(20), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado12, toado22, toado42, toado32, 100, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    Dim toado13 As Point3d = New Point3d(A(35), B(35), 0)
                    Dim toado23 As Point3d = New Point3d(A(36), B(36), 0)
                    Dim toado33 As Point3d = New Point3d(A(20), B(20), 0)
                    Dim toado43 As Point3d = New Point3d(A(26), B(26), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado13, toado23, toado43, toado33, cl.adai, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    KyHieuFaL1(A(11), B(11), 0, 0, cl.SL1 & "%%c" & cl.DK1, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(23), B(23), 0, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(19), B(19), -200, 0, cl.SL1 & "%%c" & cl.DK1, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(24), B(24), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    ' Which label helper is used at hook 15 depends on the slope of span 1: P2 at
                    ' or above P1 uses KyHieuFaR1, and P2 below P1 uses KyHieuFaL1.
                    If B(2) >= B(1) Then KyHieuFaR1(A(15), B(15), -200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    If B(2) < B(1) Then KyHieuFaL1(A(15), B(15), -200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(30), B(30), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)

                    'THEP DAI
                    Dim toado_d5 As Point3d = MidPointAB(New Point3d(A(28), B(28), 0), New Point3d(A(31), B(31), 0))
                    Dim toado_d6 As Point3d = MidPointAB(New Point3d(A(14), B(14), 0), New Point3d(A(32), B(32), 0))
                    Dim toado_d7 As Point3d = MidPointAB(New Point3d(A(33), B(33), 0), New Point3d(A(17), B(17), 0))
                    Dim toado_d8 As Point3d = MidPointAB(New Point3d(A(17), B(17), 0), New Point3d(A(34), B(34), 0))
                    Dim toado_d9 As Point3d = MidPointAB(New Point3d(A(20), B(20), 0), New Point3d(A(35), B(35), 0))
                    Dim toado_d10 As Point3d = MidPointAB(New Point3d(A(26), B(26), 0), New Point3d(A(36), B(36), 0))

                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d5.X, toado_d5.Y, toado_d6.X, toado_d6.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d7.X, toado_d7.Y, toado_d6.X, toado_d6.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d8.X, toado_d8.Y, toado_d9.X, toado_d9.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d10.X, toado_d10.Y, toado_d9.X, toado_d9.Y})
                    Dim toado_d5_1 As Point3d = MidPointAB(toado_d5, toado_d6)
                    Dim toado_d7_1 As Point3d = MidPointAB(toado_d7, toado_d6)
                    Dim toado_d8_1 As Point3d = MidPointAB(toado_d8, toado_d9)
                    Dim toado_d10_1 As Point3d = MidPointAB(toado_d9, toado_d10)

                    ' For span 1 the choice between the left and right label helper, and the sign
                    ' of the 300, follows whether P1 is at or above P2. Span 2 follows whether P2
                    ' is at or above P3.
                    If B(1) >= B(2) Then
                        KyHieuFaL(toado_d5_1.X, toado_d5_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaR(toado_d7_1.X, toado_d7_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                    Else
                        KyHieuFaR(toado_d5_1.X, toado_d5_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaL(toado_d7_1.X, toado_d7_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                    End If
                    If B(2) >= B(3) Then
                        KyHieuFaL(toado_d8_1.X, toado_d8_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaR(toado_d10_1.X, toado_d10_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                    Else
                        KyHieuFaR(toado_d8_1.X, toado_d8_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaL(toado_d10_1.X, toado_d10_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                    End If

                    'ky hieu mat cat
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(31), B(31), 0), New Point3d(A(32), B(32), 0), 100, 400, "1")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(28), B(28), 0), New Point3d(A(14), B(14), 0), 100, -400, "1")

                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(17), B(17), 0), New Point3d(A(35), B(35), 0), 100, 400, "2")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(34), B(34), 0), New Point3d(A(20), B(20), 0), 100, -400, "2")
                Else
                    ' Bar 1 here is the unbroken top bar, with legs into both supports and running
                    ' over the bend at 17. Bars 2 and 3 start at the left and right bottom legs
                    ' and rise at the bend into the top of the other span.
                    AddTH24(x_tam_cot, y_tam_cot, A(11), B(11), A(12), B(12), A(13), B(13), A(17), B(17), A(21), B(21), A(22), B(22), A(23), B(23), cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(30), B(30), A(29), B(29), A(28), B(28), A(18), B(18), A(20), B(20), A(19), B(19), cl.TenCK, cl.SoLuongCK, "2", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                    AddTH63(x_tam_cot, y_tam_cot, A(24), B(24), A(25), B(25), A(26), B(26), A(16), B(16), A(14), B(14), A(15), B(15), cl.TenCK, cl.SoLuongCK, "3", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")

                    Dim toado11 As Point3d = New Point3d(A(31), B(31), 0)
                    Dim toado21 As Point3d = New Point3d(A(14), B(14), 0)
                    Dim toado31 As Point3d = New Point3d(A(28), B(28), 0)
                    Dim toado41 As Point3d = New Point3d(A(32), B(32), 0)
                    ' The same four zones and spacings as in the first branch, with corners taken
                    ' from this branch's points 31 to 36.
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado11, toado21, toado41, toado31, cl.adai, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)
                    Dim toado12 As Point3d = New Point3d(A(14), B(14), 0)
                    Dim toado22 As Point3d = New Point3d(A(33), B(33), 0)
                    Dim toado32 As Point3d = New Point3d(A(32), B(32), 0)
                    Dim toado42 As Point3d = New Point3d(A(27), B(27), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado12, toado22, toado42, toado32, 100, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)
                    Dim toado13 As Point3d = New Point3d(A(34), B(34), 0)
                    Dim toado23 As Point3d = New Point3d(A(20), B(20), 0)
                    Dim toado33 As Point3d = New Point3d(A(27), B(27), 0)
                    Dim toado43 As Point3d = New Point3d(A(35), B(35), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado13, toado23, toado43, toado33, 100, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)
                    Dim toado14 As Point3d = New Point3d(A(20), B(20), 0)
                    Dim toado24 As Point3d = New Point3d(A(36), B(36), 0)
                    Dim toado34 As Point3d = New Point3d(A(35), B(35), 0)
                    Dim toado44 As Point3d = New Point3d(A(26), B(26), 0)
                    RaiThepDai4P(x_tam_cot, y_tam_cot, toado14, toado24, toado44, toado34, cl.adai, "4", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)

                    KyHieuFaL1(A(11), B(11), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(23), B(23), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(19), B(19), 200, 0, cl.SL1 & "%%c" & cl.DK1, "2", x_tam_cot, y_tam_cot)
                    KyHieuFaL1(A(24), B(24), 0, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    If B(2) >= B(1) Then KyHieuFaL1(A(15), B(15), 200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    If B(2) < B(1) Then KyHieuFaR1(A(15), B(15), 200, 0, cl.SL1 & "%%c" & cl.DK1, "3", x_tam_cot, y_tam_cot)
                    KyHieuFaR1(A(30), B(30), 0, 0, cl.SL1 & "%%c" & cl.DK1, "2", x_tam_cot, y_tam_cot)

                    'THEP DAI
                    Dim toado_d5 As Point3d = MidPointAB(New Point3d(A(28), B(28), 0), New Point3d(A(31), B(31), 0))
                    Dim toado_d6 As Point3d = MidPointAB(New Point3d(A(14), B(14), 0), New Point3d(A(32), B(32), 0))
                    Dim toado_d7 As Point3d = MidPointAB(New Point3d(A(33), B(33), 0), New Point3d(A(27), B(27), 0))
                    Dim toado_d8 As Point3d = MidPointAB(New Point3d(A(27), B(27), 0), New Point3d(A(34), B(34), 0))
                    Dim toado_d9 As Point3d = MidPointAB(New Point3d(A(20), B(20), 0), New Point3d(A(35), B(35), 0))
                    Dim toado_d10 As Point3d = MidPointAB(New Point3d(A(26), B(26), 0), New Point3d(A(36), B(36), 0))

                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d5.X, toado_d5.Y, toado_d6.X, toado_d6.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d7.X, toado_d7.Y, toado_d6.X, toado_d6.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d8.X, toado_d8.Y, toado_d9.X, toado_d9.Y})
                    AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {toado_d10.X, toado_d10.Y, toado_d9.X, toado_d9.Y})
                    Dim toado_d5_1 As Point3d = MidPointAB(toado_d5, toado_d6)
                    Dim toado_d7_1 As Point3d = MidPointAB(toado_d7, toado_d6)
                    Dim toado_d8_1 As Point3d = MidPointAB(toado_d8, toado_d9)
                    Dim toado_d10_1 As Point3d = MidPointAB(toado_d9, toado_d10)

                    ' As in the first branch, the label side follows the slope of each span, but
                    ' each helper and sign is the reverse of that branch's choice.
                    If B(1) >= B(2) Then
                        KyHieuFaR(toado_d5_1.X, toado_d5_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaL(toado_d7_1.X, toado_d7_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                    Else
                        KyHieuFaL(toado_d5_1.X, toado_d5_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaR(toado_d7_1.X, toado_d7_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                    End If
                    If B(2) >= B(3) Then
                        KyHieuFaR(toado_d8_1.X, toado_d8_1.Y, 300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaL(toado_d10_1.X, toado_d10_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                    Else
                        KyHieuFaL(toado_d8_1.X, toado_d8_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "4", x_tam_cot, y_tam_cot, -1)
                        KyHieuFaR(toado_d10_1.X, toado_d10_1.Y, -300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "4", x_tam_cot, y_tam_cot, -1)
                    End If

                    'ky hieu mat cat
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(31), B(31), 0), New Point3d(A(14), B(14), 0), 100, 400, "1")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(28), B(28), 0), New Point3d(A(32), B(32), 0), 100, -400, "1")

                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(34), B(34), 0), New Point3d(A(20), B(20), 0), 100, 400, "2")
                    VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(27), B(27), 0), New Point3d(A(35), B(35), 0), 100, -400, "2")
                End If
                'KICH THUOTS
                Dim Arr_Y() As Double = New Double() {B(1), B(2), B(3)}
                Dim cao_do_y_cao_nhat As Double = Arr_Y.Max + 300
                Dim cao_do_x_xa_nhat As Double = A(3) + 300

                AddDimSXC(A(1), cao_do_y_cao_nhat, A(2), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + kc2dim(), 0, x_tam_cot, y_tam_cot)
                AddDimSXC(A(2), cao_do_y_cao_nhat, A(3), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + kc2dim(), 0, x_tam_cot, y_tam_cot)
                AddDimSXC(A(1), cao_do_y_cao_nhat, A(3), cao_do_y_cao_nhat, 0, cao_do_y_cao_nhat + 2 * kc2dim(), 0, x_tam_cot, y_tam_cot)
                If B(1) <> B(2) Then AddDimSXC(cao_do_x_xa_nhat, B(1), cao_do_x_xa_nhat, B(2), cao_do_x_xa_nhat + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                If B(2) <> B(3) Then AddDimSXC(cao_do_x_xa_nhat, B(2), cao_do_x_xa_nhat, B(3), cao_do_x_xa_nhat + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                AddDimSXC(cao_do_x_xa_nhat, B(1), cao_do_x_xa_nhat, B(3), cao_do_x_xa_nhat + 2 * kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                'chi tiet dam
                AddTextSXC(MidPointAB(New Point3d(A(1), B(1), 0), New Point3d(A(3), B(3), 0)).X - 500, cao_do_y_cao_nhat + 600, "%%uCHI TIẾT DẦM " & cl.TenCK & " (SL:" & cl.SoLuongCK & ")", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, x_tam_cot, y_tam_cot)
                'chi tiet VẼ DẦM

                Dim x_ctiet_mat_bang As Double = pt.X - P1.X + A(3) + 1500
                Dim y_ctiet_mat_bang As Double = Math.Min(B(1), B(3)) + pt.Y - P1.Y
                Dim y_ctiet_mat_cat As Double = Math.Min(B(1), B(3)) + pt.Y - P1.Y + 5 * cl.H

                VeDamNhieuToaDo_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_bang, True)
                VeDamNhieuToaDo_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat, False)
                Tran.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws a single-span beam between P1 and P2. It has a top bar with legs down into both
    ''' supports, a straight bottom bar with a hook at each end, three stirrup zones and two
    ''' cross-section views. The points are numbered 1 to 26 in A and B. There is no level-pattern
    ''' branch, so the span can slope either way.
    ''' </summary>
    Sub VeDam1Nhip(cl As DamNhieuToaDo, P1 As Point3d, P2 As Point3d)
        Dim A(36) As Double, B(36) As Double
        Dim Thep_Neo_Tren As Double = Math.Round(cl.Lneo * cl.DK1, 0)
        Dim Thep_Neo_Duoi As Double = Math.Round(cl.Lneo * cl.DK2, 0)
        Dim Thep_Noi_Day As Double = Math.Round(cl.Lnoi * cl.DK1, 0)
        Dim Bc1 As Double = Math.Max(Thep_Neo_Tren + 2 * cl.NorlazoVeThep, 650)
        'TỌA ĐỘ Cơ BẢN
        A(1) = P1.X
        B(1) = P1.Y
        A(2) = P2.X
        B(2) = P2.Y
        ' Point 3 lies Bc1 below P2 and point 4 Bc to its left; point 8 lies Bc1 below P1 and
        ' point 7 Bc to its right. For example, P1 (0,0), P2 (6000,0), Bc 300 and Bc1 650 give 8
        ' at (0,−650), 7 at (300,−650), 3 at (6000,−650) and 4 at (5700,−650).
        A(3) = A(2)
        B(3) = B(2) - Bc1
        A(4) = A(2) - cl.Bc
        B(4) = B(3)
        A(8) = A(1)
        B(8) = B(1) - Bc1
        A(7) = A(8) + cl.Bc
        B(7) = B(8)

        Dim toa_do_vuong_goc_ngoai_ve_trai = offsetPointD(A(1), B(1), A(2), B(2), cl.H)
        Dim toa_do_vuong_goc_ngoai_ve_trai1 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item1
        Dim toa_do_vuong_goc_ngoai_ve_trai2 As Point3d = toa_do_vuong_goc_ngoai_ve_trai.Item2
        ' Points 6 and 5 are where the bottom face meets the inner support faces x = A(7) and x =
        ' A(4). With a single span, the bottom outline has no bend between them.
        Dim T_A6 As Point3d = Giao(New Point3d(toa_do_vuong_goc_ngoai_ve_trai1.X, toa_do_vuong_goc_ngoai_ve_trai1.Y, 0), New Point3d(toa_do_vuong_goc_ngoai_ve_trai2.X, toa_do_vuong_goc_ngoai_ve_trai2.Y, 0), New Point3d(A(7), B(7) - 100, 0), New Point3d(A(7), B(7) + 100, 0))
        A(6) = T_A6.X
        B(6) = T_A6.Y
        Dim T_A7 As Point3d = Giao(New Point3d(toa_do_vuong_goc_ngoai_ve_trai1.X, toa_do_vuong_goc_ngoai_ve_trai1.Y, 0), New Point3d(toa_do_vuong_goc_ngoai_ve_trai2.X, toa_do_vuong_goc_ngoai_ve_trai2.Y, 0), New Point3d(A(4), B(4) - 100, 0), New Point3d(A(4), B(4) + 100, 0))
        A(5) = T_A7.X
        B(5) = T_A7.Y

        Dim toa_do_vuong_goc_trong_tren = offsetPointD(A(1), B(1), A(2), B(2), cl.NorlazoVeThep)
        Dim toa_do_trong_tren1 As Point3d = toa_do_vuong_goc_trong_tren.Item1
        Dim toa_do_trong_tren2 As Point3d = toa_do_vuong_goc_trong_tren.Item2

        ' The left face line is built from 1 toward 8 with offsetPointT, while the right face line
        ' goes from 2 toward 3 with offsetPointD. Both give the cover lines used for corners 11,
        ' 12, 16 and 17.
        Dim toa_do_vuong_goc_trong_trai = offsetPointT(A(1), B(1), A(8), B(8), cl.NorlazoVeThep)
        Dim toa_do_trong_trai1 As Point3d = toa_do_vuong_goc_trong_trai.Item1
        Dim toa_do_trong_trai2 As Point3d = toa_do_vuong_goc_trong_trai.Item2

        Dim toa_do_vuong_goc_trong_phai = offsetPointD(A(2), B(2), A(3), B(3), cl.NorlazoVeThep)
        Dim toa_do_trong_phai1 As Point3d = toa_do_vuong_goc_trong_phai.Item1
        Dim toa_do_trong_phai2 As Point3d = toa_do_vuong_goc_trong_phai.Item2

        'CAO DO TREN
        Dim toado_d11 As Point3d = Giao(toa_do_trong_tren1, toa_do_trong_tren2, toa_do_trong_trai1, toa_do_trong_trai2)
        A(11) = toado_d11.X
        B(11) = toado_d11.Y

        Dim toado_d12 As Point3d = Giao(toa_do_trong_tren1, toa_do_trong_tren2, toa_do_trong_phai1, toa_do_trong_phai2)
        A(12) = toado_d12.X
        B(12) = toado_d12.Y
        ' The top bar legs are built here: 13 and 10 drop by Thep_Neo_Tren from the top corners 12
        ' and 11. The hooks are 14 at 45 on the right and 9 at −45 on the left.
        A(13) = A(12)
        B(13) = B(12) - Thep_Neo_Tren
        Dim toado_d14 As Point3d = ToaDoMocthep_angle(New Point3d(A(13), B(13), 0), New Point3d(A(12), B(12), 0), cl.NorlazoVeThep, 45, False)
        A(14) = toado_d14.X
        B(14) = toado_d14.Y

        A(10) = A(11)
        B(10) = B(11) - Thep_Neo_Tren
        Dim toado_d9 As Point3d = ToaDoMocthep_angle(New Point3d(A(10), B(10), 0), New Point3d(A(11), B(11), 0), cl.NorlazoVeThep, -45, False)
        A(9) = toado_d9.X
        B(9) = toado_d9.Y

        'CAO DO DUOI
        Dim toa_do_vuong_goc_trong_duoi = offsetPointT(A(6), B(6), A(5), B(5), cl.NorlazoVeThep)
        Dim toa_do_trong_duoi1 As Point3d = toa_do_vuong_goc_trong_duoi.Item1
        Dim toa_do_trong_duoi2 As Point3d = toa_do_vuong_goc_trong_duoi.Item2

        ' Points 17 and 16 are where the bottom cover line meets the right and left support cover
        ' lines. The bottom bar has no legs; hooks 15 and 18 are each worked out from one end
        ' toward the other.
        Dim toado_d17 As Point3d = Giao(toa_do_trong_duoi1, toa_do_trong_duoi2, toa_do_trong_phai1, toa_do_trong_phai2)
        A(17) = toado_d17.X
        B(17) = toado_d17.Y

        Dim toado_d16 As Point3d = Giao(toa_do_trong_duoi1, toa_do_trong_duoi2, toa_do_trong_trai1, toa_do_trong_trai2)
        A(16) = toado_d16.X
        B(16) = toado_d16.Y

        Dim toado_d15 As Point3d = ToaDoMocthep_angle(toado_d16, toado_d17, cl.NorlazoVeThep, 45, False)
        A(15) = toado_d15.X
        B(15) = toado_d15.Y

        Dim toado_d18 As Point3d = ToaDoMocthep_angle(toado_d17, toado_d16, cl.NorlazoVeThep, -45, False)
        A(18) = toado_d18.X
        B(18) = toado_d18.Y

        'THEP DAI
        A(19) = toa_do_trong_duoi1.X
        B(19) = toa_do_trong_duoi1.Y
        A(25) = toa_do_trong_duoi2.X
        B(25) = toa_do_trong_duoi2.Y

        ' Points 20 and 26 stand up from 19 and 25 at the clear height H − 2·cover, giving the two
        ' outer stirrup lines.
        Dim toado_d20 As Point3d = GiaoVuongGoc_DaiAB(New Point3d(A(19), B(19), 0), New Point3d(A(25), B(25), 0), cl.H - 2 * cl.NorlazoVeThep, True)
        A(20) = toado_d20.X
        B(20) = toado_d20.Y

        Dim toado_d26 As Point3d = GiaoVuongGoc_DaiAB(New Point3d(A(25), B(25), 0), New Point3d(A(19), B(19), 0), cl.H - 2 * cl.NorlazoVeThep, False)
        A(26) = toado_d26.X
        B(26) = toado_d26.Y

        ' The end lines are shifted 500 along the beam, 19–20 into 21–22 and 25–26 into 23–24. In
        ' the zone lists below, 21–22 and 23–24 sit between the two ends, so each end zone is 500
        ' long.
        Dim toa_do_dai_trai = offsetPointD(A(19), B(19), A(20), B(20), 500)
        Dim toa_do_dai_trai1 As Point3d = toa_do_dai_trai.Item1
        Dim toa_do_dai_trai2 As Point3d = toa_do_dai_trai.Item2
        A(21) = toa_do_dai_trai1.X
        B(21) = toa_do_dai_trai1.Y
        A(22) = toa_do_dai_trai2.X
        B(22) = toa_do_dai_trai2.Y

        Dim toa_do_dai_phai = offsetPointT(A(25), B(25), A(26), B(26), 500)
        Dim toa_do_dai_phai1 As Point3d = toa_do_dai_phai.Item1
        Dim toa_do_dai_phai2 As Point3d = toa_do_dai_phai.Item2
        A(23) = toa_do_dai_phai1.X
        B(23) = toa_do_dai_phai1.Y
        A(24) = toa_do_dai_phai2.X
        B(24) = toa_do_dai_phai2.Y

        'VẼ MẶT BẰNG
        Dim dbdoc_goc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = dbdoc_goc.Database
        Using dbc As DocumentLock = dbdoc_goc.LockDocument()
            Using Tran As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()

                Khoi_Tao_sxcad()
                ChonDiemChen(Geometry.Point3d.Origin, pt, "Chọn vị trí đặt dầm...")
                If SYS_GET_OUT2 = True Then Exit Sub

                Dim x_tam_cot As Double = pt.X - P1.X
                Dim y_tam_cot As Double = pt.Y - P1.Y
                ' thep dai 2 ben
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(8), B(8), A(1), B(1), A(2), B(2), A(3), B(3)})
                AddPlines(LA_BT, x_tam_cot, y_tam_cot, {A(7), B(7), A(6), B(6), A(5), B(5), A(4), B(4)})
                NetCatX(A(8), B(8), A(7), B(7), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                NetCatX(A(4), B(4), A(3), B(3), LA_KHAC, 30, x_tam_cot, y_tam_cot)
                'thep chinh
                AddTH63(x_tam_cot, y_tam_cot, A(9), B(9), A(10), B(10), A(11), B(11), A(12), B(12), A(13), B(13), A(14), B(14), cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                AddTH2M(x_tam_cot, y_tam_cot, A(15), B(15), A(16), B(16), A(17), B(17), A(18), B(18), cl.TenCK, cl.SoLuongCK, "2", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")

                ' Vẽ thép đai
                Dim toado1 As Point3d = New Point3d(A(20), B(20), 0)
                Dim toado2 As Point3d = New Point3d(A(22), B(22), 0)
                Dim toado3 As Point3d = New Point3d(A(19), B(19), 0)
                Dim toado4 As Point3d = New Point3d(A(21), B(21), 0)
                ' The two 500-long end zones use a fixed spacing of 100, and the middle zone uses
                ' cl.adai. The stirrup mark is 3.
                RaiThepDai4P(x_tam_cot, y_tam_cot, toado1, toado2, toado4, toado3, 100, "3", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 0)
                Dim toado11 As Point3d = New Point3d(A(22), B(22), 0)
                Dim toado21 As Point3d = New Point3d(A(24), B(24), 0)
                Dim toado31 As Point3d = New Point3d(A(21), B(21), 0)
                Dim toado41 As Point3d = New Point3d(A(23), B(23), 0)
                RaiThepDai4P(x_tam_cot, y_tam_cot, toado11, toado21, toado41, toado31, cl.adai, "3", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)
                Dim toado12 As Point3d = New Point3d(A(24), B(24), 0)
                Dim toado22 As Point3d = New Point3d(A(26), B(26), 0)
                Dim toado32 As Point3d = New Point3d(A(23), B(23), 0)
                Dim toado42 As Point3d = New Point3d(A(25), B(25), 0)
                RaiThepDai4P(x_tam_cot, y_tam_cot, toado12, toado22, toado42, toado32, 100, "3", cl.TenCK, cl.SoLuongCK, cl.DKdai, cl.B, cl.NorlazoVeThep, 1)
                'kyhieu

                KyHieuFaL1(A(9), B(9), 0, 0, cl.SL1 & "%%c" & cl.DK1, "1", x_tam_cot, y_tam_cot)
                KyHieuFaR1(A(18), B(18), 100, 0, cl.SL2 & "%%c" & cl.DK2, "2", x_tam_cot, y_tam_cot)

                'DUONG DONG TREN DAI
                Dim ddd_1 As Point3d = MidPointAB(New Point3d(A(19), B(19), 0), New Point3d(A(20), B(20), 0))
                Dim ddd_2 As Point3d = MidPointAB(New Point3d(A(21), B(21), 0), New Point3d(A(22), B(22), 0))
                Dim ddd_3 As Point3d = MidPointAB(New Point3d(A(23), B(23), 0), New Point3d(A(24), B(24), 0))
                Dim ddd_4 As Point3d = MidPointAB(New Point3d(A(25), B(25), 0), New Point3d(A(26), B(26), 0))

                ' The leaders join ddd_1 to ddd_2 and ddd_2 to ddd_3. Labels go on their midpoints
                ' ddd_5 and ddd_6, with the label helper chosen by whether P2 is at or above P1.
                ' ddd_4 only serves to compute ddd_7.
                AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ddd_1.X, ddd_1.Y, ddd_2.X, ddd_2.Y})
                AddPlines(LA_KHAC, x_tam_cot, y_tam_cot, {ddd_2.X, ddd_2.Y, ddd_3.X, ddd_3.Y})
                Dim ddd_5 As Point3d = MidPointAB(ddd_1, ddd_2)
                Dim ddd_6 As Point3d = MidPointAB(ddd_2, ddd_3)
                Dim ddd_7 As Point3d = MidPointAB(ddd_3, ddd_4)

                If B(2) >= B(1) Then KyHieuFaR(ddd_5.X, ddd_5.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "3", x_tam_cot, y_tam_cot, -1)
                If B(2) < B(1) Then KyHieuFaL(ddd_5.X, ddd_5.Y, -300, 0, "%%c" & cl.DKdai & "a" & 100, "3", x_tam_cot, y_tam_cot, -1)
                If B(2) >= B(1) Then KyHieuFaL(ddd_6.X, ddd_6.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "3", x_tam_cot, y_tam_cot, -1)
                If B(2) < B(1) Then KyHieuFaR(ddd_6.X, ddd_6.Y, 300, 0, "%%c" & cl.DKdai & "a" & cl.adai, "3", x_tam_cot, y_tam_cot, -1)

                ''ky hieu mat cat
                VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(22), B(22), 0), New Point3d(A(24), B(24), 0), 100, 200, "1")
                VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(21), B(21), 0), New Point3d(A(23), B(23), 0), 100, -200, "1")

                VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(24), B(24), 0), New Point3d(A(26), B(26), 0), 100, 200, "2")
                VeMC_Line_Text(New Point3d(x_tam_cot, y_tam_cot, 0), New Point3d(A(23), B(23), 0), New Point3d(A(25), B(25), 0), 100, -200, "2")

                'KICH THUOTS
                AddDimSXC(A(1), Math.Max(B(1), B(2)), A(2), Math.Max(B(1), B(2)), 0, Math.Max(B(1), B(2)) + kc2dim(), 0, x_tam_cot, y_tam_cot)
                If B(2) > B(1) Then AddDimSXC(A(1), B(1), A(1), B(2), A(1) - kc2dim(), 0, 90, x_tam_cot, y_tam_cot)
                If B(1) > B(2) Then AddDimSXC(A(2), B(1), A(2), B(2), A(2) + kc2dim(), 0, 90, x_tam_cot, y_tam_cot)

                'chi tiet dam
                AddTextSXC(MidPointAB(New Point3d(A(1), B(1), 0), New Point3d(A(2), B(2), 0)).X - 500, Math.Min(B(7), B(4)) - caochu_MD * 1.5, "%%uCHI TIẾT DẦM " & cl.TenCK & " (SL:" & cl.SoLuongCK & ")", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, x_tam_cot, y_tam_cot)
                'chi tiet VẼ DẦM
                Dim x_ctiet_mat_bang As Double = pt.X - P1.X + A(2) + 1500
                Dim y_ctiet_mat_bang As Double = Math.Min(B(1), B(2)) + pt.Y - P1.Y
                Dim y_ctiet_mat_cat As Double = Math.Min(B(1), B(2)) + pt.Y - P1.Y + 5 * cl.H

                VeDamNhieuToaDo_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_bang, True)
                VeDamNhieuToaDo_MC(cl, x_ctiet_mat_bang, y_ctiet_mat_cat, False)
                Tran.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' A command that prints the vertices of each selected lightweight polyline with two to four
    ''' vertices, and reports the count for any other. It reads everything in one transaction and
    ''' changes nothing. Each printed vertex is written into the shared pt, so afterwards pt holds
    ''' the last vertex printed. That is the same variable the drawing methods fill with their
    ''' insertion point.
    ''' </summary>
    <CommandMethod("GetPolyVertices")>
    Public Sub GetPolyVertices()
        ' Lấy document, editor và database hiện hành
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Khởi tạo bộ lọc để chỉ chọn Polyline
        Dim tv(0) As TypedValue
        tv(0) = New TypedValue(DxfCode.Start, "LWPOLYLINE")
        Dim f As New SelectionFilter(tv)

        ' Yêu cầu người dùng chọn trên màn hình
        Dim psr As PromptSelectionResult = ed.GetSelection(f)
        If psr.Status <> PromptStatus.OK Then
            Return
        End If

        ' Mở giao dịch với database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Duyệt qua tất cả các đối tượng đã chọn
            For Each id As ObjectId In psr.Value.GetObjectIds()
                Dim poly As Polyline = TryCast(tr.GetObject(id, OpenMode.ForRead), Polyline)
                If poly Is Nothing Then Continue For

                Dim verts As New List(Of Point3d)()
                For i As Integer = 0 To poly.NumberOfVertices - 1
                    verts.Add(poly.GetPoint3dAt(i))
                Next

                ' Nếu polyline đóng thì bỏ điểm cuối
                If poly.Closed AndAlso verts.Count > 1 Then
                    ' As in ChonDamNhieuToaDo, only a closing vertex equal to the first one is
                    ' removed.
                    If verts(0).IsEqualTo(verts(verts.Count - 1)) Then
                        verts.RemoveAt(verts.Count - 1)
                    End If
                End If

                ' There is no sorting here, so vertices print in polyline order, unlike the beam
                ' path, which orders them by X.
                Select Case verts.Count
                    Case 2
                        ed.WriteMessage(vbLf & "Polyline có 2 đỉnh:")
                        For Each pt2 In verts
                            pt = pt2
                            ed.WriteMessage(vbLf &
                            $"  X={pt.X}, Y={pt.Y}, Z={pt.Z}")
                        Next
                    Case 3
                        ed.WriteMessage(vbLf & "Polyline có 3 đỉnh:")
                        For Each pt3 In verts
                            pt = pt3
                            ed.WriteMessage(vbLf &
                       $"  X={pt.X}, Y={pt.Y}, Z={pt.Z}")
                        Next
                    Case 4
                        ed.WriteMessage(vbLf & "Polyline có 4 đỉnh:")
                        For Each pt4 In verts
                            pt = pt4
                            ed.WriteMessage(vbLf &
                       $"  X={pt.X}, Y={pt.Y}, Z={pt.Z}")
                        Next
                    Case Else
                        ed.WriteMessage(vbLf &
                $"Polyline có {verts.Count} đỉnh → bỏ qua.")
                End Select
            Next

            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' A single-pick variant. AddAllowedClass with True accepts only entities of exactly the
    ''' Polyline class, and shows the reject message for others. Vertices come from
    ''' Mat_Bang_Dam.Curves.Coordinates as a Point3dCollection. Printing uses a local p, so the
    ''' shared pt is left unchanged.
    ''' </summary>
    <CommandMethod("GetPolyVertices1")>
    Public Sub GetPolyVertices1()
        ' Lấy document hiện hành
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Chọn đối tượng là Polyline
        Dim opts As New PromptEntityOptions(vbLf & "Chọn Polyline: ")
        opts.SetRejectMessage("Chỉ chọn Polyline.")
        opts.AddAllowedClass(GetType(Polyline), True)
        Dim ent As PromptEntityResult = ed.GetEntity(opts)
        If ent.Status <> PromptStatus.OK Then
            Return
        End If

        ' Mở giao dịch và lấy danh sách đỉnh
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim poly As Polyline = TryCast(tr.GetObject(ent.ObjectId, OpenMode.ForRead), Polyline)
            If poly IsNot Nothing Then

                ' Thu thập đỉnh vào Point3dCollection
                Dim verts As Point3dCollection = Mat_Bang_Dam.Curves.Coordinates(poly)

                ' Nếu polyline đóng thì bỏ điểm cuối
                If poly.Closed AndAlso verts.Count > 1 AndAlso
                   CType(verts(0), Point3d).IsEqualTo(verts(verts.Count - 1)) Then
                    ' Items of a Point3dCollection are cast to Point3d for IsEqualTo; a last
                    ' vertex equal to the first is dropped only when the polyline is closed.
                    verts.RemoveAt(verts.Count - 1)
                End If

                ' Counts of two to four print each vertex; any other count is reported and
                ' skipped.
                Select Case verts.Count
                    Case 2
                        ed.WriteMessage(vbLf & "Polyline có 2 đỉnh:")
                        For Each pt2 In verts
                            Dim p = CType(pt2, Point3d)
                            ed.WriteMessage(vbLf & $"  X={p.X}, Y={p.Y}, Z={p.Z}")
                        Next
                    Case 3
                        ed.WriteMessage(vbLf & "Polyline có 3 đỉnh:")
                        For Each pt3 In verts
                            Dim p = CType(pt3, Point3d)
                            ed.WriteMessage(vbLf & $"  X={p.X}, Y={p.Y}, Z={p.Z}")
                        Next
                    Case 4
                        ed.WriteMessage(vbLf & "Polyline có 4 đỉnh:")
                        For Each pt4 In verts
                            Dim p = CType(pt4, Point3d)
                            ed.WriteMessage(vbLf & $"  X={p.X}, Y={p.Y}, Z={p.Z}")
                        Next
                    Case Else
                        ed.WriteMessage(vbLf & $"Polyline có {verts.Count} đỉnh → bỏ qua.")
                End Select
            End If

            tr.Commit()
        End Using
    End Sub
End Module
