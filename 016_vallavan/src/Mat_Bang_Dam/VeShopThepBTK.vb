' Reads a selected steel schedule in the active drawing and redraws its bars as shop drawings at a
' point the user picks. VeShopThepTuBTK reads the selection in one transaction: TH.* block
' references become SteelInfor records via DocThepTuBlock, and B.BangDauCK blocks become member
' headers via DocAttributeTag. NhomTheoCAuKien assigns each bar to the header nearest in X. A
' second transaction, under a document lock, draws each group as a column through
' VeNhomShopThepBTK, with dimensions from VeDimShopThepBTK and ThemAlignedDim. The scale tyLe sets
' text height and picks the DIMS dimension style, and failures on single entities are swallowed so
' the rest still draw.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Shop_Thep_Dam
Imports vallavan.Tao_Thep

Namespace Mat_Bang_Dam
Module VeShopThepBTK

    ''' <summary>
    ''' Block names kept as they are; any other TH.* name is redrawn as TH.2 by DocThepTuBlock.
    ''' </summary>
    Private ReadOnly _supportedTH() As String =
        {"TH.2", "TH.3", "TH.6", "TH.9", "TH.14"}

    ' ─────────────────────────────────────────────────────────────────
    '  CLASSES NOI BO
    ' ─────────────────────────────────────────────────────────────────
    Private Class ThepPosInfo
        ''' <summary>
        ''' Parsed bar paired with its block's insertion point; X drives grouping and Y drives the
        ''' top-to-bottom order.
        ''' </summary>
        Public Property Si As Tao_Thep.SteelInfor
        Public Property Pos As Point3d
    End Class

    ''' <summary>
    ''' Only the X of a header's position is used, to find the nearest header for each bar.
    ''' </summary>
    Private Class CKHeader
        Public Property TenCK As String
        Public Property Pos As Point3d
    End Class

    ''' <summary>
    ''' One member's bars, already ordered top to bottom, ready to draw as one column.
    ''' </summary>
    Friend Class CKGroup
        Public Property TenCK As String
        Public Property Steels As New List(Of Tao_Thep.SteelInfor)
    End Class

    ' ─────────────────────────────────────────────────────────────────
    '  ENTRY POINT: VE SHOP THEP TU BTK
    ' ─────────────────────────────────────────────────────────────────
    Friend Sub VeShopThepTuBTK(tyLe As Double)

        ' A zero or negative scale falls back to 50, giving a text height of 125.
        If tyLe <= 0 Then tyLe = 50.0

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return

        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' ── Buoc 1: Quet chon vung BTK ────────────────────────────────
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = vbCrLf & "Quét chọn toàn bộ bảng thống kê thép:"
        Dim psr As PromptSelectionResult = ed.GetSelection(pso)
        If psr.Status <> PromptStatus.OK Then Return

        ' ── Buoc 2: Doc du lieu tu cac block trong vung chon ─────────
        Dim allSteels As New List(Of ThepPosInfo)
        Dim ckHeaders As New List(Of CKHeader)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Entities that are not block references are skipped, and an exception on one entity
            ' only drops that entity.
            For Each id As ObjectId In psr.Value.GetObjectIds()
                Try
                    Dim br As BlockReference =
                        TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    If br Is Nothing Then Continue For
                    Dim blkName As String = br.RealName()
                    ' Prefix match ignores case, so "th.5" is read too; DocThepTuBlock then
                    ' decides the shape type.
                    If blkName.StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) Then
                        Dim si As Tao_Thep.SteelInfor = DocThepTuBlock(br, tr)
                        If si IsNot Nothing Then allSteels.Add(New ThepPosInfo With {.Si = si, .Pos = br.Position})
                    ElseIf blkName.Equals("B.BangDauCK", StringComparison.InvariantCultureIgnoreCase) Then
                        ' A blank TENCK becomes "?", so all unnamed headers fall into the same
                        ' group because groups are keyed by name.
                        Dim tenCK As String = DocAttributeTag(br, tr, "TENCK")
                        ckHeaders.Add(New CKHeader With {
                            .TenCK = If(String.IsNullOrWhiteSpace(tenCK), "?", tenCK),
                            .Pos = br.Position})
                    End If
                Catch : End Try
            Next
            tr.Commit()
        End Using

        ' Headers alone draw nothing; at least one bar is needed.
        If allSteels.Count = 0 Then
            ed.WriteMessage(vbCrLf & "Không tìm thấy block TH.x nào trong vùng chọn.")
            Return
        End If

        ' ── Buoc 3: Nhom theo cau kien ────────────────────────────────
        Dim groups As List(Of CKGroup) = NhomTheoCAuKien(allSteels, ckHeaders)

        ' ── Buoc 4: Chon diem dat shop thep ──────────────────────────
        Dim ppr As PromptPointResult =
            ed.GetPoint(New PromptPointOptions(vbCrLf & "Chọn điểm đặt shop thép:"))
        If ppr.Status <> PromptStatus.OK Then Return
        Dim pt0 As Point3d = ppr.Value

        ' Base text height in drawing units; tyLe 50 gives 2.5 × 50 = 125.
        Dim caoChu As Double = 2.5 * tyLe
        ' Running horizontal shift between member columns, despite the Y in its name.
        Dim offsetY As Double = 0

        Using dl As DocumentLock = doc.LockDocument()
            ' Called while the lock is held, before the write transaction starts.
            Khoi_Tao_sxcad()

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr As BlockTableRecord =
                    TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' Commits the empty transaction before leaving, so nothing is drawn if the current
                ' space cannot be opened.
                If btr Is Nothing Then tr.Commit() : Return

                ' Khoi tao dim style DIMS<tyle>
                Khoi_Tao_Dim_Style_Form_TaoThep(tyLe)

                ' Lay DimStyleId DIMS<tyle>
                Dim dstId As ObjectId = ObjectId.Null
                Dim dst As DimStyleTable = TryCast(
                    tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                ' CInt rounds the scale, so 37.5 looks up "DIMS38" and 50 looks up "DIMS50".
                Dim dimsName As String = "DIMS" & CInt(tyLe).ToString()
                ' If the style is missing, dstId stays Null and VeNhomShopThepBTK draws no
                ' dimensions.
                If dst IsNot Nothing AndAlso dst.Has(dimsName) Then dstId = dst(dimsName)

                ' Ve tung nhom cau kien theo cot
                For Each ckGroup As CKGroup In groups
                    If ckGroup.Steels.Count = 0 Then Continue For
                    ' Each column starts at the picked Y, moved right by the widths of the earlier
                    ' columns.
                    Dim colPt As New Point3d(pt0.X + offsetY, pt0.Y, 0)
                    Dim colW As Double = VeNhomShopThepBTK(
                        ckGroup.Steels, ckGroup.TenCK, colPt, caoChu, dstId, tr, btr)
                    ' The next column moves right by the widest shape plus ten text heights; width
                    ' 3000 and caoChu 125 add 4250.
                    offsetY += colW + caoChu * 10
                Next

                tr.Commit()
            End Using
        End Using
    End Sub

    ' ─────────────────────────────────────────────────────────────────
    '  DOC DATA
    ' ─────────────────────────────────────────────────────────────────
    Private Function DocAttributeTag(br As BlockReference, tr As Transaction, tag As String) As String
        ' Returns the trimmed text of the first attribute whose tag matches, ignoring case, or ""
        ' when none matches.
        For Each attId As ObjectId In br.AttributeCollection
            Try
                Dim attRef As AttributeReference =
                    TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                If attRef Is Nothing Then Continue For
                If attRef.Tag.Equals(tag, StringComparison.InvariantCultureIgnoreCase) Then
                    Return attRef.TextString.Trim()
                End If
            Catch : End Try
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Builds a SteelInfor from a TH.* block: its name becomes the shape type and attributes fill
    ''' the fields.
    ''' </summary>
    Private Function DocThepTuBlock(br As BlockReference, tr As Transaction) As Tao_Thep.SteelInfor
        Dim ctw As New Tao_Thep.SteelInfor()
        ctw.Block = br.RealName()

        For Each attId As ObjectId In br.AttributeCollection
            Try
                Dim attRef As AttributeReference =
                    TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                If attRef Is Nothing Then Continue For
                Dim val As String = attRef.TextString.Trim()
                ' Tags are trimmed and upper-cased, so "sl1" fills SL1; both "BUOC" and "BƯỚC"
                ' fill Buoc.
                Select Case attRef.Tag.Trim().ToUpper()
                    Case "SH" : ctw.SH = val
                    Case "DK" : ctw.DK = val
                    Case "DAI" : ctw.DAI = val
                    Case "SL1" : ctw.SL1 = val
                    Case "SLA" : ctw.SLA = val
                    Case "L1" : ctw.L1 = val
                    Case "L2" : ctw.L2 = val
                    Case "L3" : ctw.L3 = val
                    Case "L4" : ctw.L4 = val
                    Case "L5" : ctw.L5 = val
                    Case "L6" : ctw.L6 = val
                    Case "L7" : ctw.L7 = val
                    Case "M" : ctw.M = val
                    Case "R" : ctw.R = val
                    Case "D" : ctw.D = val
                    Case "SV" : ctw.SV = val
                    Case "BUOC", "BƯỚC" : ctw.Buoc = val
                End Select
            Catch : End Try
        Next

        ' Unsupported names become TH.2; e.g. TH.5 with DAI "2400" and an empty L2 gets L2 "2400".
        If Array.FindIndex(_supportedTH, Function(s) s.Equals(ctw.Block, StringComparison.InvariantCultureIgnoreCase)) < 0 Then
            ctw.Block = "TH.2"
            If String.IsNullOrEmpty(ctw.L2) OrElse Maths.CDouble(ctw.L2, 0) <= 0 Then ctw.L2 = ctw.DAI
        End If

        ' A failing Convert is ignored and the record is still returned.
        Try : ctw.Convert() : Catch : End Try
        Return ctw
    End Function

    ' ─────────────────────────────────────────────────────────────────
    '  NHOM THEO CAU-KIEN
    ' ─────────────────────────────────────────────────────────────────
    Private Function NhomTheoCAuKien(thepList As List(Of ThepPosInfo),
                                      ckHeaders As List(Of CKHeader)) As List(Of CKGroup)

        ' Sorting by X makes the column order run left to right, following the headers.
        Dim ckHdrSorted As List(Of CKHeader) = ckHeaders.OrderBy(Function(h) h.Pos.X).ToList()

        ' With no headers, every bar goes into one group named "Thép", ordered from highest Y
        ' down.
        If ckHdrSorted.Count = 0 Then
            Dim singleGroup As New CKGroup() With {.TenCK = "Thép"}
            singleGroup.Steels.AddRange(
                thepList.OrderByDescending(Function(t) t.Pos.Y).Select(Function(t) t.Si))
            Return New List(Of CKGroup) From {singleGroup}
        End If

        Dim dict As New Dictionary(Of String, CKGroup)
        Dim tenCKOrder As New List(Of String)

        For Each hdr As CKHeader In ckHdrSorted
            ' Repeated header names share one group, placed where the leftmost of them falls in
            ' the order.
            If Not dict.ContainsKey(hdr.TenCK) Then
                dict(hdr.TenCK) = New CKGroup() With {.TenCK = hdr.TenCK}
                tenCKOrder.Add(hdr.TenCK)
            End If
        Next

        For Each tp As ThepPosInfo In thepList
            ' Nearest header by absolute X distance; with headers at X 0 and 1000, a bar at 600
            ' joins the second. On a tie the leftmost wins, because OrderBy is stable.
            Dim nearest As CKHeader = ckHdrSorted.
                OrderBy(Function(h) Math.Abs(h.Pos.X - tp.Pos.X)).First()
            dict(nearest.TenCK).Steels.Add(tp.Si)
        Next

        For Each kv In dict.Values
            ' Each bar's Y is found again by reference identity in thepList; a bar not found there
            ' sorts as Y 0.
            kv.Steels = kv.Steels.OrderByDescending(
                Function(s As Tao_Thep.SteelInfor) As Double
                    Dim tp As ThepPosInfo = thepList.FirstOrDefault(Function(t) t.Si Is s)
                    Return If(tp IsNot Nothing, tp.Pos.Y, 0.0)
                End Function).ToList()
        Next

        ' Groups that got no bars are dropped, and the rest keep the header order.
        Return tenCKOrder.
            Where(Function(k) dict(k).Steels.Count > 0).
            Select(Function(k) dict(k)).ToList()
    End Function

    ' ─────────────────────────────────────────────────────────────────
    '  VE NHOM: ten CK + shop thep tu tren xuong duoi theo truc Y
    ' ─────────────────────────────────────────────────────────────────
    Friend Function VeNhomShopThepBTK(steels As List(Of Tao_Thep.SteelInfor), tenCK As String,
                                       pt0 As Point3d, caoChu As Double,
                                       dst As ObjectId, tr As Transaction,
                                       btr As BlockTableRecord) As Double

        ' ── Ten cau kien ─────────────────────────────────────────────
        Dim nameDB As New DBText() With {
            .Height = caoChu * 1.5,
            .TextString = tenCK,
            .Position = New Point3d(pt0.X, pt0.Y + caoChu * 2, 0)}
        ' Style and layer errors are ignored, so the name is still added with default settings.
        Try : SetTextStyle(nameDB, "STEXT") : SetLayer(nameDB, LA_TEXT()) : Catch : End Try
        nameDB.ToDatabase(tr, btr)

        ' Shapes stack downward from pt0.Y; the member name sits two text heights above it.
        Dim curY As Double = pt0.Y
        Dim maxLenX As Double = 0

        For Each ctw As Tao_Thep.SteelInfor In steels
            Dim cv As Curve = Nothing
            Try : cv = ctw.DrawCurve() : Catch : End Try
            ' If a shape cannot be drawn, a straight line of length DAI stands in, or 100 when DAI
            ' is not positive.
            If cv Is Nothing Then
                Dim daiV As Double = Maths.CDouble(ctw.DAI, 0)
                If daiV <= 0 Then daiV = 100
                cv = New Line(New Point3d(0, 0, 0), New Point3d(daiV, 0, 0))
            End If

            ' A curve with no extents cannot be placed, so that bar is skipped.
            If Not cv.Bounds.HasValue Then Continue For
            Dim ext As Extents3d = cv.Bounds.Value
            ' The height is at least 1, so a flat bar still moves the stack down by two text
            ' heights.
            Dim shopH As Double = Math.Max(1.0, ext.MaxPoint.Y - ext.MinPoint.Y)
            Dim shopW As Double = ext.MaxPoint.X - ext.MinPoint.X

            ' With caoChu 125 and a shape 500 tall, the first shape's lower-left corner lands at
            ' pt0.Y − 750.
            curY -= (shopH + caoChu * 2)
            cv.TransformBy(Matrix3d.Displacement(
                New Vector3d(pt0.X - ext.MinPoint.X, curY - ext.MinPoint.Y, 0)))

            Try : SetLayer(cv, LA_TC()) : Catch : End Try
            cv.ToDatabase(tr, btr)

            ' The bar data is written onto the curve before ReadFrom reads it back to build the
            ' note below.
            Try : ctw.SaveTo(cv) : Catch : End Try

            ' Ghi chu shop thep
            Try
                ' This is the Mat_Bang_Dam SteelInfor type, read from the curve, not the Tao_Thep
                ' record.
                Dim ctwR As Mat_Bang_Dam.SteelInfor = Mat_Bang_Dam.SteelInfor.ReadFrom(cv)
                SteelItemExts.TaoGhiChu_DUOI(ctwR,
                               New List(Of Curve) From {cv},
                               tr, btr, True, Nothing, False, caoChu)
            Catch : End Try

            ' Ve dim cac doan >= 50
            If Not dst.IsNull Then VeDimShopThepBTK(cv, dst, caoChu, tr, btr)

            ' Leaves four more text heights under each shape for its note before the next shape.
            curY -= caoChu * 4
            If shopW > maxLenX Then maxLenX = shopW
        Next

        ' The widest shape width, which the caller uses to space the next column.
        Return maxLenX
    End Function


    ''' <summary>
    ''' Dimensions polyline segments and fallback lines of at least 50 units; other curve types get
    ''' none.
    ''' </summary>
    Public Sub VeDimShopThepBTK(cv As Curve, dst As ObjectId, caoChu As Double,
                                tr As Transaction, btr As BlockTableRecord)

        Dim pl As Polyline = TryCast(cv, Polyline)
        If pl IsNot Nothing Then
            ' Runs over consecutive vertex pairs, so the closing segment of a closed polyline is
            ' not visited and arcs are measured by their chord.
            For i As Integer = 0 To pl.NumberOfVertices - 2
                Dim p1 As Point3d = pl.GetPoint3dAt(i)
                Dim p2 As Point3d = pl.GetPoint3dAt(i + 1)
                If p1.DistanceTo(p2) < 50 Then Continue For
                ThemAlignedDim(p1, p2, dst, caoChu, tr, btr)
            Next
            Return
        End If

        ' Line (truong hop fallback khi khong ve duoc curve)
        Dim ln As Line = TryCast(cv, Line)
        If ln IsNot Nothing AndAlso ln.Length >= 50 Then
            ThemAlignedDim(ln.StartPoint, ln.EndPoint, dst, caoChu, tr, btr)
        End If
    End Sub

    Private Sub ThemAlignedDim(p1 As Point3d, p2 As Point3d,
                               dst As ObjectId, caoChu As Double,
                               tr As Transaction, btr As BlockTableRecord)
        Try
            Dim dx As Double = p2.X - p1.X
            Dim dy As Double = p2.Y - p1.Y
            Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
            ' Segments shorter than 1 unit are skipped, which also keeps the division below from
            ' using a zero length.
            If len < 1 Then Return

            ' Unit normal turned left of p1→p2; from (0,0) to (1000,0) it is (0,1), putting the
            ' dimension line at (500, 1.5 × caoChu).
            Dim nx As Double = -dy / len
            Dim ny As Double = dx / len
            Dim dimOffset As Double = caoChu * 1.5

            Dim dimPt As New Point3d(
                (p1.X + p2.X) / 2.0 + nx * dimOffset,
                (p1.Y + p2.Y) / 2.0 + ny * dimOffset,
                0)

            Dim ad As New AlignedDimension()
            ad.XLine1Point = p1
            ad.XLine2Point = p2
            ad.DimLinePoint = dimPt
            ad.DimensionStyle = dst
            ' Added to the current space and registered with the caller's transaction, which
            ' commits it; any error here drops just this dimension.
            btr.AppendEntity(ad)
            tr.AddNewlyCreatedDBObject(ad, True)
        Catch : End Try
    End Sub

End Module
End Namespace
