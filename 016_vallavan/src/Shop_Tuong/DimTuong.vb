Namespace Shop_Tuong
''' <summary>
''' Dim tường (TDIMTUONG_SXCAD): chuỗi dim dọc đoạn tim được chọn — hai đầu tường và hai mép
''' mỗi cửa/lỗ mở; với Dim2Lop thêm một lớp dim tổng bên ngoài.
''' </summary>
Public Module DimTuong

    Public Class ThongTinDim
        Public TimId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Public DiemDau As Autodesk.AutoCAD.Geometry.Point3d
        Public Huong As Autodesk.AutoCAD.Geometry.Vector3d
        Public Phap As Autodesk.AutoCAD.Geometry.Vector3d
        Public DaiDoan As Double
        ' Khoảng cách các mốc dim tính từ DiemDau, tăng dần, gồm 0 và DaiDoan.
        Public Moc As New List(Of Double)
        Public BeRong As Double

        Public Function DiemTai(kc As Double, lech As Double) As Autodesk.AutoCAD.Geometry.Point3d
            Return DiemDau + Huong * kc + Phap * lech
        End Function

        ' Khoảng lệch (có dấu) của một điểm so với tim, theo pháp tuyến.
        Public Function LechCua(p As Autodesk.AutoCAD.Geometry.Point3d) As Double
            Return (p - DiemDau).DotProduct(Phap)
        End Function
    End Class

    ''' <summary>
    ''' Lấy đoạn thẳng của tim gần điểm chọn nhất và các mốc cửa nằm trên đoạn đó. Trả False kèm
    ''' lý do khi không dim được (tim không phải đường thẳng/polyline, đoạn cong, thiếu dữ liệu).
    ''' </summary>
    Public Function ChuanBiDim(db As Autodesk.AutoCAD.DatabaseServices.Database, timId As Autodesk.AutoCAD.DatabaseServices.ObjectId,
                               diemChon As Autodesk.AutoCAD.Geometry.Point3d, ByRef info As ThongTinDim, ByRef loi As String) As Boolean
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim data As WallData = WallEngine.ReadWallData(tr, timId)
            If data Is Nothing Then loi = "tường không có dữ liệu." : Return False
            Dim cv = TryCast(tr.GetObject(timId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
            Dim p0, p1 As Autodesk.AutoCAD.Geometry.Point3d
            Dim kcDau As Double = 0
            If TypeOf cv Is Autodesk.AutoCAD.DatabaseServices.Line Then
                p0 = cv.StartPoint : p1 = cv.EndPoint
            ElseIf TypeOf cv Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                Dim pl = CType(cv, Autodesk.AutoCAD.DatabaseServices.Polyline)
                Dim gan = pl.GetClosestPointTo(diemChon, False)
                Dim k As Integer = CInt(Math.Floor(pl.GetParameterAtPoint(gan)))
                If k >= pl.NumberOfVertices - 1 AndAlso Not pl.Closed Then k = pl.NumberOfVertices - 2
                If k < 0 Then loi = "tim tường không có đoạn nào." : Return False
                If Math.Abs(pl.GetBulgeAt(k)) > 0.000001 Then loi = "đoạn tường cong." : Return False
                p0 = pl.GetPoint3dAt(k) : p1 = pl.GetPoint3dAt((k + 1) Mod pl.NumberOfVertices)
                kcDau = pl.GetDistanceAtParameter(k)
            Else
                loi = "tim tường không phải Line/Polyline." : Return False
            End If
            Dim dai As Double = p0.DistanceTo(p1)
            If dai < 1 Then loi = "đoạn tường quá ngắn." : Return False

            info = New ThongTinDim With {.TimId = timId, .DiemDau = p0, .DaiDoan = dai, .BeRong = data.Width}
            info.Huong = (p1 - p0).GetNormal()
            info.Phap = Autodesk.AutoCAD.Geometry.Vector3d.ZAxis.CrossProduct(info.Huong).GetNormal()
            info.Moc.Add(0) : info.Moc.Add(dai)
            For Each op In data.Openings
                For Each kc In {op.DistAlong - kcDau, op.DistAlong + op.Width - kcDau}
                    If kc > 0.5 AndAlso kc < dai - 0.5 Then info.Moc.Add(kc)
                Next
            Next
            info.Moc = info.Moc.Distinct().OrderBy(Function(x) x).ToList()
            tr.Commit()
        End Using
        Return True
    End Function

    ''' <summary>Kéo vị trí đường dim: xem trước đường dim song song tim qua điểm con trỏ.</summary>
    Public Class DimTuongJig
        Inherits Autodesk.AutoCAD.EditorInput.DrawJig
        Private ReadOnly _info As ThongTinDim
        Public DiemDat As Autodesk.AutoCAD.Geometry.Point3d

        Public Sub New(info As ThongTinDim)
            _info = info
            DiemDat = info.DiemTai(info.DaiDoan / 2, info.BeRong)
        End Sub

        Protected Overrides Function Sampler(prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
            Dim po As New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions(vbLf & "Chọn vị trí đường dim")
            Dim r = prompts.AcquirePoint(po)
            If r.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return Autodesk.AutoCAD.EditorInput.SamplerStatus.Cancel
            If r.Value.DistanceTo(DiemDat) < 0.001 Then Return Autodesk.AutoCAD.EditorInput.SamplerStatus.NoChange
            DiemDat = r.Value
            Return Autodesk.AutoCAD.EditorInput.SamplerStatus.OK
        End Function

        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            Dim lech = _info.LechCua(DiemDat)
            Using ln As New Autodesk.AutoCAD.DatabaseServices.Line(_info.DiemTai(0, lech), _info.DiemTai(_info.DaiDoan, lech))
                draw.Geometry.Draw(ln)
            End Using
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Vẽ chuỗi dim qua điểm đặt (lớp dim tổng thêm một khoảng ra ngoài khi Dim2Lop và có cửa).
    ''' Trả về số dim đã vẽ.
    ''' </summary>
    Public Function VeDimTheoDiem(db As Autodesk.AutoCAD.DatabaseServices.Database, info As ThongTinDim,
                                  diemDat As Autodesk.AutoCAD.Geometry.Point3d) As Integer
        Dim st = WallSettings.Current
        Dim lech As Double = info.LechCua(diemDat)
        Dim n As Integer = 0
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
            Dim idLop = LayerHelper.EnsureLayer(db, tr, st.DimLayer, st.DimColor)
            Dim styleId = db.Dimstyle
            Dim dst = CType(tr.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.DimStyleTable)
            Dim tenStyle As String = mdl_setup_sxcad.SYS_DIMSTYLE_SXC & CStr(CInt(Math.Max(1.0, st.TyLeBanVe)))
            If dst.Has(tenStyle) Then styleId = dst(tenStyle)

            Dim lop As New List(Of KeyValuePair(Of List(Of Double), Double))
            lop.Add(New KeyValuePair(Of List(Of Double), Double)(info.Moc, lech))
            If st.Dim2Lop AndAlso info.Moc.Count > 2 Then
                ' The overall row sits three text heights (2.5 at the drawing scale) further out.
                Dim ra As Double = Math.Sign(If(lech = 0, 1.0, lech)) * 3 * 2.5 * Math.Max(1.0, st.TyLeBanVe)
                lop.Add(New KeyValuePair(Of List(Of Double), Double)(New List(Of Double) From {0, info.DaiDoan}, lech + ra))
            End If
            For Each kv In lop
                For i As Integer = 0 To kv.Key.Count - 2
                    Dim dm As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension(
                        info.DiemTai(kv.Key(i), 0), info.DiemTai(kv.Key(i + 1), 0),
                        info.DiemTai((kv.Key(i) + kv.Key(i + 1)) / 2, kv.Value), "", styleId)
                    dm.LayerId = idLop
                    ms.AppendEntity(dm) : tr.AddNewlyCreatedDBObject(dm, True)
                    n += 1
                Next
            Next
            tr.Commit()
        End Using
        Return n
    End Function

End Module
End Namespace
