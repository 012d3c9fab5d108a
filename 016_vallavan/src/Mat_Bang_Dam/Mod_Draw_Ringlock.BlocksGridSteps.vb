' Loads Ringlock block definitions from an external drawing into the active drawing, splits a
' target length into standard bar steps, and places one bar per step. The expected order is: call
' EnsureRinglockBlocks first so the bar blocks exist, use GetBlockInsRatio to find where each bar
' block's base point sits along its length, then call InsertRingBarBlock once for each length from
' GetGridStepsRinglock. InsertRingBarBlock works inside a transaction and block table record
' supplied by the caller, and falls back to a plain line when a block is absent.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports cadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock

    ' =====================================================
    ' HELPER: ĐẢM BẢO BLOCK RINGLOCK TỒN TẠI
    ' =====================================================
    Private Sub EnsureRinglockBlocks()
        ' Đảm bảo blocks XSC/SDL đã được load trước
        ScaffoldHelper.EnsureCrossSectionPurlinBlocks()

        ' With no configured path, or a path whose file does not exist, the method returns
        ' silently and leaves the drawing unchanged.
        Dim mainDwg As String = ScaffoldHelper.RinglockDwgPath
        If String.IsNullOrEmpty(mainDwg) OrElse Not System.IO.File.Exists(mainDwg) Then Return

        Dim doc As Document = cadapp.DocumentManager.MdiActiveDocument
        mdl_Chung.SetupDrawingScale()
        Dim db As Database = doc.Database
        Dim allBlockNames() As String = {
            "ChongRingMB", "RingGN1200MB", "RingGN900MB", "RingGN600MB",
            "RingGC1200MB", "RingGC900MB", "RingGC600MB",
            "CsKichU", "CSchankichMC", "CsTangKich"}
        ' A single absent name is enough to trigger a re-import of the whole source drawing, so
        ' the loop stops at the first miss.
        Dim missing As Boolean = False

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            For Each bName In allBlockNames
                If Not bt.Has(bName) Then
                    missing = True
                    Exit For
                End If
            Next
            ' This transaction only reads the block table, and nothing in it is changed.
            tr.Commit()
        End Using

        If missing Then
            ' Any exception during the import is swallowed, so callers get no signal and must
            ' still handle a block that is absent.
            Try
                ' Inserting the source database as a block brings its block definitions into this
                ' drawing along with a wrapper block named "__RING_TMP__".
                Using tmpDb As New Database(False, True)
                    tmpDb.ReadDwgFile(mainDwg, System.IO.FileShare.Read, True, "")
                    db.Insert("__RING_TMP__", tmpDb, False)
                End Using
                ' The wrapper definition is erased straight afterwards, so only the definitions it
                ' brought in stay in the drawing.
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    If bt.Has("__RING_TMP__") Then
                        Dim tmpBtr As BlockTableRecord = tr.GetObject(bt("__RING_TMP__"), OpenMode.ForWrite)
                        tmpBtr.Erase()
                    End If
                    tr.Commit()
                End Using
            Catch
            End Try
        End If
    End Sub

    ' =====================================================
    ' HELPER: GridStep Ringlock — Parse giống Coupler
    ' =====================================================
    Private Function GetGridStepsRinglock(ByVal optVal As String, ByVal targetLen As Double) As List(Of Double)
        ' optVal must not be Nothing, because Replace is called on it directly. Every separator is
        ' normalised to "-", so "1200x900x600" and "1200;900;600" reach the same Case.
        Dim stepList As New List(Of Double)
        Dim s As String = optVal.Replace(";", "-").Replace(",", "-").Replace("+", "-").Replace(" ", "-").Replace("x", "-").Replace("X", "-")

        Select Case s
            Case "1200-900-600"
                ' Math.Round uses banker's rounding by default, so 450/300 = 1.5 rounds to 2,
                ' giving 600. A remainder of 300 cannot be built from these bars, so one 1200 is
                ' traded for 900+600. Example: 3850 rounds to 3900, which gives q=3 and rem=300,
                ' then q=2 and rem=1500, producing 1200,1200,900,600.
                Dim tgtCal = Math.Round(targetLen / 300) * 300
                If tgtCal < 600 Then tgtCal = 600
                Dim q As Integer = Math.Floor(tgtCal / 1200)
                Dim [rem] As Integer = CInt(tgtCal - q * 1200)
                If [rem] = 300 AndAlso q >= 1 Then
                    q -= 1 : [rem] = 1500
                End If
                Dim rc As Integer = 0
                Dim r9 As Integer = 0
                If [rem] = 600 Then r9 = 1
                If [rem] = 900 Then rc = 1
                If [rem] = 1500 Then rc = 1 : r9 = 1
                For i As Integer = 1 To q : stepList.Add(1200) : Next
                For i As Integer = 1 To rc : stepList.Add(900) : Next
                For i As Integer = 1 To r9 : stepList.Add(600) : Next


            Case "1200-900"
                ' This is a brute-force search over q bars of 1200 and r9 bars of 900 for the
                ' total nearest targetLen. The strict < keeps the first best match, so ties go to
                ' the fewer 1200 bars. Example: 3000 gives q=1 and r9=2, an exact match.
                Dim bestUnits As Integer = 0, bestRem As Integer = 0
                Dim bestDiff As Double = Double.MaxValue
                For q As Integer = 0 To CInt(Math.Floor(targetLen / 1200)) + 1
                    For r9 = 0 To 3 ' Chỉ cho phép nhiều nhất 3 ô 900 liên tiếp
                        Dim u As Double = q * 1200 + r9 * 900
                        If u > 0 AndAlso Math.Abs(u - targetLen) < bestDiff Then
                            bestDiff = Math.Abs(u - targetLen)
                            bestUnits = q : bestRem = r9
                        End If
                    Next
                Next
                For i As Integer = 1 To bestUnits : stepList.Add(1200) : Next
                For i As Integer = 1 To bestRem : stepList.Add(900) : Next


            Case "1200-600"
                ' The length is rounded to a multiple of 600, so the remainder after the 1200 bars
                ' is only ever 0 or 600. Example: 3100 rounds to 3000, producing 1200,1200,600.
                Dim tgtCal = Math.Round(targetLen / 600) * 600
                If tgtCal < 600 Then tgtCal = 600
                Dim q As Integer = Math.Floor(tgtCal / 1200)
                Dim [rem] As Integer = If(tgtCal - q * 1200 > 300, 1, 0)
                For i As Integer = 1 To q : stepList.Add(1200) : Next
                For i As Integer = 1 To [rem] : stepList.Add(600) : Next


            Case "900-600"
                ' A remainder of 300 is turned into 1200 by giving back one 900, which then yields
                ' two 600 bars. Example: 2100 gives q=2 and rem=300, then q=1 and rem=1200,
                ' producing 900,600,600.
                Dim tgtCal = Math.Round(targetLen / 300) * 300
                If tgtCal < 600 Then tgtCal = 600
                Dim q As Integer = Math.Floor(tgtCal / 900)
                Dim [rem] As Integer = CInt(tgtCal - q * 900)
                If [rem] = 300 AndAlso q >= 1 Then
                    q -= 1 : [rem] = 1200
                End If
                Dim q6 As Integer = Math.Floor([rem] / 600)
                For i As Integer = 1 To q : stepList.Add(900) : Next
                For i As Integer = 1 To q6 : stepList.Add(600) : Next


            Case Else
                ' Only the second parsed entry is used, as a fixed step size. CInt rounds
                ' target/size to the nearest whole number, with a floor of one bar.
                Dim sizesOpt = ZoneData.ParseArray(s)
                If sizesOpt.Count >= 2 Then
                    Dim sz = sizesOpt(1)
                    If sz > 0 Then
                        Dim cnt As Integer = CInt(targetLen / sz)
                        If cnt < 1 Then cnt = 1
                        For j = 1 To cnt : stepList.Add(sz) : Next
                    End If
                End If
        End Select

        ' If no case produced any steps, such as an unparseable option or a non-positive size, the
        ' result falls back to a single 1200 step.
        If stepList.Count = 0 Then stepList.Add(1200)
        Return stepList
    End Function

    ' =====================================================
    ' HELPER: TÍNH INSERTION RATIO RINGLOCK
    ' =====================================================
    Private Function GetBlockInsRatio(ByVal db As Database, ByVal blkName As String) As Double
        ' The result is 0 when the block is not in the table.
        Dim res As Double = 0.0
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If bt.Has(blkName) Then
                Dim btr As BlockTableRecord = tr.GetObject(bt(blkName), OpenMode.ForRead)
                Dim minPt As New Point3d(Double.MaxValue, Double.MaxValue, 0)
                Dim maxPt As New Point3d(Double.MinValue, Double.MinValue, 0)

                ' The 2D extents of the definition are collected from every entity that reports
                ' bounds.
                For Each id As ObjectId In btr
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                    If ent.Bounds.HasValue Then
                        If ent.Bounds.Value.MinPoint.X < minPt.X Then minPt = New Point3d(ent.Bounds.Value.MinPoint.X, minPt.Y, 0)
                        If ent.Bounds.Value.MinPoint.Y < minPt.Y Then minPt = New Point3d(minPt.X, ent.Bounds.Value.MinPoint.Y, 0)
                        If ent.Bounds.Value.MaxPoint.X > maxPt.X Then maxPt = New Point3d(ent.Bounds.Value.MaxPoint.X, maxPt.Y, 0)
                        If ent.Bounds.Value.MaxPoint.Y > maxPt.Y Then maxPt = New Point3d(maxPt.X, ent.Bounds.Value.MaxPoint.Y, 0)
                    End If
                Next

                Dim w As Double = maxPt.X - minPt.X
                Dim h As Double = maxPt.Y - minPt.Y
                ' The longer axis is taken as the bar direction, and a square extent counts as
                ' horizontal. The ratio is the fraction of that length lying on the negative side
                ' of the base point. Example: X from -600 to 600 gives 600/1200 = 0.5.
                Dim isVer As Boolean = (h > w)
                If isVer Then
                    res = If(h = 0, 0.0, -minPt.Y / h)
                Else
                    res = If(w = 0, 0.0, -minPt.X / w)
                End If

                ' Values within 0.15 of 0, 0.5 or 1 are snapped to that value. The targets are 0.5
                ' apart, so at most one snap can apply.
                If Math.Abs(res) < 0.15 Then res = 0.0
                If Math.Abs(res - 0.5) < 0.15 Then res = 0.5
                If Math.Abs(res - 1.0) < 0.15 Then res = 1.0

            End If
            tr.Commit()
        End Using
        Return res
    End Function
    ' =====================================================
    ' HELPER: THAY TH? V?T PH?M RING LOCK B?NG BLOCK TH?T
    ' =====================================================
    Private Sub InsertRingBarBlock(ByVal db As Database,
                                   ByVal btr As BlockTableRecord,
                                   ByVal tr As Transaction,
                                   ByVal stepLen As Double,
                                   ByVal ptX As Double,
                                   ByVal ptY As Double,
                                   ByVal rotRad As Double,
                                   ByVal blk1200 As String,
                                   ByVal blk900 As String,
                                   ByVal blk600 As String,
                                   ByVal r1200 As Double,
                                   ByVal r900 As Double,
                                   ByVal r600 As Double,
                                   Optional ByVal xdRegApp As String = Nothing,
                                   Optional ByVal xdStr As String = Nothing)
        ' Only exact lengths of 1200, 900 and 600 select a block, a ratio and a layer. Any other
        ' length keeps blkName as Nothing and the layer "VRS_GRID", so it is drawn as a line.
        Dim blkName As String = Nothing
        Dim insRatio As Double = 0.0
        Dim layName As String = "VRS_GRID"

        If stepLen = 1200 Then blkName = blk1200 : insRatio = r1200 : layName = ScaffoldHelper.EnsureLayer("VK_GIAO_1200", 1)
        If stepLen = 900 Then blkName = blk900 : insRatio = r900 : layName = ScaffoldHelper.EnsureLayer("VK_GIAO_900", 3)
        If stepLen = 600 Then blkName = blk600 : insRatio = r600 : layName = ScaffoldHelper.EnsureLayer("VK_GIAO_600", 4)

        ' The caller must supply an open transaction and btr opened for write, because entities
        ' are appended to btr here.
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

        If blkName IsNot Nothing AndAlso bt.Has(blkName) Then
            ' The insertion point is shifted along the bar direction by stepLen times the ratio,
            ' so the drawn bar starts at (ptX, ptY) wherever the block's base point lies. Example:
            ' a step of 1200 with ratio 0.5 and rotation 0 inserts at ptX+600.
            Dim shiftX As Double = stepLen * insRatio * Math.Cos(rotRad)
            Dim shiftY As Double = stepLen * insRatio * Math.Sin(rotRad)
            Dim ptIns As New Point3d(ptX + shiftX, ptY + shiftY, 0)

            Dim br As New BlockReference(ptIns, bt(blkName))
            br.Rotation = rotRad
            br.Layer = layName
            btr.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            ' XData is attached only when both the application name and the payload are non-empty.
            If Not String.IsNullOrEmpty(xdRegApp) AndAlso Not String.IsNullOrEmpty(xdStr) Then ZoneData.AttachParamXData(br, tr, db, xdRegApp, xdStr)
        Else
            ' The fallback line covers the same span as the block would, starting at (ptX, ptY)
            ' and running stepLen along rotRad.
            Dim ln As New Line()
            ln.StartPoint = New Point3d(ptX, ptY, 0)
            ln.EndPoint = New Point3d(ptX + stepLen * Math.Cos(rotRad), ptY + stepLen * Math.Sin(rotRad), 0)
            ln.Layer = layName
            btr.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            If Not String.IsNullOrEmpty(xdRegApp) AndAlso Not String.IsNullOrEmpty(xdStr) Then ZoneData.AttachParamXData(ln, tr, db, xdRegApp, xdStr)
        End If
    End Sub

End Module
End Namespace
