Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Tuong

    ''' <summary>
    ''' Lệnh vẽ mặt cắt CHỈ PHẦN BỊ CẮT: chọn đường cắt → JigViewSide chọn chiều nhìn →
    ''' nhập tên mặt cắt → chọn điểm đặt hình cắt → vẽ phần bị cắt kèm dim + cao độ
    ''' → kẻ ký hiệu đường cắt. Tự tăng gợi ý tên mặt cắt (A, B…).
    ''' </summary>
    Public Class MatCatCommands

        ' Gợi ý tên mặt cắt — tự tăng theo lần vẽ (A → B, 1 → 2)
        Private Shared _goiYTen As String = "A"

        <CommandMethod("TMATCAT_VALLAVAN")>
        Public Shared Sub TMATCAT_VALLAVAN()
            If Not BanQuyenShop.CoBanQuyenShop() Then Return
            Dim doc = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db = doc.Database
            Dim ed = doc.Editor

            ' ── BƯỚC 1: chọn đường cắt — 2 điểm ──
            Dim p1 = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm ĐẦU đường cắt"))
            If p1.Status <> PromptStatus.OK Then Return

            Dim opt2 As New PromptPointOptions(vbLf & "Điểm CUỐI đường cắt")
            opt2.UseBasePoint = True
            opt2.BasePoint = p1.Value
            Dim p2 = ed.GetPoint(opt2)
            If p2.Status <> PromptStatus.OK Then Return

            ' Z is dropped so the cut line and later projections stay in the XY plane.
            Dim pA As New Point3d(p1.Value.X, p1.Value.Y, 0)
            Dim pB As New Point3d(p2.Value.X, p2.Value.Y, 0)
            If pA.DistanceTo(pB) < 10 Then
                ed.WriteMessage(vbLf & "Đường cắt quá ngắn.")
                Return
            End If

            ' Bước 1b — chọn CHIỀU CHIẾU (con mắt) pCam
            Dim pCam As New Point3d(0, 0, 0)
            Dim stDirection = JigViewSide.GetDirectionalPoint(pA, pB, pCam)
            If stDirection <> PromptStatus.OK Then Return

            ' Hướng chiếu = pháp tuyến đường cắt, từ chân vuông góc trên đường cắt về phía con mắt.
            Dim duongCat = New Line(pA, pB)
            ' The line is extended, so an eye picked beyond either end still gets a perpendicular
            ' foot.
            Dim foot = duongCat.GetClosestPointTo(pCam, True)
            duongCat.Dispose()

            Dim vecFromEye = pCam - foot
            Dim normalSide As Vector3d
            ' An eye on the cut line gives no direction, so the cut direction turned 90° is used
            ' instead.
            If vecFromEye.Length < 0.001 Then
                ' pCam nằm trên đường cắt → lấy pháp tuyến xoay 90° của đường cắt.
                Dim lineDir As Vector3d = pB - pA
                lineDir = lineDir.GetNormal()
                normalSide = lineDir.RotateBy(Math.PI / 2, Vector3d.ZAxis)
            Else
                normalSide = vecFromEye.GetNormal()
            End If
            Dim normalDir = normalSide

            ' Hướng xuôi theo đường cắt (vuông góc với hướng chiếu)
            Dim dirCutXuoi = New Vector3d(normalDir.Y, -normalDir.X, 0)
            Dim pFrontA = pA
            Dim pFrontB = pB
            ' Sắp xếp 2 đầu đường cắt theo hướng xuôi (so hình chiếu lên dirCutXuoi tính từ con mắt).
            Dim tichB = (pB - pCam).DotProduct(dirCutXuoi)
            ' This puts the endpoint with the smaller projection on dirCutXuoi first. With the eye
            ' above a horizontal cut, normalDir is (0,1,0) and dirCutXuoi is (1,0,0), so pFrontA
            ' becomes the left point. Subtracting pCam moves both projections equally, so it does
            ' not change the order.
            If tichB < (pA - pCam).DotProduct(dirCutXuoi) Then
                pFrontA = pB
                pFrontB = pA
            End If

            ' ── Bước 2: tên mặt cắt ──
            Dim psoTen As New PromptStringOptions(vbLf & "Tên mặt cắt <" & _goiYTen & ">")
            psoTen.AllowSpaces = False
            Dim prTen = ed.GetString(psoTen)
            ' Only Cancel aborts. Other statuses, such as an empty entry, fall back to the
            ' suggested name.
            If prTen.Status = PromptStatus.Cancel Then Return
            Dim ten As String = If(prTen.Status = PromptStatus.OK AndAlso prTen.StringResult.Trim().Length > 0,
                                   prTen.StringResult.Trim(), _goiYTen)

            ' ── BƯỚC 3: đặt ĐIỂM ĐẶT hình cắt (theo chân tường) ──
            Dim prDiem = ed.GetPoint(New PromptPointOptions(vbLf & "Điểm đặt hình cắt (góc trái – chân tường)"))
            If prDiem.Status <> PromptStatus.OK Then Return
            Dim diemDat As Point3d = prDiem.Value

            ' ── vẽ CHỈ phần bị cắt ──
            Try
                Try
                    ' The scale is at least 1. A failure here is ignored so drawing still
                    ' proceeds.
                    mdl_setup_sxcad.Khoi_Tao_Dim_Style(CInt(Math.Max(1.0, WallSettings.Current.TyLeBanVe)))
                Catch
                End Try

                Dim soMang As Integer = 0
                Dim bboxes As New List(Of Double())
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        soMang = MatCatEngine.VeMatCat(db, tr, pFrontA, pFrontB, diemDat, ten, bboxes, normalDir)
                        tr.Commit()
                    End Using
                    ' The level marks need the boxes collected by VeMatCat. They are drawn after
                    ' its transaction commits.
                    If soMang > 0 Then
                        MatCatEngine.VeCaoDoSau(bboxes)
                    End If

                    ' Kẻ ký hiệu đường cắt
                    Try
                        Dim lineVALLAVAN As New Line(pFrontA, pFrontB)
                        Global.vallavan.Mat_Bang_Tuong.cmdWSections.CreateLineMC(doc, lineVALLAVAN, ten, normalDir)
                        lineVALLAVAN.Dispose()
                    Catch
                    End Try
                End Using

                If soMang = 0 Then
                    ed.WriteMessage(vbLf & "Đường cắt không cắt qua cấu kiện shop nào.")
                Else
                    ed.WriteMessage(vbLf & "Đã vẽ mặt cắt " & ten & "-" & ten & " (" & soMang & " mảng, kèm dim + cao độ). Chỉ thể hiện PHẦN BỊ CẮT.")
                    ' The suggestion advances only after something was drawn.
                    TangTen(ten)
                End If

            Catch ex As System.Exception
                ed.WriteMessage(vbLf & "Lỗi vẽ mặt cắt: " & ex.Message)
            End Try
        End Sub

        ' Tăng gợi ý tên: số → số+1; chữ đơn → chữ kế (A→B); còn lại giữ nguyên.
        Private Shared Sub TangTen(ten As String)
            Dim n As Integer
            ' Any integer text counts, so "-1" suggests "0".
            If Integer.TryParse(ten, n) Then
                _goiYTen = CStr(n + 1)
            ElseIf ten.Length = 1 AndAlso ten.ToUpperInvariant()(0) >= "A"c AndAlso ten.ToUpperInvariant()(0) < "Z"c Then
                _goiYTen = ChrW(AscW(ten.ToUpperInvariant()(0)) + 1)
            Else
                _goiYTen = ten
            End If
        End Sub

    End Class

End Namespace
