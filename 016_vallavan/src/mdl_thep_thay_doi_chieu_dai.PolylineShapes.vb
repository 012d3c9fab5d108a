' Builds open lightweight polylines in the active drawing's model space, each standing for one bar
' shape, and tags each with a Tao_Thep.SteelInfor record and, optionally, an xdata entry. AddTH6R
' and AddTH2R work out their vertices from two corner points, a cover offset Lopbv and a fixed
' 20-unit hook size, and pick one of four layouts with HuongMoc. AddTH18, AddTH63, AddTH24 and
' AddTH2M take their vertices ready-made, shift them by x0,y0, and measure the inner segments with
' DaiAB. Each call opens its own transaction and commits only after the polyline is appended, so a
' failure leaves the drawing unchanged and is reported instead of thrown.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Exception = System.Exception
Imports vallavan.sxBasic

Partial Module mdl_thep_thay_doi_chieu_dai
    ''' <summary>
    ''' Draws a six-vertex bar: a short diagonal hook, one straight leg, an arc bend, a second
    ''' straight leg at right angles, and another diagonal hook. Vertices are computed relative to
    ''' corners (x1,y1) and (x2,y2) pulled inward by Lopbv, then shifted by (x0,y0). The leg
    ''' lengths, minus cover, are stored as L1 and L2.
    ''' </summary>
    Public Sub AddTH6R(ByVal x0 As Double, ByVal y0 As Double,
                       ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                       ByVal Lopbv As Double, ByVal HuongMoc As Double,
                       ByVal TENCK As String, ByVal SLCK As Double,
                       ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")

        Try
            ' The document lock is held around the whole transaction, so the model-space write and
            ' the commit both happen while locked.
            Using Curs.Document.LockDocument
                Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using ts As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    ' h is both the x and the y offset of each hook end from its corner, so every
                    ' hook is a 20-by-20 diagonal segment.
                    Dim h As Double = 20
                    Dim p1x, p1y, p1xc, p1yc, p1xc2, p1yc2, p2x, p2y, p2xc, p2yc, p2xc2, p2yc2 As Double
                    Dim d1, d2 As Double
                    Dim bulge As Double

                    ' HuongMoc must be exactly 1, 2, 3 or 4. Any other value leaves every
                    ' coordinate, d1, d2 and bulge at 0, so all six vertices land on (x0,y0) and
                    ' the stored lengths are 0.
                    If HuongMoc = 1 Then
                        ' Case 1 worked example: x1=0, y1=1000, x2=500, y2=0, Lopbv=25 gives
                        ' (45,955), (25,975), (25,45), (45,25), (475,25), (455,45). That is a
                        ' vertical leg down the left side and a horizontal leg along the bottom.
                        p1x = x1 + Lopbv + h : p1y = y1 - Lopbv - h
                        p1xc = x1 + Lopbv : p1yc = y1 - Lopbv
                        p1xc2 = p1xc : p1yc2 = y2 + Lopbv + h

                        p2x = p1x : p2y = y2 + Lopbv
                        p2xc = x2 - Lopbv : p2yc = p2y
                        p2xc2 = x2 - Lopbv - h
                        p2yc2 = p1yc2

                        ' With the case 1 numbers, d1 = 1000 - 50 = 950 and d2 = 500 - 50 = 450.
                        ' Math.Round with 0 digits rounds halves to even, so 450.5 becomes 450 and
                        ' 451.5 becomes 452.
                        d1 = Math.Abs(y1 - y2) - 2 * Lopbv
                        d1 = System.Math.Round(d1, 0)
                        d2 = Math.Abs(x2 - x1) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)
                        ' A bulge of about 0.414 is close to tan(22.5°), which makes the segment
                        ' it is set on a near quarter-circle arc. The sign sets the turning
                        ' direction.
                        bulge = 0.41421123542850447

                    ElseIf HuongMoc = 2 Then
                        ' Case 2 puts the vertical leg at x2 + Lopbv and ends the horizontal leg
                        ' at x1 - Lopbv, swapping the roles x1 and x2 have in case 1. The hook
                        ' starts from y1 and the bend is near y2, and the arc turns the other way.
                        p1x = x2 + Lopbv + h : p1y = y1 + Lopbv + h
                        p1xc = x2 + Lopbv : p1yc = y1 + Lopbv
                        p1xc2 = p1xc : p1yc2 = y2 - Lopbv - h
                        p2x = p1x : p2y = y2 - Lopbv
                        p2xc = x1 - Lopbv : p2yc = p2y

                        p2xc2 = x1 - Lopbv - h
                        p2yc2 = p1yc2

                        d1 = Math.Abs(y2 - y1) - 2 * Lopbv
                        d1 = System.Math.Round(d1, 0)
                        d2 = Math.Abs(x2 - x1) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)

                        bulge = -0.41421123542850447
                    ElseIf HuongMoc = 3 Then
                        ' Cases 3 and 4 draw the horizontal leg first and the vertical leg second.
                        ' For that reason d1 here comes from the x difference and d2 from the y
                        ' difference, the opposite of cases 1 and 2.
                        p1x = x1 - Lopbv - h : p1y = y2 + Lopbv + h
                        p1xc = x1 - Lopbv : p1yc = y2 + Lopbv

                        p1xc2 = x2 + Lopbv + h
                        p1yc2 = p1yc

                        p2x = x2 + Lopbv : p2y = p1y
                        p2xc = p2x : p2yc = y1 - Lopbv
                        p2xc2 = p1xc2 : p2yc2 = y1 - Lopbv - h
                        d1 = Math.Abs(x1 - x2) - 2 * Lopbv
                        d1 = System.Math.Round(d1, 0)
                        d2 = Math.Abs(y1 - y2) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)
                        bulge = -0.41421123542850447
                    ElseIf HuongMoc = 4 Then
                        ' Case 4 mirrors case 3: it starts from the corner at (x1 + Lopbv, y1 +
                        ' Lopbv) and turns down toward y2 - Lopbv with a positive bulge.
                        p1x = x1 + Lopbv + h : p1y = y1 + Lopbv + h
                        p1xc = x1 + Lopbv : p1yc = y1 + Lopbv

                        p1xc2 = x2 - Lopbv - h
                        p1yc2 = p1yc

                        p2x = x2 - Lopbv : p2y = p1y
                        p2xc = p2x : p2yc = y2 - Lopbv
                        p2xc2 = p1xc2 : p2yc2 = y2 - Lopbv - h
                        d1 = Math.Abs(x1 - x2) - 2 * Lopbv
                        d1 = System.Math.Round(d1, 0)
                        d2 = Math.Abs(y1 - y2) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)
                        bulge = 0.41421123542850447
                    End If

                    ' Vertex order matters. Vertex 2 carries the bulge, so the arc must sit
                    ' between the end of the first leg (index 2) and the start of the second leg
                    ' (index 3).
                    Dim PL As New Polyline
                    PL.SetDatabaseDefaults()
                    ' Every vertex is added with bulge 0 and widths 0, so all segments are
                    ' straight lines until SetBulgeAt below.
                    PL.AddVertexAt(0, New Point2d(x0 + p1x, y0 + p1y), 0, 0, 0)
                    PL.AddVertexAt(1, New Point2d(x0 + p1xc, y0 + p1yc), 0, 0, 0)
                    PL.AddVertexAt(2, New Point2d(x0 + p1xc2, y0 + p1yc2), 0, 0, 0)
                    PL.AddVertexAt(3, New Point2d(x0 + p2x, y0 + p2y), 0, 0, 0)
                    PL.AddVertexAt(4, New Point2d(x0 + p2xc, y0 + p2yc), 0, 0, 0)
                    PL.AddVertexAt(5, New Point2d(x0 + p2xc2, y0 + p2yc2), 0, 0, 0)

                    ' Only segment 2→3 is curved; the hooks and the two legs stay straight.
                    PL.SetBulgeAt(2, bulge)
                    PL.SetStartWidthAt(5, 0)
                    PL.SetEndWidthAt(5, 0)
                    PL.Layer = LA_TC()
                    PL.Closed = False

                    ' L1 and L2 take the cover-reduced leg lengths d1 and d2, and SLA is SLCK × SL
                    ' (for example 3 × 4 = 12). No DAI total is set for this shape.
                    Dim thInfo As New Tao_Thep.SteelInfor With {
                    .Block = "TH.6",
                    .L1 = d1,
                    .L2 = d2,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                    ' SteelInfor data and xdata are both attached while the polyline is still in
                    ' memory, before AppendEntity adds it to the database. The xdata step is
                    ' skipped when xmb fails IsNN.
                    If thInfo.IsNN Then thInfo.SaveTo(PL)
                    If xmb.IsNN Then Xdatas.AddXdata(PL, xmb, "")
                    ' AppendEntity must be followed by AddNewlyCreatedDBObject so the transaction
                    ' tracks the new object. If anything throws before Commit, disposing the
                    ' uncommitted transaction discards the polyline.
                    btr.AppendEntity(PL)
                    ts.AddNewlyCreatedDBObject(PL, True)
                    ts.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Errors are only written to the command line. The sub returns normally, so callers
            ' cannot tell that nothing was drawn.
            EDs.WriteLine("Addpolyline thép L: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a four-vertex bar: a diagonal hook, a corner, one straight run, a corner and another
    ''' hook, with both hooks on the same side. Only the straight run's cover-reduced length is
    ''' stored, as L2. Cases 1 and 2 never read y1, and cases 3 and 4 never read x1.
    ''' </summary>
    Public Sub AddTH2R(ByVal x0 As Double, ByVal y0 As Double,
                       ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                       ByVal Lopbv As Double, ByVal HuongMoc As Double,
                       ByVal TENCK As String, ByVal SLCK As Double,
                       ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")

        Try
            Using Curs.Document.LockDocument
                Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using ts As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    Dim p1x, p1y, p1xc, p1yc, p2xc, p2yc, p2xc2, p2yc2 As Double
                    Dim d2 As Double

                    Dim h As Double = 20

                    ' As in AddTH6R, a HuongMoc outside 1–4 leaves all four vertices at (x0,y0)
                    ' and d2 at 0.
                    If HuongMoc = 1 Then

                        ' Case 1 worked example: x1=0, x2=500, y2=0, Lopbv=25 gives (45,45),
                        ' (25,25), (475,25), (455,45). That is a horizontal run along y2 with both
                        ' hooks rising, and d2 = 500 - 50 = 450.
                        p1x = x1 + Lopbv + h : p1y = y2 + Lopbv + h
                        p1xc = x1 + Lopbv : p1yc = y2 + Lopbv
                        p2xc = x2 - Lopbv : p2yc = p1yc
                        p2xc2 = x2 - Lopbv - h
                        p2yc2 = p1y

                        d2 = Math.Abs(x2 - x1) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)

                    ElseIf HuongMoc = 2 Then

                        p1x = x2 + Lopbv + h : p1y = y2 - Lopbv - h
                        p1xc = x2 + Lopbv : p1yc = y2 - Lopbv
                        p2xc = x1 - Lopbv : p2yc = p1yc
                        p2xc2 = x1 - Lopbv - h
                        p2yc2 = p1y

                        d2 = Math.Abs(x2 - x1) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)

                    ElseIf HuongMoc = 3 Then
                        ' Case 3 worked example: x2=0, y1=1000, y2=0, Lopbv=25 gives (45,45),
                        ' (25,25), (25,975), (45,955). That is a vertical run along x2 with both
                        ' hooks pointing right, and d2 = 1000 - 50 = 950.
                        p1x = x2 + Lopbv + h : p1y = y2 + Lopbv + h
                        p1xc = x2 + Lopbv : p1yc = y2 + Lopbv
                        p2xc = p1xc : p2yc = y1 - Lopbv
                        p2xc2 = p1x : p2yc2 = y1 - Lopbv - h

                        d2 = Math.Abs(y1 - y2) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)

                    ElseIf HuongMoc = 4 Then
                        p1x = x2 - Lopbv - h : p1y = y1 + Lopbv + h
                        p1xc = x2 - Lopbv : p1yc = y1 + Lopbv
                        p2xc = p1xc : p2yc = y2 - Lopbv
                        p2xc2 = p1x : p2yc2 = y2 - Lopbv - h
                        d2 = Math.Abs(y1 - y2) - 2 * Lopbv
                        d2 = System.Math.Round(d2, 0)

                    End If

                    ' Unlike AddTH6R, no bulge is set, so every segment is straight.
                    Dim PL As New Polyline
                    PL.SetDatabaseDefaults()
                    PL.AddVertexAt(0, New Point2d(x0 + p1x, y0 + p1y), 0, 0, 0)
                    PL.AddVertexAt(1, New Point2d(x0 + p1xc, y0 + p1yc), 0, 0, 0)
                    PL.AddVertexAt(2, New Point2d(x0 + p2xc, y0 + p2yc), 0, 0, 0)
                    PL.AddVertexAt(3, New Point2d(x0 + p2xc2, y0 + p2yc2), 0, 0, 0)

                    PL.SetStartWidthAt(3, 0)
                    PL.SetEndWidthAt(3, 0)
                    PL.Layer = LA_TC()
                    PL.Closed = False

                    ' Only L2 is filled here; L1 and DAI are left at whatever SteelInfor defaults
                    ' to.
                    Dim thInfo As New Tao_Thep.SteelInfor With {
                    .Block = "TH.2",
                    .L2 = d2,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                }
                    If thInfo.IsNN Then thInfo.SaveTo(PL)
                    If xmb.IsNN Then Xdatas.AddXdata(PL, xmb, "")
                    btr.AppendEntity(PL)
                    ts.AddNewlyCreatedDBObject(PL, True)
                    ts.Commit()
                End Using
            End Using

        Catch ex As Exception
            EDs.WriteLine("Addpolyline thép thẳng: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws five given points, shifted by (x0,y0), as one open polyline. The middle segments 2→3
    ''' and 3→4 are measured and stored, while the end segments 1→2 and 4→5 are drawn but not
    ''' measured.
    ''' </summary>
    Public Sub AddTH18(ByVal x0 As Double, ByVal y0 As Double,
                         ByVal x1 As Double, ByVal y1 As Double,
                       ByVal x2 As Double, ByVal y2 As Double,
                       ByVal x3 As Double, ByVal y3 As Double,
                       ByVal x4 As Double, ByVal y4 As Double,
                       ByVal x5 As Double, ByVal y5 As Double,
                       ByVal TENCK As String, ByVal SLCK As Double,
                       ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' This sub opens its transaction on the active document's database without the
            ' LockDocument wrapper that AddTH6R and AddTH2R use.
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using ts As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim polyLine As New Polyline
                polyLine.SetDatabaseDefaults()
                polyLine.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                polyLine.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                polyLine.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                polyLine.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                polyLine.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                polyLine.SetStartWidthAt(4, 0)
                polyLine.SetEndWidthAt(4, 0)
                polyLine.Layer = LA_TC()
                polyLine.Closed = False
                ' L1 and L2 are the DaiAB values for segments 2→3 and 3→4, each rounded
                ' half-to-even. For example, 300.5 and 199.5 become 300 and 200, giving DAI = 500.
                Dim Lcd1 As Double = DaiAB(x2, y2, x3, y3)
                Lcd1 = System.Math.Round(Lcd1, 0)
                Dim Lcn1 As Double = DaiAB(x3, y3, x4, y4)
                Lcn1 = System.Math.Round(Lcn1, 0)
                ' DAI is the sum of the already-rounded pieces, so it can differ from rounding the
                ' raw total. Raw values 300.5 and 199.5 sum to 500.0, and the rounded pieces also
                ' sum to 500. But raw values 300.5 and 200.5 sum to 501.0, while their rounded
                ' pieces (300 and 200) sum to 500.
                Dim thInfo As New Tao_Thep.SteelInfor With {
                .Block = "TH.18",
                .L1 = Lcd1,
                .L2 = Lcn1,
                .DAI = Lcn1 + Lcd1,
                .CauKien = TENCK,
                .SLA = SLCK * SL,
                .SH = SH,
                .DK = DK,
                .SL1 = SL
            }
                If thInfo.IsNN Then thInfo.SaveTo(polyLine)
                If xmb.IsNN Then Xdatas.AddXdata(polyLine, xmb, "")
                btr.AppendEntity(polyLine)
                ts.AddNewlyCreatedDBObject(polyLine, True)
                ts.Commit()
            End Using
        Catch ex As System.Exception
            ' Any failure shows only a fixed message box. The exception details are dropped, and
            ' the transaction is disposed without committing.
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Draws six given points, shifted by (x0,y0). The three inner segments 2→3, 3→4 and 4→5 are
    ''' measured as L1, L2 and L3, and the end segments 1→2 and 5→6 are left out of every length.
    ''' </summary>
    Public Sub AddTH63(ByVal x0 As Double, ByVal y0 As Double,
                         ByVal x1 As Double, ByVal y1 As Double,
                       ByVal x2 As Double, ByVal y2 As Double,
                       ByVal x3 As Double, ByVal y3 As Double,
                       ByVal x4 As Double, ByVal y4 As Double,
                       ByVal x5 As Double, ByVal y5 As Double,
                       ByVal x6 As Double, ByVal y6 As Double,
                      ByVal TENCK As String, ByVal SLCK As Double,
                       ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using ts As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim polyLine As New Polyline
                polyLine.SetDatabaseDefaults()

                polyLine.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                polyLine.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                polyLine.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                polyLine.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                polyLine.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                polyLine.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                polyLine.SetStartWidthAt(5, 0)
                polyLine.SetEndWidthAt(5, 0)
                polyLine.Layer = LA_TC()
                polyLine.Closed = False
                ' Each piece is rounded on its own before DAI adds them up, following the same
                ' rule as AddTH18.
                Dim Lcd1 As Double = DaiAB(x2, y2, x3, y3)
                Lcd1 = System.Math.Round(Lcd1, 0)
                Dim Lcn1 As Double = DaiAB(x3, y3, x4, y4)
                Lcn1 = System.Math.Round(Lcn1, 0)

                ' L3 is measured from vertex 4 to vertex 5, so the last drawn segment (5→6) is
                ' never counted.
                Dim Lcd2 As Double = DaiAB(x4, y4, x5, y5)
                Lcd2 = System.Math.Round(Lcd2, 0)

                ' Block name "TH.63" is stored together with the three inner lengths and their
                ' total DAI = L1 + L2 + L3.
                Dim thInfo As New Tao_Thep.SteelInfor With {
                .Block = "TH.63",
                .L1 = Lcd1,
                .L2 = Lcn1,
                .L3 = Lcd2,
                .DAI = Lcn1 + Lcd1 + Lcd2,
                .CauKien = TENCK,
                .SLA = SLCK * SL,
                .SH = SH,
                .DK = DK,
                .SL1 = SL
            }
                If thInfo.IsNN Then thInfo.SaveTo(polyLine)
                If xmb.IsNN Then Xdatas.AddXdata(polyLine, xmb, "")
                btr.AppendEntity(polyLine)
                ts.AddNewlyCreatedDBObject(polyLine, True)
                ts.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Draws seven given points, shifted by (x0,y0). The four inner segments 2→3 through 5→6 are
    ''' measured as L1–L4, and the end segments 1→2 and 6→7 are drawn but not counted.
    ''' </summary>
    Public Sub AddTH24(ByVal x0 As Double, ByVal y0 As Double,
                        ByVal x1 As Double, ByVal y1 As Double,
                       ByVal x2 As Double, ByVal y2 As Double,
                       ByVal x3 As Double, ByVal y3 As Double,
                       ByVal x4 As Double, ByVal y4 As Double,
                       ByVal x5 As Double, ByVal y5 As Double,
                       ByVal x6 As Double, ByVal y6 As Double,
                       ByVal x7 As Double, ByVal y7 As Double,
                      ByVal TENCK As String, ByVal SLCK As Double,
                       ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using ts As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim polyLine As New Polyline
                polyLine.SetDatabaseDefaults()

                polyLine.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                polyLine.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                polyLine.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                polyLine.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                polyLine.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                polyLine.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                polyLine.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                polyLine.SetStartWidthAt(6, 0)
                polyLine.SetEndWidthAt(6, 0)
                polyLine.Layer = LA_TC()
                polyLine.Closed = False
                ' Lengths follow the vertex order. A caller that reorders the points changes which
                ' segment becomes L1, L2, L3 or L4.
                Dim Lcd1 As Double = DaiAB(x2, y2, x3, y3)
                Lcd1 = System.Math.Round(Lcd1, 0)
                Dim Lcn1 As Double = DaiAB(x3, y3, x4, y4)
                Lcn1 = System.Math.Round(Lcn1, 0)

                Dim Lcd2 As Double = DaiAB(x4, y4, x5, y5)
                Lcd2 = System.Math.Round(Lcd2, 0)
                Dim Lcn2 As Double = DaiAB(x5, y5, x6, y6)
                Lcn2 = System.Math.Round(Lcn2, 0)

                ' DAI is L1 + L2 + L3 + L4, each already rounded. For example, rounded pieces 150,
                ' 300, 150 and 300 give DAI = 900.
                Dim thInfo As New Tao_Thep.SteelInfor With {
                .Block = "TH.24",
                .L1 = Lcd1,
                .L2 = Lcn1,
                .L3 = Lcd2,
                .L4 = Lcn2,
                .DAI = Lcn1 + Lcd1 + Lcd2 + Lcn2,
                .CauKien = TENCK,
                .SLA = SLCK * SL,
                .SH = SH,
                .DK = DK,
                .SL1 = SL
            }
                If thInfo.IsNN Then thInfo.SaveTo(polyLine)
                If xmb.IsNN Then Xdatas.AddXdata(polyLine, xmb, "")
                btr.AppendEntity(polyLine)
                ts.AddNewlyCreatedDBObject(polyLine, True)
                ts.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub


    ''' <summary>
    ''' Draws four given points, shifted by (x0,y0). Only the middle segment 2→3 is measured; the
    ''' two end segments are drawn but not counted.
    ''' </summary>
    Public Sub AddTH2M(ByVal x0 As Double, ByVal y0 As Double,
                      ByVal x1 As Double, ByVal y1 As Double,
                     ByVal x2 As Double, ByVal y2 As Double,
                     ByVal x3 As Double, ByVal y3 As Double,
                     ByVal x4 As Double, ByVal y4 As Double,
                    ByVal TENCK As String, ByVal SLCK As Double,
                     ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                      Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using ts As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = DirectCast(ts.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(ts.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim polyLine As New Polyline
                polyLine.SetDatabaseDefaults()
                polyLine.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                polyLine.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                polyLine.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                polyLine.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)

                polyLine.SetStartWidthAt(3, 0)
                polyLine.SetEndWidthAt(3, 0)
                polyLine.Layer = LA_TC()
                polyLine.Closed = False
                ' For this shape the single measured segment serves as both L2 and DAI. For
                ' example, a DaiAB value of 812.5 rounds half-to-even to 812 for both fields.
                Dim Lcd1 As Double = DaiAB(x2, y2, x3, y3)
                Lcd1 = System.Math.Round(Lcd1, 0)
                ' This uses the same "TH.2" block name as AddTH2R, but it also fills DAI, which
                ' AddTH2R leaves unset.
                Dim thInfo As New Tao_Thep.SteelInfor With {
                .Block = "TH.2",
                .L2 = Lcd1,
                .DAI = Lcd1,
                .CauKien = TENCK,
                .SLA = SLCK * SL,
                .SH = SH,
                .DK = DK,
                .SL1 = SL
            }
                If thInfo.IsNN Then thInfo.SaveTo(polyLine)
                If xmb.IsNN Then Xdatas.AddXdata(polyLine, xmb, "")
                btr.AppendEntity(polyLine)
                ts.AddNewlyCreatedDBObject(polyLine, True)
                ts.Commit()
            End Using
        Catch ex As System.Exception
            ' As in the other point-list subs, a failure shows only a fixed message box, and the
            ' uncommitted transaction adds nothing to model space.
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub

End Module
