' Computes wall quantities from an AutoCAD drawing and provides a jig that previews a wall while
' it is drawn. ScanWalls walks model space and keeps only curves whose XData, under the configured
' application name, carries the CENTERLINE marker and that have wall data. For each one it derives
' length, net face area, masonry volume, plaster and reveal areas and opening counts, then adds
' them into groups keyed by name, material and width. It formats the grouped results as a text
' report in metres. WallJig samples the next point, builds a temporary polyline, shifts it to the
' centerline through WallEngine.OffsetToCenter and draws both faces at half the width.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Tuong

Partial Public Module WallEngine

#Region "Thống kê"

    ''' <summary>
    ''' Only entities whose marker kind equals this value are counted as walls; every other marked
    ''' entity is skipped.
    ''' </summary>
    Private Const MARK_CENTER As String = "CENTERLINE"
    ''' <summary>
    ''' Here it also serves as the threshold for deciding whether an opening's sill sits above the
    ''' floor.
    ''' </summary>
    Private Const BULGE_EPS As Double = 0.000001

    ''' <summary>Quét các tường trong bản vẽ và trả báo cáo văn bản.</summary>
    Public Function ScanWalls(db As Database) As String
        Dim cfg = WallSettings.Current
        ' Sorted dictionaries make the report list groups and openings in key order.
        Dim groups As New SortedDictionary(Of String, NhomTuong)
        Dim doors As New SortedDictionary(Of String, Integer)
        ' Shares its keys with doors; both are updated together, so the lookup in the report
        ' cannot miss.
        Dim doorArea As New Dictionary(Of String, Double)

        Dim soTuong As Integer = 0

        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = GetModelSpace(db, tr, OpenMode.ForRead)
            For Each id As ObjectId In ms
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For
                Dim rb = ent.GetXDataForApplication(cfg.AppName)
                If rb Is Nothing Then Continue For
                Dim kind As String = Nothing, info As String = Nothing
                ReadMarkers(rb, kind, info)
                If kind <> MARK_CENTER Then Continue For
                Dim cl = TryCast(ent, Curve)
                If cl Is Nothing Then Continue For
                ' Curves whose wall data cannot be read are skipped and do not count toward the
                ' wall total.
                Dim wd = ReadWallData(tr, id)
                If wd Is Nothing Then Continue For

                ' Distance at the end parameter is the whole curve length in drawing units,
                ' including the closing segment of a closed curve.
                Dim dai = cl.GetDistanceAtParameter(cl.EndParam)   ' mm
                Dim cao = wd.Height                               ' mm
                ' Gross face area before openings are removed, e.g. 5000 mm long × 3000 mm high =
                ' 15,000,000 mm², reported as 15 m².
                Dim dtMatDung = dai * cao                          ' mm²
                Dim trongTrat As Double = 0.0
                Dim ngoaiTrat As Double = 0.0
                Dim tratMa As Double = 0.0

                ' Trát mặt bên: phần cao trát của trái/phải, theo phía Trong/Ngoài của chính mặt đó.
                For Each ps In {wd.PlasterLeft, wd.PlasterRight}
                    If Not ps.CoTrat() Then Continue For
                    Dim h As Double = dai * ps.ChieuCaoTrat(cao)
                    ' Any mode other than "Trong" is added to the outside total.
                    If ps.Mode = "Trong" Then trongTrat += h Else ngoaiTrat += h
                Next

                ' Trát mặt trên/dưới (tường hở): diện tích chiều dày × cao trát.
                If Not cl.Closed Then
                    For Each ps In {wd.PlasterTop, wd.PlasterBottom}
                        If Not ps.CoTrat() Then Continue For
                        Dim ar As Double = wd.Width * ps.ChieuCaoTrat(cao)
                        If ps.Mode = "Trong" Then trongTrat += ar Else ngoaiTrat += ar
                    Next
                End If

                For Each op In wd.Openings
                    ' Trừ lỗ cửa khỏi diện tích xây.
                    dtMatDung -= op.Width * op.DoorHeight
                    For Each ps In {wd.PlasterLeft, wd.PlasterRight}
                        If Not ps.CoTrat() Then Continue For
                        Dim ch As Double = ps.ChieuCaoTrat(cao)
                        ' Phần lỗ cửa nằm trong chiều cao trát.
                        Dim cdTrat As Double = Math.Max(0, Math.Min(ch, op.SillHeight + op.DoorHeight) - Math.Max(0, op.SillHeight))
                        Dim ar As Double = op.Width * cdTrat
                        If ps.Mode = "Trong" Then trongTrat -= ar Else ngoaiTrat -= ar
                    Next
                    ' Trát má cửa: chu vi lỗ (cả ngưỡng nếu lỗ cao hơn sàn) × chiều dày tường.
                    Dim chuVi As Double = 2 * op.DoorHeight + op.Width + If(op.SillHeight > BULGE_EPS, op.Width, 0.0)
                    tratMa += chuVi * wd.Width

                    ' Openings with blank names are pooled under "(cua)".
                    Dim norlazoDoor = If(op.Name.Trim().Length > 0, op.Name.Trim(), "(cua)")
                    If doors.ContainsKey(norlazoDoor) Then
                        doors(norlazoDoor) += 1 : doorArea(norlazoDoor) += op.Width * op.DoorHeight
                    Else
                        doors(norlazoDoor) = 1 : doorArea(norlazoDoor) = op.Width * op.DoorHeight
                    End If
                Next
                ' Openings larger than the wall or its plaster band would leave negative values,
                ' so each total is floored at zero.
                If dtMatDung < 0 Then dtMatDung = 0
                If trongTrat < 0 Then trongTrat = 0
                If ngoaiTrat < 0 Then ngoaiTrat = 0

                ' Gom nhóm: loại tường + vật liệu + chiều dày
                Dim loai = If(wd.Name.Trim().Length > 0, wd.Name.Trim(), "(khong ten)")
                Dim ma = If(wd.MaterialSymbol.Trim().Length > 0, wd.MaterialSymbol.Trim(), "-")
                ' CInt rounds the width, so 200.4 and 199.6 both land in the "day 200" group.
                Dim key = loai & " - " & ma & " - day " & CInt(wd.Width)
                Dim nh As NhomTuong = Nothing
                If Not groups.TryGetValue(key, nh) Then
                    nh = New NhomTuong() : groups(key) = nh
                End If

                ' Plan area is length × thickness. Volume is the net face area after openings ×
                ' thickness.
                nh.Count += 1 : nh.TongDai += dai : nh.DTMatBang += dai * wd.Width
                nh.DTMatDung += dtMatDung : nh.VXay += dtMatDung * wd.Width
                nh.TratTrong += trongTrat : nh.TratNgoai += ngoaiTrat : nh.TratMa += tratMa

                soTuong += 1
            Next
            ' Nothing is written; committing simply ends the read transaction normally.
            tr.Commit()
        End Using

        Dim sb As New Text.StringBuilder()
        sb.AppendLine("=== THONG KE TUONG (m / m2 / m3, gia dinh ban ve mm; DT/V da tru lo cua) ===")
        sb.AppendLine($"Tong so buc tuong: {soTuong}")
        ' Grand totals are summed from the group rows, so they match the sum of the listed lines.
        Dim tDai, tDTMB, tDTMD, tVX, tTT, tTN, tMa As Double
        tDai = 0 : tDTMB = 0 : tDTMD = 0 : tVX = 0 : tTT = 0 : tTN = 0 : tMa = 0
        For Each kv In groups
            Dim nh = kv.Value
            tDai += nh.TongDai : tDTMB += nh.DTMatBang : tDTMD += nh.DTMatDung : tVX += nh.VXay
            tTT += nh.TratTrong : tTN += nh.TratNgoai : tMa += nh.TratMa
            ' Dividing by 1000, 10⁶ and 10⁹ converts mm, mm² and mm³ to m, m² and m³, which holds
            ' only if the drawing is in millimetres.
            sb.AppendLine($"  {kv.Key}: {nh.Count} buc | dai {nh.TongDai / 1000.0:0.##} m | " &
                          $"MB {nh.DTMatBang / 1000000.0:0.##} m2 | DT xay {nh.DTMatDung / 1000000.0:0.##} m2 | " &
                          $"V xay {nh.VXay / 1000000000.0:0.###} m3 | trat trong {nh.TratTrong / 1000000.0:0.##} m2 | " &
                          $"trat ngoai {nh.TratNgoai / 1000000.0:0.##} m2 | trat ma {nh.TratMa / 1000000.0:0.##} m2")
        Next
        sb.AppendLine($"TONG: dai {tDai / 1000.0:0.##} m | MB {tDTMB / 1000000.0:0.##} m2 | " &
                      $"DT xay {tDTMD / 1000000.0:0.##} m2 | V xay {tVX / 1000000000.0:0.###} m3 | " &
                      $"trat trong {tTT / 1000000.0:0.##} m2 | trat ngoai {tTN / 1000000.0:0.##} m2 | trat ma {tMa / 1000000.0:0.##} m2")
        ' The openings section is printed only when at least one opening was found.
        If doors.Count > 0 Then
            sb.AppendLine("--- CUA / LO MO ---")
            For Each kv In doors
                sb.AppendLine($"  {kv.Key}: {kv.Value} cai | DT lo {doorArea(kv.Key) / 1000000.0:0.##} m2")
            Next
        End If
        Return sb.ToString()

    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Opens the block table for reading and returns the model space record in the mode the caller
    ''' asks for.
    ''' </summary>
    Private Function GetModelSpace(db As Database, tr As Transaction, mode As OpenMode) As BlockTableRecord
        Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Return CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), mode), BlockTableRecord)
    End Function

#End Region

#Region "Tia, kẹp hạng mục tường theo vuông góc"

    ''' <summary>
    ''' Only DauCuoi is created by the constructor; the other lists start as Nothing until assigned.
    ''' </summary>
    Private Class PartnerInfo
        Public Handle As String
        Public Width As Double
        Public Length As Double
        Public Rects As List(Of Point3d())
        Public RectsTrat As List(Of Point3d())
        Public OpeningRects As List(Of Point3d())
        Public RectsGoc As List(Of Point3d())
        Public RectsTratGoc As List(Of Point3d())
        Public DauCuoi As List(Of Point3d)
        Public Sub New()
            DauCuoi = New List(Of Point3d)()
        End Sub
    End Class

    ''' <summary>
    ''' CoBatKy is true when either the plus side or the minus side has a miter intersection.
    ''' </summary>
    Private Class MiterDauInfo ' cắt vát đầu tường
        Public CoPlus As Boolean
        Public CoMinus As Boolean
        Public GiaoPlus As Point3d
        Public GiaoMinus As Point3d
        Friend ReadOnly Property CoBatKy As Boolean
            Get
                Return CoPlus OrElse CoMinus
            End Get
        End Property
    End Class

    ''' <summary>
    ''' All three lists are created with the instance, so they are empty rather than Nothing.
    ''' </summary>
    Public Class TruGiaoInfo
        Public XayGiao As New List(Of Double())
        Public TratGiaoTrong As New List(Of Double())
        Public TratGiaoNgoai As New List(Of Double())
    End Class

    ''' <summary>
    ''' Per-group accumulators kept in drawing units; the plaster fields are areas in mm², like
    ''' DTMatDung.
    ''' </summary>
    Private Class NhomTuong
        Public Count As Integer
        Public TongDai As Double    ' mm
        Public DTMatBang As Double    ' mm²
        Public DTMatDung As Double    ' mm²
        Public VXay As Double    ' mm³
        Public TratTrong As Double
        Public TratNgoai As Double
        Public TratMa As Double
    End Class

#End Region

End Module

''' <summary>
''' Jig xem trước tường khi vẽ (tùy chọn khép kín "C").
''' </summary>
Public Class WallJig
    Inherits DrawJig

    ''' <summary>
    ''' Holds the points already fixed. _cur is the live cursor point appended after them.
    ''' </summary>
    Private ReadOnly _pts As Point3dCollection
    Private ReadOnly _width As Double
    Private ReadOnly _just As String
    Private ReadOnly _msg As String
    Private ReadOnly _choKhepKin As Boolean
    Private _cur As Point3d
    Private _tuKhoa As String = ""

    Public ReadOnly Property DiemHienTai As Point3d
        Get
            Return _cur
        End Get
    End Property
    Public ReadOnly Property TuKhoa As String
        Get
            Return _tuKhoa
        End Get
    End Property

    ''' <summary>
    ''' pts must contain at least one point, since its last point seeds the cursor and the base
    ''' point.
    ''' </summary>
    Public Sub New(pts As Point3dCollection, width As Double, justification As String, msg As String, Optional choKhepKin As Boolean = False)
        _pts = pts
        _width = width
        _just = justification
        _msg = msg
        _choKhepKin = choKhepKin
        _cur = pts(pts.Count - 1)
    End Sub

    ''' <summary>
    ''' A move within 0.001 returns NoChange, which avoids a redraw. A keyword is stored in TuKhoa
    ''' and ends the drag with Cancel. Enter or escape also return Cancel but leave TuKhoa empty, so
    ''' the caller tells them apart by TuKhoa.
    ''' </summary>
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim opt As New JigPromptPointOptions(vbLf & _msg)
        opt.BasePoint = _pts(_pts.Count - 1)
        opt.UseBasePoint = True
        opt.UserInputControls = UserInputControls.Accept3dCoordinates Or
                                 UserInputControls.NullResponseAccepted
        ' The close keyword is offered only when the caller allowed closing.
        If _choKhepKin Then opt.Keywords.Add("C", "C", "Khép kín(C)")
        Dim res = prompts.AcquirePoint(opt)
        If res.Status = PromptStatus.OK Then
            If res.Value.IsEqualTo(_cur, New Tolerance(0.001, 0.001)) Then Return SamplerStatus.NoChange
            _cur = res.Value
            Return SamplerStatus.OK
        End If
        If res.Status = PromptStatus.Keyword Then
            _tuKhoa = res.StringResult
            Return SamplerStatus.Cancel
        End If
        Return SamplerStatus.Cancel
    End Function

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        ' Vẽ tim tường và hai mép xem trước
        Dim poly As New Autodesk.AutoCAD.DatabaseServices.Polyline()
        Try
            For i = 0 To _pts.Count - 1
                ' Vertices are flattened to 2D with zero bulge and zero widths, so the preview is
                ' always straight segments.
                poly.AddVertexAt(i, New Point2d(_pts(i).X, _pts(i).Y), 0, 0, 0)
            Next
            poly.AddVertexAt(_pts.Count, New Point2d(_cur.X, _cur.Y), 0, 0, 0)
            ' A near-zero-length polyline, such as the cursor on the last point, is not previewed.
            If poly.Length < 0.01 Then Return True

            ' The result may be the same object as poly, which is why disposal below checks the
            ' reference.
            Dim cl = WallEngine.OffsetToCenter(poly, _width, _just)
            Try
                cl.ColorIndex = 8
                draw.Geometry.Draw(cl)

                Dim off = _width / 2.0
                ' Offsetting the centerline by ± half the width gives the two wall faces.
                Dim offsets = {off, -off}  ' Vẽ mép ngoài và mép trong
                For Each side In offsets
                    Dim offs As DBObjectCollection = Nothing
                    ' If an offset throws, that face is left undrawn and the other face is still
                    ' tried.
                    Try
                        offs = cl.GetOffsetCurves(side)
                        For Each o As DBObject In offs
                            Dim e = TryCast(o, Entity)
                            If e IsNot Nothing Then
                                e.ColorIndex = 7
                                draw.Geometry.Draw(e)
                            End If
                        Next
                    Catch
                    Finally
                        ' Offset curves are new objects outside the database, so they are disposed
                        ' once drawn.
                        If offs IsNot Nothing Then
                            For Each o As DBObject In offs : o.Dispose() : Next
                        End If
                    End Try
                Next
            Finally
                ' The centerline is disposed only when it is a separate object, because poly is
                ' disposed in the outer Finally.
                If Not ReferenceEquals(cl, poly) Then cl.Dispose()
            End Try
        Catch
        Finally
            poly.Dispose()
        End Try
        ' Returning True tells the jig that drawing is complete, even when the preview was
        ' skipped.
        Return True
    End Function
End Class

End Namespace
