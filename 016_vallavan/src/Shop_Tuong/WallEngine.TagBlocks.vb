' Builds and maintains wall annotation tags: per-direction block definitions holding a leader
' arrow, a three-row frame and W/H/B attributes, plus helpers that insert and inspect references
' to them. ChenBlockGhiChu resolves a direction, gets a definition from DamNorlazoBlockGhiChu,
' inserts a scaled reference, fills its attributes and attaches marker XData. A definition is
' reused only if its Comments carry the "SXC_TAG_V2" stamp; otherwise it is erased, redrawn and
' its model-space references get their attributes rebuilt. Everything runs inside the caller's
' transaction except XoayHuongTag, which opens and commits its own.
Option Strict Off

Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Tuong
Partial Public Module WallEngine

    ''' <summary>
    ''' Turns a polyline, line or arc into a new 2D polyline with zero widths, keeping only X/Y; any
    ''' other entity type returns Nothing. A polyline is copied vertex by vertex with its bulges and
    ''' closed flag, and a line becomes an open two-vertex polyline.
    ''' </summary>
    Private Function BuildCenterFromEntity(ByVal src As Entity) As Polyline
        If TypeOf src Is Polyline Then
            Dim pl = CType(src, Polyline)
            Dim center As New Polyline()
            For i As Integer = 0 To pl.NumberOfVertices - 1
                center.AddVertexAt(i, pl.GetPoint2dAt(i), pl.GetBulgeAt(i), 0, 0)
            Next
            center.Closed = pl.Closed
            Return center
        ElseIf TypeOf src Is Line Then
            Dim ln = CType(src, Line)
            Dim center As New Polyline()
            center.AddVertexAt(0, New Point2d(ln.StartPoint.X, ln.StartPoint.Y), 0, 0, 0)
            center.AddVertexAt(1, New Point2d(ln.EndPoint.X, ln.EndPoint.Y), 0, 0, 0)
            Return center
        ElseIf TypeOf src Is Arc Then
            Dim a = CType(src, Arc)
            ' The arc becomes one bulged segment with bulge tan(sweep/4), positive for
            ' counter-clockwise. For example, angles 0 to π/2 give bulge tan(π/8) ≈ 0.414.
            Dim sweep = a.EndAngle - a.StartAngle
            ' Arcs run counter-clockwise, so an end angle at or below the start wraps. For
            ' example, start 3π/2 and end π/2 give sweep π and bulge 1, a half circle.
            If sweep <= 0 Then sweep += Math.PI * 2
            Dim center As New Polyline()
            center.AddVertexAt(0, New Point2d(a.StartPoint.X, a.StartPoint.Y), Math.Tan(sweep / 4), 0, 0)
            center.AddVertexAt(1, New Point2d(a.EndPoint.X, a.EndPoint.Y), 0, 0, 0)
            Return center
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' CInt rounds half to even, so width 220.5 prints as 220. A name of " W01 " with width 220.4
    ''' gives "W01 (220)"; a null or blank name gives "TUONG 220".
    ''' </summary>
    Public Function FormatTag(ByVal data As WallData) As String
        If Not data.Name Is Nothing AndAlso data.Name.Trim().Length > 0 Then
            Return data.Name.Trim() & " (" & CInt(data.Width) & ")"
        Else
            Return "TUONG " & CInt(data.Width)
        End If
    End Function
    ''' <summary>
    ''' Direction code to definition name: 0 DUNG, 1 NGANG, 2 TRAI; any other value, including 3 and
    ''' negatives, maps to TREN. HuongCuaTag does the reverse lookup.
    ''' </summary>
    Private Function TenBlockGhiChu(ByVal huong As Integer) As String
        Select Case huong
            Case 0 : Return "SXC_GHICHUTUONG_DUNG"
            Case 1 : Return "SXC_GHICHUTUONG_NGANG"
            Case 2 : Return "SXC_GHICHUTUONG_TRAI"
            Case Else : Return "SXC_GHICHUTUONG_TREN"
        End Select
    End Function
    ''' <summary>
    ''' Returns the definition for a direction, creating it if absent. A same-named definition
    ''' without the V2 stamp is emptied and redrawn in place, so references already pointing at it
    ''' pick up the new layout.
    ''' </summary>
    Private Function DamNorlazoBlockGhiChu(ByVal db As Database, ByVal tr As Transaction,
                                       ByVal huong As Integer) As ObjectId
        Dim ten As String = TenBlockGhiChu(huong)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        If bt.Has(ten) Then
            Dim existId As ObjectId = bt(ten)
            Dim existBtr As BlockTableRecord = tr.GetObject(existId, OpenMode.ForRead)
            Dim isV2 As Boolean = False
            ' If reading Comments throws, the definition is treated as old and rebuilt.
            Try : isV2 = (existBtr.Comments = "SXC_TAG_V2") : Catch : End Try
            If isV2 Then Return existId
            existBtr.UpgradeOpen()
            ' Ids are copied into a list first so that erasing does not happen while the record is
            ' still being enumerated.
            Dim cachId As New List(Of ObjectId)
            For Each cid As ObjectId In existBtr
                cachId.Add(cid)
            Next
            For Each cid As ObjectId In cachId
                CType(tr.GetObject(cid, OpenMode.ForWrite), Entity).Erase()
            Next
            VeRuotBlockGhiChu(db, existBtr, tr, huong)
            ' Existing references still hold attributes from the old layout, so they are rebuilt
            ' from the new definitions. A newly created definition has no references, so that
            ' branch skips this step.
            DongBoAttTheoDinhNghia(db, tr, existId)
            Return existId
        End If
        bt.UpgradeOpen()
        ' Origin is 0,0, and every layout puts the arrow tip there, so a reference's insertion
        ' point is where the arrow points.
        Dim btr As New BlockTableRecord()
        btr.Name = ten
        btr.Origin = Point3d.Origin
        Dim id As ObjectId = bt.Add(btr)
        tr.AddNewlyCreatedDBObject(btr, True)
        VeRuotBlockGhiChu(db, btr, tr, huong)
        Return id
    End Function

    ''' <summary>
    ''' Draws a 5-unit leader from the origin, two short lines forming the arrowhead, and the frame.
    ''' Each attribute is centred in one frame row. For case 0 the frame spans x -18..-5 and y
    ''' -6..6, so the rows centre at x -11.5 and y 4, 0, -4, and the leader meets the frame's right
    ''' edge.
    ''' </summary>
    Private Sub VeRuotBlockGhiChu(ByVal db As Database, ByVal btr As BlockTableRecord,
                                   ByVal tr As Transaction, ByVal huong As Integer)

        Select Case huong
            Case 0   ' dung
                ThemLineBlock(btr, tr, -5.0, 0, 0, 0.0)
                ThemLineBlock(btr, tr, 0, 0, -2.20, 0.75)
                ThemLineBlock(btr, tr, 0, 0, -2.20, -0.75)
                ThemKhung3O(btr, tr, -18.0, -6.0)
                ThemAttBlock(db, btr, tr, "W", "W01", "W01", -11.5, 4.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "H", "H:3600", "H:3600", -11.5, 0.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "B", "B:220", "B:220", -11.5, -4.0, AttachmentPoint.MiddleCenter)

            ' The frame spans y 5..17, so its rows centre at y 7, 11 and 15, with B lowest and W
            ' on top.
            Case 1   ' ngang
                ThemLineBlock(btr, tr, 0.0, 5.0, 0, 0)
                ThemLineBlock(btr, tr, 0, 0, -0.750, 2.20)
                ThemLineBlock(btr, tr, 0, 0, 0.750, 2.20)
                ThemKhung3O(btr, tr, -6.5, 5.0)
                ThemAttBlock(db, btr, tr, "W", "W01", "W01", 0.0, 15.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "H", "H:3600", "H:3600", 0.0, 11.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "B", "B:220", "B:220", 0.0, 7.0, AttachmentPoint.MiddleCenter)

            ' Mirror of case 0: the frame spans x 5..18 and its text centres at x 11.5.
            Case 2   ' trai
                ThemLineBlock(btr, tr, 5.0, 0, 0, 0.0)
                ThemLineBlock(btr, tr, 0, 0, 2.20, 0.75)
                ThemLineBlock(btr, tr, 0, 0, 2.20, -0.75)
                ThemKhung3O(btr, tr, 5.0, -6.0)
                ThemAttBlock(db, btr, tr, "W", "W01", "W01", 11.5, 4.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "H", "H:3600", "H:3600", 11.5, 0.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "B", "B:220", "B:220", 11.5, -4.0, AttachmentPoint.MiddleCenter)

            ' The frame spans y -17..-5 and hangs below the leader, with row centres at -7, -11
            ' and -15.
            Case Else   ' tren
                ThemLineBlock(btr, tr, 0, -5.0, 0, 0)
                ThemLineBlock(btr, tr, 0, 0, -0.750, -2.20)
                ThemLineBlock(btr, tr, 0, 0, 0.750, -2.20)
                ThemKhung3O(btr, tr, -6.5, -17.0)
                ThemAttBlock(db, btr, tr, "W", "W01", "W01", 0.0, -7.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "H", "H:3600", "H:3600", 0.0, -11.0, AttachmentPoint.MiddleCenter)
                ThemAttBlock(db, btr, tr, "B", "B:220", "B:220", 0.0, -15.0, AttachmentPoint.MiddleCenter)
        End Select

        ' The stamp is written only after drawing finishes; DamNorlazoBlockGhiChu checks it to
        ' skip redrawing next time.
        btr.Comments = "SXC_TAG_V2"
    End Sub
    ''' <summary>
    ''' (x0, y0) is the lower-left corner of a closed 13 by 12 rectangle. Lines at y0+4 and y0+8
    ''' split it into three 4-unit rows that match the attribute positions.
    ''' </summary>
    Private Sub ThemKhung3O(ByVal btr As BlockTableRecord, ByVal tr As Transaction,
                             ByVal x0 As Double, ByVal y0 As Double)
        Dim khung As New Polyline()
        khung.AddVertexAt(0, New Point2d(x0, y0), 0, 0, 0)
        khung.AddVertexAt(1, New Point2d(x0 + 13, y0), 0, 0, 0)
        khung.AddVertexAt(2, New Point2d(x0 + 13, y0 + 12), 0, 0, 0)
        khung.AddVertexAt(3, New Point2d(x0, y0 + 12), 0, 0, 0)
        khung.Closed = True
        khung.Layer = "0" : khung.ColorIndex = 9
        btr.AppendEntity(khung)
        tr.AddNewlyCreatedDBObject(khung, True)
        ThemLineBlock(btr, tr, x0, y0 + 4, x0 + 13, y0 + 4)
        ThemLineBlock(btr, tr, x0, y0 + 8, x0 + 13, y0 + 8)
    End Sub
    ''' <summary>
    ''' Rebuilds attributes on every model-space reference to btrId; references in other spaces or
    ''' blocks are left alone. Each old text value is kept by upper-cased tag, the old attributes
    ''' are erased, and a fresh one is made from each non-constant definition. A tag with no saved
    ''' value keeps the definition default.
    ''' </summary>
    Private Sub DongBoAttTheoDinhNghia(ByVal db As Database, ByVal tr As Transaction,
                                    ByVal btrId As ObjectId)
        Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim ms As BlockTableRecord =
            tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each refId As ObjectId In ms
            Dim br As BlockReference =
            TryCast(tr.GetObject(refId, OpenMode.ForRead), BlockReference)
            If br Is Nothing OrElse br.BlockTableRecord <> btrId Then Continue For

            br.UpgradeOpen()
            Dim optByTag As New Dictionary(Of String, String)
            Dim cachId As New List(Of ObjectId)
            For Each attId In br.AttributeCollection
                Dim aid As ObjectId = attId
                Dim ar As AttributeReference =
                TryCast(tr.GetObject(aid, OpenMode.ForRead), AttributeReference)
                If ar Is Nothing Then Continue For
                ' Keys are upper-cased so tags match case-insensitively; if two attributes share a
                ' tag, the later text wins.
                optByTag(ar.Tag.ToUpperInvariant()) = ar.TextString
                cachId.Add(aid)
            Next
            For Each aid As ObjectId In cachId
                CType(tr.GetObject(aid, OpenMode.ForWrite), AttributeReference).Erase()
            Next
            For Each defId In btr
                Dim ad As AttributeDefinition =
                TryCast(tr.GetObject(defId, OpenMode.ForRead), AttributeDefinition)
                If ad Is Nothing OrElse ad.Constant Then Continue For
                Dim newAr As New AttributeReference()
                newAr.SetAttributeFromBlock(ad, br.BlockTransform)
                Dim optVal As String = Nothing
                If optByTag.TryGetValue(ad.Tag.ToUpperInvariant(), optVal) Then
                    newAr.TextString = optVal
                End If
                br.AttributeCollection.AppendAttribute(newAr)
                tr.AddNewlyCreatedDBObject(newAr, True)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Block geometry goes on layer "0", so the inserted reference's layer controls its layer
    ''' properties; the colour is fixed at index 9.
    ''' </summary>
    Private Sub ThemLineBlock(ByVal btr As BlockTableRecord, ByVal tr As Transaction,
                               ByVal x1 As Double, ByVal y1 As Double,
                               ByVal x2 As Double, ByVal y2 As Double)
        Dim ln As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
        ln.Layer = "0" : ln.ColorIndex = 9
        btr.AppendEntity(ln)
        tr.AddNewlyCreatedDBObject(ln, True)
    End Sub

    ''' <summary>
    ''' Closed elongated hexagon centred on (cx, cy), 13 units wide and 4 units tall, pointed at its
    ''' left and right ends.
    ''' </summary>
    Private Sub ThemHexBlock(ByVal btr As BlockTableRecord, ByVal tr As Transaction,
                              ByVal cx As Double, ByVal cy As Double)
        Dim hex As New Polyline()
        hex.AddVertexAt(0, New Point2d(cx - 6.5, cy), 0, 0, 0)
        hex.AddVertexAt(1, New Point2d(cx - 4.0, cy + 2.0), 0, 0, 0)
        hex.AddVertexAt(2, New Point2d(cx + 4.0, cy + 2.0), 0, 0, 0)
        hex.AddVertexAt(3, New Point2d(cx + 6.5, cy), 0, 0, 0)
        hex.AddVertexAt(4, New Point2d(cx + 4.0, cy - 2.0), 0, 0, 0)
        hex.AddVertexAt(5, New Point2d(cx - 4.0, cy - 2.0), 0, 0, 0)
        hex.Closed = True
        hex.Layer = "0" : hex.ColorIndex = 9
        btr.AppendEntity(hex)
        tr.AddNewlyCreatedDBObject(hex, True)
    End Sub

    ''' <summary>
    ''' Text height 2.5 fits within the 4-unit frame rows, and the current database text style is
    ''' used. With a non-left justification AutoCAD positions text by AlignmentPoint, so it is set
    ''' to the same point as Position.
    ''' </summary>
    Private Sub ThemAttBlock(ByVal db As Database, ByVal btr As BlockTableRecord,
                         ByVal tr As Transaction,
                         ByVal tag As String, ByVal prompt As String,
                         ByVal macDinh As String, ByVal x As Double, ByVal y As Double,
                         ByVal canhLe As AttachmentPoint)
        Dim ad As New AttributeDefinition(New Point3d(x, y, 0), macDinh, tag, prompt,
                                          db.Textstyle)
        ad.Height = 2.5 : ad.WidthFactor = 0.75
        ad.Layer = "0"
        ad.Justify = canhLe
        ad.AlignmentPoint = New Point3d(x, y, 0)
        btr.AppendEntity(ad)
        tr.AddNewlyCreatedDBObject(ad, True)
    End Sub

    ''' <summary>
    ''' Inserts a tag reference into ms under the caller's transaction and returns its id. W, H and
    ''' B are filled from wVal, hVal and bVal.
    ''' </summary>
    Friend Function ChenBlockGhiChu(ByVal db As Database, ByVal tr As Transaction,
                               ByVal ms As BlockTableRecord,
                               ByVal pt As Point3d, ByVal dung As Boolean, ByVal tyLe As Double,
                               ByVal layerId As ObjectId,
                               ByVal wVal As String, ByVal hVal As String, ByVal bVal As String,
                               ByVal appName As String, ByVal marker As String,
                               ByVal parentHandle As String,
                               Optional ByVal extraId As String = "",
                               Optional ByVal huong As Integer = -1) As ObjectId

        ' An explicit huong wins. Otherwise dung picks 0 and not dung picks 1; for example, huong
        ' = -1 with dung = False gives 1.
        Dim huongFinal As Integer = If(huong >= 0, huong, If(dung, 0, 1))
        Dim btrId As ObjectId = DamNorlazoBlockGhiChu(db, tr, huongFinal)
        Dim br As New BlockReference(pt, btrId)
        br.LayerId = layerId
        ' The scale is clamped to at least 1: tyLe 0.5 gives 1, and tyLe 50 gives 50.
        br.ScaleFactors = New Scale3d(Math.Max(1.0, tyLe))
        ms.AppendEntity(br)
        tr.AddNewlyCreatedDBObject(br, True)

        Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
        For Each defId In btr
            Dim ad As AttributeDefinition =
                TryCast(tr.GetObject(defId, OpenMode.ForRead), AttributeDefinition)
            If ad Is Nothing OrElse ad.Constant Then Continue For
            Dim ar As New AttributeReference()
            ' The attribute is placed through BlockTransform, so the reference's position and
            ' scale must already be set above.
            ar.SetAttributeFromBlock(ad, br.BlockTransform)
            ' Tags other than W, H and B keep the definition's default text.
            Select Case ad.Tag.ToUpperInvariant()
                Case "W" : ar.TextString = wVal
                Case "H" : ar.TextString = hVal
                Case "B" : ar.TextString = bVal
            End Select
            br.AttributeCollection.AppendAttribute(ar)
            tr.AddNewlyCreatedDBObject(ar, True)
        Next

        ' Marker XData is built from the app name, marker, parent handle and optional extra id by
        ' MakeMarkerXData.
        br.XData = MakeMarkerXData(appName, marker, parentHandle, extraId)
        Return br.ObjectId
    End Function
    ''' <summary>
    ''' Reverse of TenBlockGhiChu, matching block names case-insensitively. It returns -1 for any
    ''' other block or if anything throws.
    ''' </summary>
    Private Function HuongCuaTag(ByVal tr As Transaction, ByVal br As BlockReference) As Integer
        Try
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            If btr Is Nothing Then Return -1
            Select Case btr.Name.ToUpperInvariant()
                Case "SXC_GHICHUTUONG_DUNG" : Return 0
                Case "SXC_GHICHUTUONG_NGANG" : Return 1
                Case "SXC_GHICHUTUONG_TRAI" : Return 2
                Case "SXC_GHICHUTUONG_TREN" : Return 3
            End Select
        Catch : End Try
        Return -1
    End Function
    ''' <summary>
    ''' Wraps LatTagCore in its own transaction with model space opened for write and returns its
    ''' id. If LatTagCore throws, the Using block disposes the transaction without Commit, so no
    ''' changes are kept.
    ''' </summary>
    Friend Function XoayHuongTag(ByVal db As Database, ByVal id As ObjectId) As ObjectId
        Dim newId As ObjectId = ObjectId.Null
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)
            newId = LatTagCore(db, tr, ms, id)
            tr.Commit()
        End Using
        Return newId
    End Function
End Module
End Namespace
