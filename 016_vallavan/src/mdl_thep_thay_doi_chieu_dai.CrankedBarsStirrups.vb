' Draws steel reinforcing bars as lightweight polylines in model space of the active drawing, and
' attaches bar data to each polyline. Every routine follows the same steps. It opens a transaction
' and shifts the local coordinates by the base point (x0, y0). It then adds vertices and sets the
' layer. Next it fills a SteelInfor record tagged "TH.9" or "TH.14", with lengths rounded by DaiAB
' where they are derived. Finally it saves that record and optional xdata named xmb onto the
' polyline, appends the polyline and commits. Only the TH.14 routines lock the document through
' Curs.Document before their transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports adDb = Autodesk.AutoCAD.DatabaseServices
Imports adGeo = Autodesk.AutoCAD.Geometry


Partial Module mdl_thep_thay_doi_chieu_dai

    ''' <summary>
    ''' Builds an eight-vertex bar through four points p1..p4, each shifted by (x0, y0). Vertex 0 is
    ''' p1+(25,25), and vertices 1 and 6 sit exactly on p1 and p4. Vertices 2 and 3 are p2 moved 25
    ''' down and 25 right. Vertices 4 and 5 are p3 moved 25 left and 25 down. Vertex 7 is
    ''' p4+(-25,25).
    ''' </summary>
    Sub AddTH9(x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                  x3 As Double, y3 As Double, x4 As Double, y4 As Double, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        ' The bulge sign sets which way the two arc segments turn: negative is clockwise in
        ' AutoCAD. AddTH9T uses the same magnitude with a positive sign.
        Dim args As Double = -0.41421123542850447
        ' This one distance sets both the short end tails and how far each arc starts and ends
        ' from the corner points p2 and p3.
        Dim offset As Double = 25

        Try

            Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' If anything throws before Commit, disposing the uncommitted transaction discards the
            ' new polyline, so no half-built entity reaches the drawing.
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pLine As New Polyline
                pLine.SetDatabaseDefaults()
                pLine.AddVertexAt(0, New Point2d(x1 + x0 + offset, y1 + y0 + offset), 0, 0, 0)
                pLine.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pLine.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0 - offset), 0, 0, 0)
                pLine.AddVertexAt(3, New Point2d(x2 + x0 + offset, y2 + y0), 0, 0, 0)
                pLine.AddVertexAt(4, New Point2d(x3 + x0 - offset, y3 + y0), 0, 0, 0)
                pLine.AddVertexAt(5, New Point2d(x3 + x0, y3 + y0 - offset), 0, 0, 0)
                pLine.AddVertexAt(6, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pLine.AddVertexAt(7, New Point2d(x4 + x0 - offset, y4 + y0 + offset), 0, 0, 0)
                ' Bulge is stored on the start vertex of a segment. Index 2 curves the segment
                ' from vertex 2 to 3, and index 4 curves the segment from 4 to 5. All other
                ' segments stay straight because every AddVertexAt call passed bulge 0.
                pLine.SetBulgeAt(2, args)
                pLine.SetBulgeAt(4, args)
                pLine.SetStartWidthAt(7, 0)
                pLine.SetEndWidthAt(7, 0)
                pLine.Layer = LA_TC()
                pLine.Closed = False
                Dim L1, L2, L3 As Double
                ' Lengths use the unshifted points, which gives the same result because moving
                ' both ends by (x0, y0) leaves their distance unchanged. Example: p1=(0,1000),
                ' p2=(0,0), p3=(2000,0), p4=(2000,1000) gives L1=1000, L2=2000, L3=1000.
                ' Math.Round with 0 digits uses banker's rounding, so 1000.5 becomes 1000.
                L1 = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                L2 = Math.Round(DaiAB(x2, y2, x3, y3), 0)
                L3 = Math.Round(DaiAB(x3, y3, x4, y4), 0)
                ' The total count multiplies components by bars per component, for example SLCK=3
                ' and SL=4 gives SLA=12. Unlike AddTH9_MOC, DAI is not filled in here.
                Dim oSteel As New SteelInfor With {.Block = "TH.9", .L1 = L1, .L2 = L2, .L3 = L3, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                ' The xdata is written under the application name in xmb with an empty value. A
                ' caller can pass another name to tag the bar differently from the default.
                If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                ' The entity must be appended to model space and then registered with the
                ' transaction before Commit, otherwise it is not saved with the transaction.
                btr.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)
                trans.Commit()
            End Using
        Catch ex As Exception
            ' Only a fixed message box is shown, and the exception text is not reported.
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same bar as AddTH9 flipped top to bottom. The tails and the arc end points move
    ''' up instead of down: vertex 0 is p1+(25,-25), vertex 2 is p2+(0,25), vertex 5 is p3+(0,25),
    ''' and vertex 7 is p4+(-25,-25). The bulge is positive, so both arcs turn the other way. The
    ''' stored block name is still "TH.9".
    ''' </summary>
    Sub AddTH9T(x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                 x3 As Double, y3 As Double, x4 As Double, y4 As Double, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim args As Double = 0.41421123542850447
        Dim offset As Double = 25
        Try
            Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pLine As New Polyline
                pLine.SetDatabaseDefaults()
                pLine.AddVertexAt(0, New Point2d(x1 + x0 + offset, y1 + y0 - offset), 0, 0, 0)
                pLine.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pLine.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0 + offset), 0, 0, 0)
                pLine.AddVertexAt(3, New Point2d(x2 + x0 + offset, y2 + y0), 0, 0, 0)
                pLine.AddVertexAt(4, New Point2d(x3 + x0 - offset, y3 + y0), 0, 0, 0)
                pLine.AddVertexAt(5, New Point2d(x3 + x0, y3 + y0 + offset), 0, 0, 0)
                pLine.AddVertexAt(6, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pLine.AddVertexAt(7, New Point2d(x4 + x0 - offset, y4 + y0 - offset), 0, 0, 0)
                pLine.SetBulgeAt(2, args)
                pLine.SetBulgeAt(4, args)
                pLine.SetStartWidthAt(7, 0)
                pLine.SetEndWidthAt(7, 0)
                pLine.Layer = LA_TC()
                pLine.Closed = False
                Dim L1, L2, L3 As Double
                ' The same rounding as AddTH9 applies, so both variants record identical lengths
                ' for identical input points.
                L1 = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                L2 = Math.Round(DaiAB(x2, y2, x3, y3), 0)
                L3 = Math.Round(DaiAB(x3, y3, x4, y4), 0)
                Dim oSteel As New SteelInfor With {.Block = "TH.9", .L1 = L1, .L2 = L2, .L3 = L3, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                btr.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)
                trans.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Builds a U-shaped bar from a straight base between point 1 and point 2, with two legs of
    ''' length MOC on the side named by ToB. The match on ToB is case-sensitive. Any value other
    ''' than "T", "B", "R" or "L" leaves every offset and the bulge at zero, so all eight vertices
    ''' land on (x0, y0).
    ''' </summary>
    Sub AddTH9_MOC(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal MOC As Double, ByVal ToB As String, ByVal Lay As String, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' A 20-unit inset sets the end tails and rounds the two base corners, unlike the
                ' fixed 25 used by AddTH9.
                Dim p As Double = 20

                Dim b1X As Double, b1Y As Double
                Dim b2X As Double, b2Y As Double
                Dim b3X As Double, b3Y As Double
                Dim b4X As Double, b4Y As Double
                Dim b5X As Double, b5Y As Double
                Dim b6X As Double, b6Y As Double
                Dim b7X As Double, b7Y As Double
                Dim b8X As Double, b8Y As Double
                Dim args As Double
                ' "T" uses a horizontal base at y1 running from x1 to x2, with the legs rising by
                ' MOC. Example: x1=0, y1=0, x2=1000, MOC=300 gives vertices (20,280), (0,300),
                ' (0,20), (20,0), (980,0), (1000,20), (1000,300), (980,280). Only y1 is used for
                ' the base, and y2 is ignored.
                If ToB = "T" Then
                    b1X = x1 + p
                    b1Y = y1 + MOC - p
                    b2X = x1
                    b2Y = y1 + MOC
                    b3X = b2X
                    b3Y = y1 + p
                    b4X = b1X
                    b4Y = y1
                    b5X = x2 - p
                    b5Y = b4Y
                    b6X = x2
                    b6Y = b3Y
                    b7X = b6X
                    b7Y = b2Y
                    b8X = b5X
                    b8Y = b1Y
                    args = 0.41421123542850447
                ElseIf ToB = "B" Then
                    b1X = x1 + p
                    b1Y = y1 - MOC + p
                    b2X = x1
                    b2Y = y1 - MOC
                    b3X = b2X
                    b3Y = y1 - p
                    b4X = b1X
                    b4Y = y1
                    b5X = x2 - p
                    b5Y = b4Y
                    b6X = x2
                    b6Y = b3Y
                    b7X = b6X
                    b7Y = b2Y
                    b8X = b5X
                    b8Y = b1Y
                    args = -0.41421123542850447
                ElseIf ToB = "R" Then
                    b1X = x1 + MOC - p
                    b1Y = y1 + p
                    b2X = x1 + MOC
                    b2Y = y1
                    b3X = x1 + p
                    b3Y = b2Y
                    b4X = x1
                    b4Y = b1Y
                    b5X = b4X
                    b5Y = y2 - p
                    b6X = b3X
                    b6Y = y2
                    b7X = b2X
                    b7Y = b6Y
                    b8X = b1X
                    b8Y = b5Y
                    args = -0.41421123542850447
                ElseIf ToB = "L" Then
                    b1X = x1 - MOC + p
                    b1Y = y1 + p
                    b2X = x1 - MOC
                    b2Y = y1
                    b3X = x1 - p
                    b3Y = b2Y
                    b4X = x1
                    b4Y = b1Y
                    b5X = b4X
                    b5Y = y2 - p
                    b6X = b3X
                    b6Y = y2
                    b7X = b2X
                    b7Y = b6Y
                    b8X = b1X
                    b8Y = b5Y
                    args = 0.41421123542850447
                End If
                Dim pLine As New Polyline
                pLine.SetDatabaseDefaults()
                pLine.AddVertexAt(0, New Point2d(x0 + b1X, y0 + b1Y), 0, 0, 0)
                pLine.AddVertexAt(1, New Point2d(x0 + b2X, y0 + b2Y), 0, 0, 0)
                pLine.AddVertexAt(2, New Point2d(x0 + b3X, y0 + b3Y), 0, 0, 0)
                pLine.AddVertexAt(3, New Point2d(x0 + b4X, y0 + b4Y), 0, 0, 0)
                pLine.AddVertexAt(4, New Point2d(x0 + b5X, y0 + b5Y), 0, 0, 0)
                pLine.AddVertexAt(5, New Point2d(x0 + b6X, y0 + b6Y), 0, 0, 0)
                pLine.AddVertexAt(6, New Point2d(x0 + b7X, y0 + b7Y), 0, 0, 0)
                pLine.AddVertexAt(7, New Point2d(x0 + b8X, y0 + b8Y), 0, 0, 0)
                ' The arcs sit on the segments 2 to 3 and 4 to 5, which are the two corners where
                ' the legs meet the base.
                pLine.SetBulgeAt(2, args)
                pLine.SetBulgeAt(4, args)
                pLine.SetStartWidthAt(7, 0)
                pLine.SetEndWidthAt(7, 0)
                ' The caller supplies the layer here, while the other routines pick it through
                ' LA_TC or LA_TD.
                pLine.Layer = Lay
                pLine.Closed = False

                Dim L1 As Double
                ' L1 is measured between both points, so a y2 that differs from y1 under "T" or
                ' "B" lengthens it even though the drawn base ignores y2.
                L1 = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                ' The total length adds both legs to the base, for example 300+1000+300=1600. MOC
                ' goes in unrounded while the base length L1 is rounded.
                Dim oSteel As New SteelInfor With {.Block = "TH.9", .L1 = MOC, .L2 = L1, .L3 = MOC, .DAI = MOC + L1 + MOC, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                btr.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)
                trans.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try
    End Sub
    'Vẽ đai
    Sub AddTH14Dai(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal L1 As Double, ByVal L2 As Double, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MC")
        ' Draws only a horizontal line of length L1 starting at (x0+x1, y0+y1). L2 is not drawn
        ' and is only recorded in the bar data.
        Try
            ' The document lock is held around the whole transaction, so the write can also happen
            ' when called from outside a command context, such as a modeless form.
            Using Curs.Document.LockDocument()
                Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim pLine As New Polyline
                    pLine.SetDatabaseDefaults()

                    pLine.AddVertexAt(0, New Point2d(x0 + x1, y0 + y1), 0, 0, 0)
                    pLine.AddVertexAt(1, New Point2d(x0 + x1 + L1, y0 + y1), 0, 0, 0)

                    ' Both vertices get zero width, so the line is drawn with no width.
                    For i As Integer = 0 To 1
                        pLine.SetStartWidthAt(i, 0)
                        pLine.SetEndWidthAt(i, 0)
                    Next

                    pLine.Layer = LA_TD()
                    pLine.Closed = False

                    ' M follows the bar diameter through exact Double comparisons: DK 6 gives 50,
                    ' 8 gives 60, and 10 gives 80. Any other diameter, such as 12 or 7.9, falls to
                    ' 100.
                    Dim M As Double
                    If DK = 6 Then
                        M = 50
                    ElseIf DK = 8 Then
                        M = 60
                    ElseIf DK = 10 Then
                        M = 80
                    Else
                        M = 100
                    End If

                    ' L1, L2 and M are stored under block "TH.14". The drawn line only reflects
                    ' L1.
                    Dim oSteel As New SteelInfor With {.Block = "TH.14", .L1 = L1, .L2 = L2, .M = M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                    If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                    btr.AppendEntity(pLine)
                    trans.AddNewlyCreatedDBObject(pLine, True)
                    trans.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Failures are reported through EDs with the exception text, not through a message box
            ' as in the TH.9 routines.
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the line between two arbitrary points instead of a fixed horizontal length. The stored
    ''' L1 is then measured from those points, and Khoangrai is recorded as A.
    ''' </summary>
    Sub AddTH14Dai_A(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal L2 As Double, ByVal Khoangrai As Double, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MC")
        Try

            Using Curs.Document.LockDocument()
                Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim pLine As New Polyline
                    pLine.SetDatabaseDefaults()

                    ' Both points are shifted by the same base point, so the drawn length equals
                    ' the distance computed for L1 below.
                    pLine.AddVertexAt(0, New Point2d(x0 + x1, y0 + y1), 0, 0, 0)
                    pLine.AddVertexAt(1, New Point2d(x0 + x2, y0 + y2), 0, 0, 0)

                    For i As Integer = 0 To 1
                        pLine.SetStartWidthAt(i, 0)
                        pLine.SetEndWidthAt(i, 0)
                    Next

                    pLine.Layer = LA_TD()
                    pLine.Closed = False

                    Dim M As Double
                    If DK = 6 Then
                        M = 50
                    ElseIf DK = 8 Then
                        M = 60
                    ElseIf DK = 10 Then
                        M = 80
                    Else
                        M = 100
                    End If

                    Dim L1 As Double
                    ' This is the rounded distance between the two unshifted points. Example:
                    ' (0,0) to (300,400) gives L1=500.
                    L1 = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                    ' A is the only field set here that AddTH14Dai and AddTH14DaiY leave unset.
                    Dim oSteel As New SteelInfor With {.Block = "TH.14", .A = Khoangrai, .L1 = L1, .L2 = L2, .M = M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                    If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                    btr.AppendEntity(pLine)
                    trans.AddNewlyCreatedDBObject(pLine, True)
                    trans.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a vertical line of length L2 going up from (x0+x1, y0+y1), the opposite of AddTH14Dai,
    ''' which draws L1 horizontally. Here L1 is only recorded in the data, and the default xmb
    ''' differs from AddTH14Dai.
    ''' </summary>
    Sub AddTH14DaiY(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal L1 As Double, ByVal L2 As Double, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MD")
        Try
            Using Curs.Document.LockDocument()
                Dim doc As Document = CadApp.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim pLine As New Polyline
                    pLine.SetDatabaseDefaults()

                    pLine.AddVertexAt(0, New Point2d(x0 + x1, y0 + y1), 0, 0, 0)
                    ' The second vertex shares the X coordinate of the first, so a negative L2
                    ' draws the line downward.
                    pLine.AddVertexAt(1, New Point2d(x0 + x1, y0 + y1 + L2), 0, 0, 0)

                    For i As Integer = 0 To 1
                        pLine.SetStartWidthAt(i, 0)
                        pLine.SetEndWidthAt(i, 0)
                    Next

                    pLine.Layer = LA_TD()
                    pLine.Closed = False
                    ' The diameter-to-M table is the same as in the other two TH.14 routines, so
                    ' all three must be changed together to keep them consistent.
                    Dim M As Double
                    If DK = 6 Then
                        M = 50
                    ElseIf DK = 8 Then
                        M = 60
                    ElseIf DK = 10 Then
                        M = 80
                    Else
                        M = 100
                    End If
                    Dim oSteel As New SteelInfor With {.Block = "TH.14", .L1 = L1, .L2 = L2, .M = M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If IsNN(oSteel) Then oSteel.SaveTo(pLine)
                    If IsNN(xmb) Then Xdatas.AddXdata(pLine, xmb, "")
                    btr.AppendEntity(pLine)
                    trans.AddNewlyCreatedDBObject(pLine, True)
                    trans.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub
End Module
