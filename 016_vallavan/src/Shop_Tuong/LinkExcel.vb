' Links drawing objects and rows of an Excel sheet that is already open, in both directions, by
' matching a key against the text in column B. The one-shot command reads the key from a picked
' object, finds the first matching row across all open workbooks, highlights it and scrolls to it.
' The toggle command starts a 400 ms timer that polls Excel's active row and zooms the drawing to
' the points that BangKhoiLuong.NoiLine returns for that key. It also draws transient circle
' markers there. Module fields hold the timer, the last key acted on, the live markers, and the
' highlighted row with its saved cell formats so it can be restored.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel

Namespace Shop_Tuong
    ''' <summary>Soi 2 chieu CAD - Excel.
    ''' CAD->Excel : chon cau kien -> ZOOM/PAN toi nhom cung ky hieu + marker + nhay dong trong Excel.
    ''' Excel->CAD : chon/click 1 dong Excel -> CAD tu soi theo (polling, non-blocking).</summary>
    Public Module LinkExcel

#Region "Excel COM constants"
        ''' <summary>
        ''' Excel's constant for "no interior pattern"; BoToVang compares the saved pattern against
        ''' it to decide between resetting the pattern and restoring a color.
        ''' </summary>
        Private Const XL_NONE As Integer = -4142
        ''' <summary>
        ''' Interior color written across columns A to S of the matched row.
        ''' </summary>
        Private Const VANG As Integer = 65535
#End Region

#Region "Trang thai che do CAD->Excel (marker + cursor tu soi)"
        ''' <summary>
        ''' Non-Nothing exactly while Excel-following mode is on; TBAMEXCEL_SXCAD uses this as its
        ''' on/off switch.
        ''' </summary>
        Private _timer As System.Windows.Forms.Timer = Nothing
        ''' <summary>
        ''' Key handled by the last timer tick, so a row that stays selected is zoomed to once
        ''' rather than every 400 ms.
        ''' </summary>
        Private _kyHieuCuoi As String = ""
        ''' <summary>
        ''' Transient circles currently on screen; each one must be erased from the TransientManager
        ''' and disposed before the list is cleared.
        ''' </summary>
        Private ReadOnly _marker As New List(Of Drawable)()
#End Region

#Region "Trang thai to vang dong trong Excel"
        Private _wsVang As Object = Nothing
        Private _dongVang As Integer = 0
        ''' <summary>
        ''' Nineteen slots, one per column A to S, holding the pattern and color each cell had
        ''' before highlighting; index is column minus one.
        ''' </summary>
        Private _patGoc(18) As Object
        Private _mauGoc(18) As Object
#End Region

#Region "Command 1: TSOIEXCEL_SXCAD (CAD->Excel)"
        <CommandMethod("TSOIEXCEL_SXCAD")>
        Public Sub TSOIEXCEL_SXCAD()
            If Not BanQuyenShop.CoBanQuyenShop() Then Return
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            ' AllowNone makes Enter return a non-OK status, which ends the pick loop the same way
            ' Escape does.
            Dim opt As New PromptEntityOptions(vbLf & "Chọn cấu kiện / ghi chú cần soi sang Excel (Enter để kết thúc)")
            opt.AllowNone = True
            Do
                Dim res = ed.GetEntity(opt)
                If res.Status <> PromptStatus.OK Then Exit Do
                Dim ky As String = ""
                ' The transaction is only read from; committing just closes it.
                Using tr = db.TransactionManager.StartTransaction()
                    ky = KyHieuCuaDoiTuong(db, tr, res.ObjectId)
                    tr.Commit()
                End Using
                If ky.Length = 0 Then
                    ed.WriteMessage(vbLf & "Không đọc được ký hiệu của đối tượng này — chọn tim/mép/ghi chú của cấu kiện.")
                    Continue Do
                End If
                ' Any COM failure ends the loop, since a broken Excel connection would fail again
                ' on every later pick.
                Try
                    Dim xl = ExcelDangChay()
                    If xl Is Nothing Then
                        ed.WriteMessage(vbLf & "Không thấy Excel đang mở. Hãy mở file bảng khối lượng đã xuất rồi thử lại.")
                        Exit Do
                    End If
                    If ChonDongTheoKyHieu(xl, ky) Then
                        ed.WriteMessage(vbLf & "Excel đã nhảy tới dòng ký hiệu """ & ky & """.")
                    Else
                        ed.WriteMessage(vbLf & "Không tìm thấy ký hiệu """ & ky & """ trong bảng Excel đang mở.")
                    End If
                Catch ex As System.Exception
                    ed.WriteMessage(vbLf & "Lỗi khi nói chuyện với Excel: " & ex.Message)
                    Exit Do
                End Try
            Loop
        End Sub
#End Region

#Region "Command 2: TBAMEXCEL_SXCAD (Excel->CAD)"
        <CommandMethod("TBAMEXCEL_SXCAD")>
        Public Sub TBAMEXCEL_SXCAD()
            If Not BanQuyenShop.CoBanQuyenShop() Then Return
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim ed As Editor = doc.Editor

            ' A second run of the command turns the mode off instead of starting another timer.
            If _timer IsNot Nothing Then
                DungBamExcel()
                ed.WriteMessage(vbLf & "Đã TẮT chế độ bám theo Excel.")
                Return
            End If

            Try
                If ExcelDangChay() Is Nothing Then
                    ed.WriteMessage(vbLf & "Không thấy Excel đang mở. Hãy mở file bảng khối lượng đã xuất rồi bật lại.")
                    Return
                End If
            Catch
                ed.WriteMessage(vbLf & "Không kết nối được Excel.")
                Return
            End Try

            ' Clearing the last key makes the first tick act on whatever row is already selected.
            _kyHieuCuoi = ""
            ' A Windows Forms timer raises Tick on the UI thread, where AutoCAD and COM calls from
            ' this module are made.
            _timer = New System.Windows.Forms.Timer()
            _timer.Interval = 400
            AddHandler _timer.Tick, AddressOf Timer_Tick
            _timer.Start()
            ed.WriteMessage(vbLf & "Đã BẬT bám theo Excel — click dòng bên Excel, CAD sẽ zoom tới nhóm cấu kiện." & vbLf & "Bấm nút (hoặc gõ TBAMEXCEL_SXCAD) lần nữa để tắt.")
        End Sub

        ''' <summary>
        ''' Stops and disposes the timer inside a Try so cleanup of the key and markers still runs
        ''' if the timer is already in a bad state.
        ''' </summary>
        Private Sub DungBamExcel()
            Try
                If _timer IsNot Nothing Then
                    _timer.Stop()
                    RemoveHandler _timer.Tick, AddressOf Timer_Tick
                    _timer.Dispose()
                End If
            Catch
            End Try
            _timer = Nothing
            _kyHieuCuoi = ""
            XoaMarker()
        End Sub

        Private Sub Timer_Tick(sender As Object, e As System.EventArgs)
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim ky As String = ""
            Try
                Dim xl = ExcelDangChay()
                ' Excel has closed, so the mode shuts itself off instead of polling forever.
                If xl Is Nothing Then
                    DungBamExcel()
                    Return
                End If
                Dim cell = xl.ActiveCell
                If cell Is Nothing Then Return
                Dim ws = xl.ActiveSheet
                If ws Is Nothing Then Return
                ' Reads the displayed text of column B in the active cell's row, the same column
                ' DoCotB searches in the other direction.
                ky = CStr(ws.Cells(CInt(cell.Row), 2).Text)
                If ky Is Nothing Then Return
                ky = ky.Trim()
            Catch
                Return
            End Try
            If ky.Length = 0 Then Return
            ' The key is recorded before zooming, so a zoom that fails is not retried until a
            ' different row is selected.
            If String.Equals(ky, _kyHieuCuoi, StringComparison.OrdinalIgnoreCase) Then Return
            _kyHieuCuoi = ky

            Try
                ' The tick runs outside any command, so the document must be locked before NoiLine
                ' and the view change touch it.
                Using doc.LockDocument()
                    SoiNhomTheoKyHieu(doc, ky)
                End Using
            Catch
            End Try
        End Sub
#End Region

#Region "NoiLine + ZOOM/PAN + marker"
        ''' <summary>
        ''' Returns the number of points found, or 0 when NoiLine throws or finds nothing; in the
        ''' empty case old markers are removed so they don't point at the wrong group.
        ''' </summary>
        Friend Function SoiNhomTheoKyHieu(doc As Document, kyHieu As String) As Integer
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Dim pts As New List(Of Point3d)
            Try
                BangKhoiLuong.NoiLine(db, kyHieu, Point3d.Origin, False, pts)
            Catch
                Return 0
            End Try
            If pts.Count = 0 Then
                XoaMarker()
                Return 0
            End If

            Dim minX As Double = pts(0).X, maxX As Double = pts(0).X
            Dim minY As Double = pts(0).Y, maxY As Double = pts(0).Y
            For Each p In pts
                minX = Math.Min(minX, p.X)
                maxX = Math.Max(maxX, p.X)
                minY = Math.Min(minY, p.Y)
                maxY = Math.Max(maxY, p.Y)
            Next
            ' A floor of 1 keeps a single point or a straight line from producing a zero-sized
            ' view.
            Dim rongX As Double = Math.Max(1.0, maxX - minX)
            Dim rongY As Double = Math.Max(1.0, maxY - minY)
            ' Margin is 60% of the larger side plus 1000 units. Example: points spanning 2000 by
            ' 500 give a margin of 2200, so the box becomes 4200 by 2700.
            Dim dem As Double = Math.Max(rongX, rongY) * 0.6 + 1000.0
            rongX += dem
            rongY += dem

            Try
                Dim view = ed.GetCurrentView()
                Dim ti_le_ngang As Double = If(view.Height > 0, view.Width / view.Height, 1.0)
                ' Widens the height when the box is wider than the view's aspect allows.
                ' Continuing the example with a 1.5 aspect: 2700 × 1.5 = 4050 < 4200, so the
                ' height becomes 2800 and the width 4200.
                If rongY * ti_le_ngang < rongX Then rongY = rongX / Math.Max(0.0001, ti_le_ngang)
                view.CenterPoint = New Point2d((minX + maxX) / 2.0, (minY + maxY) / 2.0)
                view.Height = rongY
                view.Width = rongY * ti_le_ngang
                ed.SetCurrentView(view)
            Catch
            End Try

            ' Circle radius scales with the zoomed extent, giving 140 in the example above, so
            ' markers look the same size at any zoom.
            VeMarker(pts, Math.Max(rongX, rongY) / 30.0)

            Return pts.Count
        End Function

        Private Sub VeMarker(pts As List(Of Point3d), r As Double)
            ' Previous markers are removed first, so only the current group is marked.
            XoaMarker()
            Try
                Dim tm As TransientManager = TransientManager.CurrentTransientManager
                For Each p In pts
                    ' Red circles, each at least 1 unit in radius, centered on the group's points.
                    Dim c As New Circle(p, Vector3d.ZAxis, Math.Max(1.0, r))
                    c.ColorIndex = 1
                    _marker.Add(c)
                    tm.AddTransient(c, TransientDrawingMode.Highlight, 128, New IntegerCollection())
                Next
            Catch
            End Try
        End Sub

        Private Sub XoaMarker()
            Try
                Dim tm As TransientManager = TransientManager.CurrentTransientManager
                For Each d In _marker
                    Try
                        tm.EraseTransient(d, New IntegerCollection())
                        d.Dispose()
                    Catch
                    End Try
                Next
            Catch
            End Try
            ' Cleared even if erasing failed, so stale Drawables are never erased twice.
            _marker.Clear()
        End Sub
#End Region

#Region "Helpers chung"
        ''' <summary>
        ''' Tries three sources in order and returns the first non-blank trimmed value, or an empty
        ''' string if none gives one. Each lookup has its own Try, so a failure in one falls through
        ''' to the next.
        ''' </summary>
        Friend Function KyHieuCuaDoiTuong(db As Database, tr As Transaction, id As ObjectId) As String
            Try
                Dim br = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If br IsNot Nothing Then
                    Dim btr = TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    ' Only annotation blocks whose name starts with this prefix, compared in upper
                    ' case, are read; the key is in the attribute tagged W.
                    If btr IsNot Nothing AndAlso btr.Name.ToUpperInvariant().StartsWith("SXC_GHICHUTUONG") Then
                        For Each aid As ObjectId In br.AttributeCollection
                            Dim ar = TryCast(tr.GetObject(aid, OpenMode.ForRead), AttributeReference)
                            If ar IsNot Nothing AndAlso String.Equals(ar.Tag.Trim(), "W", StringComparison.OrdinalIgnoreCase) Then
                                Return (If(ar.TextString, "")).Trim()
                            End If
                        Next
                    End If
                End If
            Catch
            End Try
            Try
                ' Second source: the name stored on the wall whose centerline WallEngine resolves
                ' from the picked object.
                Dim cl As ObjectId = WallEngine.ResolveCenterlineId(db, tr, id)
                If Not cl.IsNull Then
                    Dim ws As WallData = WallEngine.ReadWallData(tr, cl)
                    If ws IsNot Nothing AndAlso (If(ws.Name, "")).Trim().Length > 0 Then Return ws.Name.Trim()
                End If
            Catch
            End Try
            Try
                ' Third source: the Ten field of component data attached to the object.
                Dim cs As CauKienData = CauKienEngine.DocData(tr, id)
                If cs IsNot Nothing AndAlso (If(cs.Ten, "")).Trim().Length > 0 Then Return cs.Ten.Trim()
            Catch
            End Try
            Return ""
        End Function

        Friend Function ExcelDangChay() As Object
            Try
                ' Returns Nothing when no running Excel instance can be obtained, so callers can
                ' treat Nothing as "Excel not open".
                Return Global.vallavan.sxCAD.Marshal2.GetActiveObject("Excel.Application")
            Catch
                Return Nothing
            End Try
        End Function

        Friend Function ChonDongTheoKyHieu(xl As Object, kyHieu As String) As Boolean
            Try
                ' Makes Excel visible so the user can see the jump.
                xl.Visible = True
                Dim wbs As Object = xl.Workbooks
                ' Workbooks and sheets are searched in Excel's own order, and the first matching
                ' row wins.
                For Each wb As Object In wbs
                    For Each ws As Object In wb.Worksheets
                        Dim r As Integer = DoCotB(ws, kyHieu)
                        If r > 0 Then
                            ' Activation and highlight errors are swallowed, so a found row still
                            ' returns True even if selecting it failed.
                            Try
                                wb.Activate()
                                ws.Activate()
                                ToVangDong(ws, r)
                                ws.Range("A" & r & ":S" & r).Select()
                                ' Leaves about five rows above the match; for rows 1 to 6 the
                                ' scroll clamps to row 1.
                                xl.ActiveWindow.ScrollRow = Math.Max(1, r - 5)
                            Catch
                            End Try
                            Return True
                        End If
                    Next
                Next
            Catch
            End Try
            Return False
        End Function
#End Region

#Region "Excel cell helpers (late-binding, luu/khoi phuc mau)"
        Private Sub ToVangDong(ws As Object, r As Integer)
            ' Restores any earlier highlight first, so at most one row is yellow at a time.
            BoToVang()
            Try
                For c As Integer = 1 To 19
                    Dim interior As Object = ws.Cells(r, c).Interior
                    _patGoc(c - 1) = interior.Pattern
                    _mauGoc(c - 1) = interior.Color
                Next
                ws.Range("A" & r & ":S" & r).Interior.Color = VANG
                _wsVang = ws
                _dongVang = r
            Catch
                _wsVang = Nothing
                _dongVang = 0
            End Try
        End Sub

        Friend Sub BoToVang()
            Try
                If _wsVang Is Nothing OrElse _dongVang <= 0 Then Return
                For c As Integer = 1 To 19
                    Dim interior As Object = _wsVang.Cells(_dongVang, c).Interior
                    ' A cell that had no fill gets its pattern reset instead of a color, since
                    ' restoring its color value would not bring back the empty fill.
                    If _patGoc(c - 1) IsNot Nothing AndAlso CInt(_patGoc(c - 1)) = XL_NONE Then
                        interior.Pattern = XL_NONE
                    Else
                        interior.Color = _mauGoc(c - 1)
                    End If
                Next
            Catch
            End Try
            _wsVang = Nothing
            _dongVang = 0
        End Sub

        Private Function DoCotB(ws As Object, kyHieu As String) As Integer
            Try
                Dim used As Object = ws.UsedRange
                ' Last used row is the first used row plus the row count minus one; a used range
                ' starting at row 3 with 10 rows ends at row 12.
                Dim lastRow As Integer = CInt(used.Rows.Count) + CInt(used.Row) - 1
                ' The scan is capped at 5000 rows, so keys below that row are not found.
                If lastRow > 5000 Then lastRow = 5000
                For r As Integer = 1 To lastRow
                    ' Compares the displayed text, trimmed and ignoring case, so numeric or
                    ' formatted cells match as they look on screen.
                    Dim o As Object = ws.Cells(r, 2).Text
                    If o Is Nothing Then Continue For
                    If String.Equals(CStr(o).Trim(), kyHieu, StringComparison.OrdinalIgnoreCase) Then Return r
                Next
            Catch
            End Try
            Return 0
        End Function
#End Region

    End Module
End Namespace
