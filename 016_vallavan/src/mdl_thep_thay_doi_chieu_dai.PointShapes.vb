' Creates reinforcing-bar polylines in model space of the active drawing, one shape per Sub. Each
' Sub adds x0, y0 to every point, builds a Polyline on the LA_TC() layer and computes its length
' figures. It then fills a Tao_Thep.SteelInfor record, saves it onto the polyline, attaches xdata,
' appends the entity and commits, all inside one transaction. DaiAB supplies whole-number segment
' lengths to the four-point and six-point shapes. Each Sub catches its own exceptions and reports
' them, so a failed call adds nothing and does not propagate to the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports sxcad.sxCAD
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep

Partial Module mdl_thep_thay_doi_chieu_dai

    ''' <summary>
    ''' Draws shape TH.38 from caller-supplied vertices rather than computed ones. x1 and y1 are not
    ''' read. The drawn geometry and the recorded length DAI are independent: DAI comes only from
    ''' L1, L2 and L3.
    ''' </summary>
    Sub AddTH38s(ByVal x0 As Double, ByVal y0 As Double,
             ByVal x1 As Double, ByVal y1 As Double,
             ByVal L1 As Double,
             ByVal L2 As Double,
             ByVal L3 As Double,
             ByVal TENCK As String,
             ByVal SLCK As Double,
             ByVal SH As String,
             ByVal DK As Double,
             ByVal SL As Double,
             ParamArray xylist() As Double)
        ' The xdata application name is fixed here, whereas AddTH41 and the four-point Subs take
        ' it as an optional argument.
        Dim xmb = "MIVELIA.MBD.TCT.MB"

        ' Any exception shows a message box. The transaction is then disposed without
        ' Commit, so nothing is added to the drawing.
        Try
            Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' Commit happens inside this block, so leaving it early by an exception disposes the
            ' transaction uncommitted.
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                ' Model space is opened for write because the new polyline is appended to it later
                ' in the same transaction.
                Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                 (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim p As New Polyline
                With p
                    .SetDatabaseDefaults()

                    ' Each pair is inserted at index 0, so the polyline's vertex order is the
                    ' reverse of xylist. xylist must hold an even count: an odd count reads past
                    ' the end on the last pair and throws, and the catch below reports that.
                    For i As Integer = 0 To xylist.Length - 1 Step 2
                        .AddVertexAt(0,
                                    New Point2d(xylist(i) + x0, xylist(i + 1) + y0),
                                    0, 0, 0)
                    Next

                    .Layer = LA_TC()

                    .Closed = False

                    ' Example: L1 = 100, L2 = 50, L3 = 300 gives 200 + 100 + 300 = 600. Math.Round
                    ' with no mode rounds halves to even, so 600.5 becomes 600.
                    Dim DAI As Double = Math.Round(2 * L2 + 2 * L1 + L3, 0)

                    ' SLA is the per-member count times the member quantity, for example SLCK = 3
                    ' and SL = 4 gives 12; SL is also stored separately as SL1.
                    Dim steelinfor As New Tao_Thep.SteelInfor With {.Block = "TH.38", .L1 = L1, .L2 = L2, .L3 = L3, .DAI = DAI,
                                                              .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                              .DK = DK,
                                                                    .SL1 = SL
                                                              }
                    If IsNN(steelinfor) Then
                        steelinfor.SaveTo(p)
                    End If
                    ' xmb is a non-empty literal here, so this check only matters if the literal
                    ' is changed.
                    If IsNN(xmb) Then
                        'Add XDATA    Xdata          
                        AddXdata(p, xmb, "")
                    End If

                    ' AppendEntity gives p its ObjectId, and AddNewlyCreatedDBObject then enlists
                    ' it in the transaction; the two calls must run in this order before Commit.
                    acBlkTblRec.AppendEntity(p)

                    trans.AddNewlyCreatedDBObject(p, True)
                    trans.Commit()
                End With

            End Using

        Catch ex As Exception
            ' The exception text is discarded; only a fixed message is shown.
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Draws shape TH.41 from (x1 + x0, y1 + y0): right L2, up L1, a semicircle of radius R across
    ''' 2R, down L1, then right L2. A failure shows a message box.
    ''' </summary>
    Sub AddTH41(ByVal x0 As Double, ByVal y0 As Double,
             ByVal x1 As Double, ByVal y1 As Double,
             ByVal L1 As Double, ByVal L2 As Double,
            ByVal R As Double,
             ByVal TENCK As String,
             ByVal SLCK As Double,
             ByVal SH As String,
             ByVal DK As Double,
             ByVal SL As Double,
             Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MD")
        ' Bulge -1 turns the segment into a half circle traversed clockwise. Going left to right
        ' from vertex 2 to vertex 3, that arc rises above the L1 level.
        Dim x1L As Double = -1
        Try
            Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                 (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim p As New Polyline
                With p
                    .SetDatabaseDefaults()

                    ' Vertices are added at increasing indexes, so the polyline runs in the order
                    ' listed, unlike the reversed order of the xylist Subs.
                    .AddVertexAt(0,
                                    New Point2d(x1 + x0, y1 + y0),
                                    0, 0, 0)
                    .AddVertexAt(1,
                                    New Point2d(x1 + x0 + L2, y1 + y0),
                                    0, 0, 0)
                    .AddVertexAt(2,
                                    New Point2d(x1 + x0 + L2, y1 + y0 + L1),
                                    0, 0, 0)
                    .AddVertexAt(3,
                                    New Point2d(x1 + x0 + L2 + 2 * R, y1 + y0 + L1),
                                    0, 0, 0)
                    .AddVertexAt(4,
                                    New Point2d(x1 + x0 + L2 + 2 * R, y1 + y0),
                                    0, 0, 0)
                    .AddVertexAt(5,
                                    New Point2d(x1 + x0 + 2 * L2 + 2 * R, y1 + y0),
                                    0, 0, 0)
                    ' Only the segment from vertex 2 to vertex 3 gets the bulge; every other
                    ' segment stays straight.
                    .SetBulgeAt(2, x1L)

                    ' Vertex 5 is the last one, so its widths affect no drawn segment; AddVertexAt
                    ' already set them to 0.
                    .SetStartWidthAt(5, 0)
                    .SetEndWidthAt(5, 0)

                    .Layer = LA_TC()

                    .Closed = False

                    ' Matches the drawn path: L2 + L1 + πR + L1 + L2. Example: L1 = 100, L2 = 50,
                    ' R = 20 gives 300 + 62.83 = 362.83, stored as 363.
                    Dim DAI As Double = Math.Round(2 * L2 + 2 * L1 + Math.PI * R, 0)

                    Dim steelinfor As New SteelInfor With {.Block = "TH.41", .L1 = L1, .L2 = L2, .R = R, .DAI = DAI,
                                                            .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                            .DK = DK,
                                                                  .SL1 = SL
                                                              }
                    If IsNN(steelinfor) Then
                        steelinfor.SaveTo(p)
                    End If
                    ' Because xmb is optional, a caller can pass Nothing or an empty value, and
                    ' IsNN then decides whether the xdata step is skipped.
                    If IsNN(xmb) Then
                        'Add XDATA    Xdata          
                        AddXdata(p, xmb, "")
                    End If

                    acBlkTblRec.AppendEntity(p)

                    trans.AddNewlyCreatedDBObject(p, True)
                    trans.Commit()
                End With

            End Using

        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Same record as AddTH41 but with vertices taken from xylist, reversed and offset as in
    ''' AddTH38s. No bulge is set, so every drawn segment is straight, while DAI still adds πR from
    ''' the R argument.
    ''' </summary>
    Sub AddTH41s(ByVal x0 As Double, ByVal y0 As Double,
             ByVal x1 As Double, ByVal y1 As Double,
             ByVal L1 As Double, ByVal L2 As Double,
            ByVal R As Double,
             ByVal TENCK As String,
             ByVal SLCK As Double,
             ByVal SH As String,
             ByVal DK As Double,
             ByVal SL As Double,
             ParamArray xylist() As Double)
        ' Uses the same application name that AddTH41 defaults to, not the one used by AddTH38s.
        Dim xmb = "MIVELIA.MBD.TCT.MD"

        Try
            Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                 (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim p As New Polyline
                With p
                    .SetDatabaseDefaults()

                    ' An odd xylist length makes xylist(i + 1) throw on the last pair, and the
                    ' catch below reports it.
                    For i As Integer = 0 To xylist.Length - 1 Step 2
                        .AddVertexAt(0,
                                    New Point2d(xylist(i) + x0, xylist(i + 1) + y0),
                                    0, 0, 0)
                    Next

                    .Layer = LA_TC()

                    .Closed = False

                    Dim DAI As Double = Math.Round(2 * L2 + 2 * L1 + Math.PI * R, 0)

                    Dim steelinfor As New Tao_Thep.SteelInfor With {.Block = "TH.41", .L1 = L1, .L2 = L2, .R = R, .DAI = DAI,
                                                              .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                              .DK = DK,
                                                                    .SL1 = SL
                                                              }
                    If IsNN(steelinfor) Then
                        steelinfor.SaveTo(p)
                    End If
                    If IsNN(xmb) Then
                        'Add XDATA    Xdata          
                        AddXdata(p, xmb, "")
                    End If

                    acBlkTblRec.AppendEntity(p)

                    trans.AddNewlyCreatedDBObject(p, True)
                    trans.Commit()
                End With

            End Using

        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the straight-line distance between A and B, rounded to a whole number. Example: (0,
    ''' 0) to (3, 4) gives sqrt(9 + 16) = 5.
    ''' </summary>
    Function DaiAB(xA As Double, yA As Double, xB As Double, yB As Double) As Double
        Dim dx As Double = xB - xA
        Dim dy As Double = yB - yA

        ' Rounding uses banker's rounding, so a distance of 2.5 returns 2 and 3.5 returns 4.
        ' Callers that round the result again get the same value.
        Return Math.Round(Math.Sqrt(dx * dx + dy * dy), 0)
    End Function

    ''' <summary>
    ''' Maps a bar diameter to a fixed value by exact match. Only 6, 8 and 10 have entries; any
    ''' other diameter, including 12 or a fractional value such as 8.5, returns 1000.
    ''' </summary>
    Function Moc(DK As Double) As Double
        Select Case DK
            Case 6
                Return 50
            Case 8
                Return 60
            Case 10
                Return 80
            Case Else
                Return 1000
        End Select
    End Function
    ''' <summary>
    ''' Draws a four-point bar TH.2 through the given offsets. Only the first segment's length is
    ''' recorded, as L2; DAI, L1 and L3 are left unset on the record.
    ''' </summary>
    Sub AddTH2_CoChai(ByVal x0 As Double, ByVal y0 As Double,
                ByVal x1 As Double, ByVal y1 As Double,
                ByVal x2 As Double, ByVal y2 As Double,
                ByVal x3 As Double, ByVal y3 As Double,
                ByVal x4 As Double, ByVal y4 As Double,
                 ByVal TENCK As String,
                 ByVal SLCK As Double,
                 ByVal SH As String,
                 ByVal DK As Double,
                 ByVal SL As Double,
                 Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                 (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim p As New Polyline
                With p
                    .SetDatabaseDefaults()
                    .AddVertexAt(0,
                                New Point2d(x1 + x0, y1 + y0),
                                0, 0, 0)
                    .AddVertexAt(1,
                                New Point2d(x2 + x0, y2 + y0),
                                0, 0, 0)
                    .AddVertexAt(2,
                                New Point2d(x3 + x0, y3 + y0),
                                0, 0, 0)
                    .AddVertexAt(3,
                                New Point2d(x4 + x0, y4 + y0),
                                0, 0, 0)
                    ' Vertex 3 is the endpoint, so these widths do not change the drawing; widths
                    ' were already 0 from AddVertexAt.
                    .SetStartWidthAt(3, 0)
                    .SetEndWidthAt(3, 0)

                    .Layer = LA_TC()

                    .Closed = False

                    ' Measured from the raw offsets, before x0 and y0 are added. Subtracting one
                    ' point from another cancels the common offset, so the length is the same
                    ' either way.
                    Dim DAI2 As Double = Math.Round(DaiAB(x1, y1, x2, y2), 0)


                    Dim steelinfor As New SteelInfor With {.Block = "TH.2", .L2 = DAI2,
                                                              .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                              .DK = DK,
                                                                    .SL1 = SL
                                                              }
                    If IsNN(steelinfor) Then
                        steelinfor.SaveTo(p)
                    End If
                    If IsNN(xmb) Then
                        'Add XDATA    Xdata          
                        AddXdata(p, xmb, "")
                    End If

                    acBlkTblRec.AppendEntity(p)

                    trans.AddNewlyCreatedDBObject(p, True)
                    trans.Commit()
                End With

            End Using

        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the six-vertex bar TH.6 and records the first segment's length as L2 and MOC as L1.
    ''' Inside this Sub the name MOC refers to the parameter, not the Moc function, because Visual
    ''' Basic names are case-insensitive and the parameter shadows the module member.
    ''' </summary>
    Sub AddTH6_CoChai(ByVal x0 As Double, ByVal y0 As Double,
                ByVal x1 As Double, ByVal y1 As Double,
                ByVal x2 As Double, ByVal y2 As Double,
                ByVal x3 As Double, ByVal y3 As Double,
                ByVal x4 As Double, ByVal y4 As Double,
                ByVal x5 As Double, ByVal y5 As Double,
                ByVal MOC As Double,
                 ByVal TENCK As String,
                 ByVal SLCK As Double,
                 ByVal SH As String,
                 ByVal DK As Double,
                 ByVal SL As Double,
                 Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' The document lock is held around the whole transaction and released after it ends,
            ' whether it commits or throws.
            Using Curs.Document.LockDocument

                Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                     (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


                    ' Applied to segment 3, running from vertex 3 to vertex 4. A negative bulge
                    ' makes that segment an arc turning clockwise.
                    Dim Bulge1 As Double = -0.41421123542850447
                    Dim p As New Polyline
                    With p
                        .SetDatabaseDefaults()

                        .AddVertexAt(0,
                                    New Point2d(x0 + x1, y0 + y1),
                                    0, 0, 0)

                        .AddVertexAt(1,
                                    New Point2d(x0 + x2, y0 + y2),
                                    0, 0, 0)
                        .AddVertexAt(2,
                                    New Point2d(x0 + x3, y0 + y3),
                                    0, 0, 0)

                        .AddVertexAt(3,
                                    New Point2d(x0 + x4, y0 + y4),
                                    0, 0, 0)
                        .AddVertexAt(4,
                                    New Point2d(x0 + x5, y0 + y5),
                                    0, 0, 0)
                        ' The last vertex takes its x from x4 plus MOC and its y from y5. When x5
                        ' equals x4, the final leg runs horizontally for MOC units to the right.
                        .AddVertexAt(5,
                                    New Point2d(x0 + x4 + MOC, y0 + y5),
                                    0, 0, 0)

                        .SetBulgeAt(3, Bulge1)
                        .SetStartWidthAt(5, 0)
                        .SetEndWidthAt(5, 0)

                        .Layer = LA_TC()

                        .Closed = False
                        ' Only the first straight segment is measured. The arc, the other legs and
                        ' a total DAI are not computed here.
                        Dim DAI2 As Double = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                        Dim thep As New Tao_Thep.SteelInfor With {.Block = "TH.6", .L1 = MOC, .L2 = DAI2,
                                                              .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                              .DK = DK,
                                                                    .SL1 = SL
                                                              }
                        If IsNN(thep) Then
                            thep.SaveTo(p)
                        End If
                        If IsNN(xmb) Then
                            'Add XDATA    Xdata          
                            AddXdata(p, xmb, "")
                        End If

                        acBlkTblRec.AppendEntity(p)

                        trans.AddNewlyCreatedDBObject(p, True)
                        trans.Commit()
                    End With

                End Using
            End Using

        Catch ex As Exception
            ' Unlike the other Subs, failures are written to the editor through EDs instead of a
            ' message box.
            EDs.WriteLine("Addpolyline thép L: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws bar TH.39 through four offset points and records each of its three segment lengths,
    ''' plus their sum, as L1, L2, L3 and DAI.
    ''' </summary>
    Sub AddTH39(ByVal x0 As Double, ByVal y0 As Double,
                ByVal x1 As Double, ByVal y1 As Double,
                ByVal x2 As Double, ByVal y2 As Double,
                ByVal x3 As Double, ByVal y3 As Double,
                ByVal x4 As Double, ByVal y4 As Double,
                 ByVal TENCK As String,
                 ByVal SLCK As Double,
                 ByVal SH As String,
                 ByVal DK As Double,
                 ByVal SL As Double,
                 Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' Holds the document lock for the duration of the transaction, as in AddTH6_CoChai.
            Using Curs.Document.LockDocument

                Dim doc As Document = Acap.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord = trans.GetObject _
                                     (acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


                    Dim p As New Polyline
                    With p
                        .SetDatabaseDefaults()


                        .AddVertexAt(0,
                                    New Point2d(x1 + x0, y1 + y0),
                                    0, 0, 0)

                        .AddVertexAt(1,
                                    New Point2d(x2 + x0, y2 + y0),
                                    0, 0, 0)
                        .AddVertexAt(2,
                                    New Point2d(x3 + x0, y3 + y0),
                                    0, 0, 0)

                        .AddVertexAt(3,
                                    New Point2d(x4 + x0, y4 + y0),
                                    0, 0, 0)

                        .SetStartWidthAt(3, 0)
                        .SetEndWidthAt(3, 0)

                        .Layer = LA_TC()
                        ' A fixed color index overrides the layer's color for this polyline only;
                        ' the other Subs leave the color at the database default.
                        .ColorIndex = 6
                        .Closed = False
                        Dim DAI1 As Double = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                        Dim DAI2 As Double = Math.Round(DaiAB(x2, y2, x3, y3), 0)
                        Dim DAI3 As Double = Math.Round(DaiAB(x3, y3, x4, y4), 0)
                        ' The total adds the already-rounded segments, so it can differ from
                        ' rounding the true sum. For example, three segments of 1.4 give 1 + 1 + 1
                        ' = 3, not 4.
                        Dim DAI12 As Double = DAI1 + DAI2 + DAI3

                        Dim thep As New Tao_Thep.SteelInfor With {.Block = "TH.39", .L1 = DAI1, .L2 = DAI2, .L3 = DAI3, .DAI = DAI12,
                                                              .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH,
                                                              .DK = DK,
                                                                    .SL1 = SL
                                                              }
                        If IsNN(thep) Then
                            thep.SaveTo(p)
                        End If
                        If IsNN(xmb) Then
                            'Add XDATA    Xdata          
                            AddXdata(p, xmb, "")
                        End If

                        acBlkTblRec.AppendEntity(p)

                        trans.AddNewlyCreatedDBObject(p, True)
                        trans.Commit()
                    End With

                End Using
            End Using

        Catch ex As Exception
            ' Reports with its own caption and text, separate from the messages used by the other
            ' Subs.
            MsgBox("Err TH39", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

End Module
