' Shared drawing state and AutoCAD helpers: prompting the user for 2, 3 or 4 points, measuring a
' rounded distance between two picked points, laying out evenly spaced bars along a segment, and
' adding rotated dimensions to model space. The point prompts stop at the first cancelled pick.
' Every dimension helper follows the same sequence: lock the document through Curs.Document, start
' a transaction, open model space for write, build a RotatedDimension, give it the style named by
' SYS_DIMSTYLE_SXC plus a scale and the LA_DIM layer, append it and commit. The helpers differ
' only in how they offset the input coordinates and choose the rotation. Each one catches every
' exception and shows a message box; a failure before Commit leaves the drawing unchanged.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Partial Module mdl_ve
    ''' <summary>
    ''' Public and mutable, so any part of this partial module or any caller can read or change it.
    ''' </summary>
    Public Thong_Ke_Num As Decimal
    Public XData_mongdon As String = "MONG_DON"
    Public XData_MONGCOC As String = "MONG_COC"
    Public XData_TL_MONGBANG As String = "MONG_BANG_TL"
    ''' <summary>
    ''' The bounds 0 To 1000 give 1001 slots, so valid indexes are 0 through 1000.
    ''' </summary>
    Public Thong_Ke_List(0 To 1000) As THONG_KE_INFO
    ''' <summary>
    ''' Shared point that starts at the world origin; callers may overwrite it between commands.
    ''' </summary>
    Public pt As Autodesk.AutoCAD.Geometry.Point3d = Autodesk.AutoCAD.Geometry.Point3d.Origin
    Public CoChai_Cot As Boolean = True

    ''' <summary>
    ''' Application names are kept as plain public strings. Code that reads or writes them must use
    ''' exactly the same spelling.
    ''' </summary>
    Public XData_App01 As String = "mongdon01"
    Public XData_App02 As String = "mongdon02"
    Public XData_App1 As String = "mongdon1"
    Public XData_App2 As String = "mongdon2"
    Public XData_App3 As String = "mongdon3"
    Public XData_App4 As String = "mongdon4"
    Public XData_App5 As String = "mongdon5"
    Public XData_App6 As String = "mongdon6"
    Public XData_App7 As String = "mongdon7"
    Public XData_App8 As String = "mongdon8"
    Public XData_App9 As String = "mongdon9"
    Public XData_App10 As String = "mongdon10"
    Public XData_App11 As String = "mongdon11"
    Public XData_App12 As String = "mongdon12"
    Public XData_App13 As String = "mongdon13"
    Public XData_App14 As String = "mongdon14"
    Public XData_App15 As String = "mongdon15"
    Public XData_App16 As String = "mongdon16"
    Public XData_App17 As String = "mongdon17"
    Public XData_App18 As String = "mongdon18"
    Public XData_App19 As String = "mongdon19"
    Public XData_App20 As String = "mongdon20"
    Public XData_MAT_BANG_KET_CAU As String = "MAT_BANG_KET_CAU"
    ''' <summary>
    ''' Returns the four picked points in pick order, or Nothing as soon as one prompt is not OK, so
    ''' callers must check for Nothing before indexing.
    ''' </summary>
    Public Function Get4Points() As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim points As New List(Of Autodesk.AutoCAD.Geometry.Point3d)()

        ' Each pass waits for one pick, so the list grows in the same order the user clicks.
        For i As Integer = 1 To 4
            ' Tạo tùy chọn cho việc lấy điểm thứ i
            Dim ppr As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(String.Format("Chọn điểm thứ {0}: ", i))
            Dim point As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(ppr)

            ' Escape or any other non-OK status ends the prompting at once; points picked earlier
            ' are discarded.
            If point.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                points.Add(point.Value)
            Else
                ed.WriteMessage(String.Format("Hủy lấy điểm tại điểm thứ {0}.", i))
                ' Exit Function without a Return yields the default value of the return type,
                ' which is Nothing here, not the partial list.
                Exit Function
            End If
        Next

        Return points
    End Function
    ''' <summary>
    ''' Works like Get4Points but asks for three points: it returns three points, or Nothing on the
    ''' first cancelled pick.
    ''' </summary>
    Public Function Get3Points() As List(Of Autodesk.AutoCAD.Geometry.Point3d)


        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim points As New List(Of Autodesk.AutoCAD.Geometry.Point3d)()

        For i As Integer = 1 To 3
            ' Tạo tùy chọn cho việc lấy điểm thứ i
            Dim ppr As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(String.Format("Chọn điểm thứ {0}: ", i))
            Dim point As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(ppr)

            ' A non-OK status means the user did not supply this point, so the loop cannot
            ' continue.
            If point.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                points.Add(point.Value)
            Else
                ed.WriteMessage(String.Format("Hủy lấy điểm tại điểm thứ {0}.", i))
                ' The caller receives Nothing, never a list with fewer than three points.
                Exit Function
            End If
        Next

        Return points
    End Function

    ''' <summary>
    ''' Works like Get4Points with two picks: it returns two points in pick order, or Nothing if
    ''' either prompt is cancelled.
    ''' </summary>
    Public Function Get2Points() As List(Of Autodesk.AutoCAD.Geometry.Point3d)


        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim points As New List(Of Autodesk.AutoCAD.Geometry.Point3d)()

        For i As Integer = 1 To 2
            ' Tạo tùy chọn cho việc lấy điểm thứ i
            Dim ppr As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(String.Format("Chọn điểm thứ {0}: ", i))
            Dim point As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(ppr)

            If point.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                points.Add(point.Value)
            Else
                ed.WriteMessage(String.Format("Hủy lấy điểm tại điểm thứ {0}.", i))
                ' Leaving here makes the result Nothing, so a caller that expects exactly two
                ' points must test for it first.
                Exit Function
            End If
        Next

        Return points
    End Function

    Function Get2Points_DaiXY() As Double
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' Yêu cầu người dùng chọn điểm thứ nhất
        Dim ppr1 As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("" & vbLf & "Chọn điểm thứ nhất:")
        Dim pr1 As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(ppr1)

        ' Stops before the second prompt when the first pick is cancelled.
        If pr1.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ed.WriteMessage(vbLf & "Bạn chưa chọn điểm đầu tiên.")
            Return 0
        End If

        Dim P1 As Autodesk.AutoCAD.Geometry.Point3d = pr1.Value
        ' Echoes the picked coordinates to the command line so the user can check the first point.
        ed.WriteMessage(vbLf & "P1 = " & P1.ToString())

        ' Yêu cầu người dùng chọn điểm thứ hai
        Dim ppr2 As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("" & vbLf & "Chọn điểm thứ hai:")
        ' With the base point set to P1, the editor draws a rubber-band line from P1 while the
        ' second point is chosen.
        ppr2.BasePoint = P1
        ppr2.UseBasePoint = True
        Dim pr2 As Autodesk.AutoCAD.EditorInput.PromptPointResult = ed.GetPoint(ppr2)

        ' The second cancel also returns 0, for the same reason as the first.
        If pr2.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ed.WriteMessage(vbLf & "Bạn chưa chọn điểm thứ hai.")
            Return 0
        End If

        Dim P2 As Autodesk.AutoCAD.Geometry.Point3d = pr2.Value
        ed.WriteMessage(vbLf & "P2 = " & P2.ToString())

        ' Tính khoảng cách giữa hai điểm
        Dim distance As Double = P1.DistanceTo(P2)
        ' Math.Round with no mode uses banker's rounding: 1234.5 becomes 1234 and 1235.5 becomes
        ' 1236.
        Return Math.Round(distance, 0)
    End Function

    ''' <summary>
    ''' Places one bar per division of P1→P2. The spacing is the largest even step that does not
    ''' exceed A. Each bar goes from the point that GetPerpendicularPoint gives at that distance to
    ''' the matching point on P3→P4. The parameter order is P1, P2, P4, P3, so callers must pass P4
    ''' before P3. A must be positive and P1 must differ from P2, because both values are used as
    ''' divisors.
    ''' </summary>
    Public Sub RaiThepDai4P(ByVal x0 As Double, ByVal y0 As Double, P1 As Autodesk.AutoCAD.Geometry.Point3d, P2 As Autodesk.AutoCAD.Geometry.Point3d, P4 As Autodesk.AutoCAD.Geometry.Point3d, P3 As Autodesk.AutoCAD.Geometry.Point3d, A As Double, SH As String, TenCK As String, SLCK As Double, DK As Double, Bd As Double, BV As Double, DaiCuoi As Double)
        Dim chieuDai As Double = (P2 - P1).Length
        ' Rounding up keeps the actual step no larger than A. For example, a length of 1000 and A
        ' of 150 give 6.67, which rounds up to 7 divisions.
        Dim soKhoang As Integer = CInt(Math.Ceiling(chieuDai / A))
        ' The even step for that example is 1000 / 7 ≈ 142.86, so the last division ends exactly
        ' at P2.
        Dim buoc As Double = chieuDai / soKhoang
        ' DaiCuoi sets the first index: 0 includes a bar at P1 (kc = 0), and 1 starts one step in.
        ' The loop always reaches k = soKhoang, where kc equals chieuDai and the bar sits at P2.
        For k As Integer = CInt(DaiCuoi) To soKhoang
            Dim kc As Double = buoc * k
            Dim diemVuong As Autodesk.AutoCAD.Geometry.Point3d = GetPerpendicularPoint(P1, P2, kc)
            ' The edge point moves the same fraction of P3 to P4 as kc is of P1 to P2, so the
            ' last point lands exactly on P4.
            Dim diemCanh As Autodesk.AutoCAD.Geometry.Point3d = P3 + (P4 - P3) * (kc / chieuDai)
            ' The bar length argument is the width less two covers. For example, Bd 300 and BV 25
            ' give 250. The final 1 and the layer-like string are passed through unchanged for
            ' every bar.
            mdl_thep_thay_doi_chieu_dai.AddTH14Dai_A(x0, y0, diemCanh.X, diemCanh.Y, diemVuong.X, diemVuong.Y, Bd - 2 * BV, A, TenCK, SLCK, SH, DK, 1, "MIVELIA.MBD.TCT.MC")
        Next
    End Sub

    ''' <summary>
    ''' Adds a rotated dimension. All points are given relative to (X0, Y0), and Goc is the rotation
    ''' in degrees. TyLe selects the style scale when it is positive; otherwise sys_TyLe() supplies
    ''' the scale.
    ''' </summary>
    Public Sub AddDimSXC(ByVal x1 As Double, ByVal y1 As Double, x2 As Double, y2 As Double, kcX As Double, kcY As Double, Goc As Double, ByVal X0 As Double, ByVal Y0 As Double, Optional ByVal TyLe As Double = 0)
        Try
            Dim kc As Double
            ' Only exactly 90 is treated as vertical; any other angle, such as 45, uses the X
            ' difference for the size check.
            If Goc = 90 Then
                kc = Math.Abs(y2 - y1)
            Else
                kc = Math.Abs(x2 - x1)
            End If

            ' Spans shorter than 1 drawing unit along the checked axis are skipped, so no
            ' dimension is created for a zero-length span.
            If kc < 1 Then Exit Sub

            ' The default TyLe of 0, or any negative value, falls back to the drawing-wide scale.
            Dim gtambientyle As Double = If(TyLe > 0, TyLe, sys_TyLe())
            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                ' The variable named lock is the transaction; the document lock is held by the
                ' enclosing Using block.
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Model space is opened for write because the new dimension is appended to it.
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1 + X0, y1 + Y0, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2 + X0, y2 + Y0, 0)
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(kcX + X0, kcY + Y0, 0)
                    ' Degrees are converted to radians: Goc 90 gives π/2, which measures along Y.
                    rotDim.Rotation = Math.PI / 180 * Goc
                    ' The style name is the value of SYS_DIMSTYLE_SXC followed by the scale
                    ' converted to text, so a scale of 50 looks up the name ending in "50". If no
                    ' such style exists, the lookup throws and the catch below runs before
                    ' anything is appended.
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & gtambientyle)
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    ' The new object must be registered with the transaction so that Commit writes
                    ' it to the database.
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' This message is shown for any exception inside the Try block, not only for a missing
            ' style.
            MsgBox("Chưa có DimStyle", MsgBoxStyle.Exclamation, "Err Dim")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a vertical dimension (rotation 90°). KC_CHAN is text that is converted to a number when
    ''' added to the coordinates, which shifts the whole dimension along X. Text that cannot be
    ''' converted raises an exception, which the catch reports.
    ''' </summary>
    Public Sub AddDimSXC_Y(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, KC_CHAN As String, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    ' Both extension points receive the same X shift of X0 plus KC_CHAN, so the
                    ' measured vertical span is y2 − y1.
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1 + X0 + KC_CHAN, y1 + Y0, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2 + X0 + KC_CHAN, y2 + Y0, 0)
                    ' The dimension line is placed kcX units to the right of the first point, at
                    ' that point's Y.
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(kcX + X0 + x1 + KC_CHAN, 0 + Y0 + y1, 0)
                    rotDim.Rotation = 90 * (Math.PI / 180)
                    rotDim.DimensionStyle = db.Dimstyle
                    ' The scaled style from the table is the one the dimension keeps.
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & sys_TyLe())
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub


    ''' <summary>
    ''' Mirror of AddDimSXC_Y for horizontal dimensions: KC_CHAN shifts the points along Y, and
    ''' rotation 0 measures x2 − x1.
    ''' </summary>
    Public Sub AddDimSXC_X(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcY As Integer, KC_CHAN As String, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1 + X0, y1 + Y0 + KC_CHAN, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2 + X0, y2 + Y0 + KC_CHAN, 0)
                    ' The dimension line is placed kcY units above the first point, at that
                    ' point's X.
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(0 + X0 + x1, kcY + Y0 + y1 + KC_CHAN, 0)
                    rotDim.Rotation = 0
                    rotDim.DimensionStyle = db.Dimstyle
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & sys_TyLe())
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub


    ''' <summary>
    ''' Same dimension build as AddDimSXC, but the coordinates are absolute, with no base offset and
    ''' no minimum-length check. Integer parameters mean that Double arguments are rounded on entry.
    ''' </summary>
    Public Sub AddDimSXCB_D(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, Goc As Integer)

        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1, y1, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2, y2, 0)
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(kcX, kcY, 0)
                    ' Goc is in degrees; 0 dimensions along X and 90 along Y.
                    rotDim.Rotation = Math.PI / 180 * Goc
                    rotDim.DimensionStyle = db.Dimstyle
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & sys_TyLe())
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Like AddDimSXC, but it replaces the measured value with the given text. It has no return
    ''' type and no Return statement, so its result is always Nothing.
    ''' </summary>
    Function AddDimSXC_TEXT(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, Goc As Integer, text As String, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1 + X0, y1 + Y0, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2 + X0, y2 + Y0, 0)
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(kcX + X0, kcY + Y0, 0)
                    rotDim.Rotation = Math.PI / 180 * Goc
                    ' Setting DimensionText overrides the displayed measurement; the geometry
                    ' still spans the two extension points.
                    rotDim.DimensionText = text
                    rotDim.DimensionStyle = db.Dimstyle
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & sys_TyLe())
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using

        Catch ex As Exception
            ' The message points the user to the SSETUP command to set up defaults, but it appears
            ' for any failure in the block.
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", MsgBoxStyle.Exclamation, "Err Dim")
        End Try

    End Function

    ''' <summary>
    ''' Same as AddDimSXC_TEXT, but the base offset x0 and y0 comes before the text in the argument
    ''' list, so positional callers must use this order.
    ''' </summary>
    Sub AddDim_edit_text(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, Goc As Integer, x0 As Integer, y0 As Integer, text As String)
        Try

            Using Curs.Document.LockDocument()
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using lock As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                    Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = lock.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lock.GetObject(bt.Item(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim DSTABLE As Autodesk.AutoCAD.DatabaseServices.DimStyleTable = lock.GetObject(db.DimStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    Dim rotDim As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                    rotDim.SetDatabaseDefaults()
                    rotDim.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1 + x0, y1 + y0, 0)
                    rotDim.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2 + x0, y2 + y0, 0)
                    rotDim.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(kcX + x0, kcY + y0, 0)
                    rotDim.Rotation = Math.PI / 180 * Goc
                    ' The given text is shown instead of the measured distance.
                    rotDim.DimensionText = text
                    rotDim.DimensionStyle = db.Dimstyle
                    rotDim.DimensionStyle = DSTABLE.Item(SYS_DIMSTYLE_SXC & sys_TyLe())
                    rotDim.Layer = LA_DIM()
                    btr.AppendEntity(rotDim)
                    lock.AddNewlyCreatedDBObject(rotDim, True)

                    lock.Commit()
                End Using
            End Using


        Catch ex As Exception
            ' Any failure, including a missing style for the current scale, ends here without
            ' committing, so no dimension is added.
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

End Module
