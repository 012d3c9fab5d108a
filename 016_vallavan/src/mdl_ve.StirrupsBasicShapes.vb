' Adds single drawing entities to model space of the active AutoCAD document: rounded stirrup
' outlines, rectangles, open four- and six-vertex polylines, lines, a three-point leader, circles
' and centred text. Each method runs on its own: it starts a transaction, opens the block table
' for read and model space for write, builds one entity, applies database defaults and a layer,
' appends it, registers it with the transaction and commits. Several methods shift every vertex by
' an (x0, y0) offset, and some take a document lock around the transaction. Most report failures
' through EDs.WriteLine, but hinh_vuong and Add_Text_M_SMText_LT_with_Height_Rotation1 let
' exceptions reach the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module mdl_ve

    ''' <summary>
    ''' Draws one closed stirrup outline inside the rectangle (x1,y1)-(x3,y3). The outline is inset
    ''' by Lopbv on every side, moved by (x0,y0), and its four corners are rounded with a fixed
    ''' radius. For the straight sides to keep a positive length, each side of the rectangle must be
    ''' longer than 2*(Lopbv+25). Any failure is only written as a message, and nothing is
    ''' committed.
    ''' </summary>
    Public Sub VeDaiHCN(ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal lays As String, daypoly As Double, ByVal Lopbv As Double, ByVal x0 As Double, y0 As Double)
        Try
            ' The document lock is held for the whole transaction, so the model space write
            ' happens while the document is locked.
            Using acLckDoc As DocumentLock = Curs.Document.LockDocument()
                Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' This is the corner radius in drawing units. The value is fixed here, and
                    ' callers cannot change it.
                    Dim C_d1 As Double = 25

                    Dim acPoly As New Polyline()
                    acPoly.SetDatabaseDefaults()

                    ' The eight vertices run clockwise. They start at the bottom of the left side,
                    ' go up, across the top, down the right side and back along the bottom.
                    ' Example with x1=0, y1=0, x3=300, y3=500, Lopbv=30 and x0=y0=0: (30,55),
                    ' (30,445), (55,470), (245,470), (270,445), (270,55), (245,30), (55,30).
                    acPoly.AddVertexAt(0, New Point2d(x1 + Lopbv + x0, y1 + Lopbv + C_d1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(1, New Point2d(x1 + Lopbv + x0, y3 - Lopbv - C_d1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(2, New Point2d(x1 + Lopbv + C_d1 + x0, y3 - Lopbv + y0), 0, 0, 0)
                    acPoly.AddVertexAt(3, New Point2d(x3 - Lopbv - C_d1 + x0, y3 - Lopbv + y0), 0, 0, 0)
                    acPoly.AddVertexAt(4, New Point2d(x3 - Lopbv + x0, y3 - Lopbv - C_d1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(5, New Point2d(x3 - Lopbv + x0, y1 + Lopbv + C_d1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(6, New Point2d(x3 - Lopbv - C_d1 + x0, y1 + Lopbv + y0), 0, 0, 0)
                    acPoly.AddVertexAt(7, New Point2d(x1 + Lopbv + C_d1 + x0, y1 + Lopbv + y0), 0, 0, 0)

                    ' Bulge is tan(angle/4). Here C_d1 cancels out, so the value is
                    ' -1.4142/3.4142, about -0.4142 = -tan(22.5°), which gives a 90° clockwise
                    ' arc. Segments 1, 3, 5 and 7 are the short diagonal corner segments. With the
                    ' example numbers, the arc from (30,445) to (55,470) is centred at (55,445)
                    ' with radius 25, so it rounds the corner outward.
                    acPoly.SetBulgeAt(1, -(C_d1 / 3.4142) / (C_d1 / 1.4142))
                    acPoly.SetBulgeAt(3, -(C_d1 / 3.4142) / (C_d1 / 1.4142))
                    acPoly.SetBulgeAt(5, -(C_d1 / 3.4142) / (C_d1 / 1.4142))
                    acPoly.SetBulgeAt(7, -(C_d1 / 3.4142) / (C_d1 / 1.4142))

                    ' Every segment gets the same constant width daypoly, including segment 7,
                    ' which closes the outline.
                    For i As Integer = 0 To 7
                        acPoly.SetStartWidthAt(i, daypoly)
                        acPoly.SetEndWidthAt(i, daypoly)
                    Next

                    acPoly.Layer = lays

                    ' Closing adds the segment from vertex 7 back to vertex 0. The bulge set on
                    ' index 7 needs that segment, so without it the bottom-left corner would be
                    ' missing.
                    acPoly.Closed = True

                    acBlkTblRec.AppendEntity(acPoly)

                    acTrans.AddNewlyCreatedDBObject(acPoly, True)

                    ' If the transaction is disposed without committing, it aborts, and the new
                    ' polyline is discarded.
                    acTrans.Commit()

                End Using

            End Using
        Catch ex As Exception
            ' The exception stops here. The caller gets no sign of failure apart from this
            ' message.
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a closed rectangle with corners (x1,y1) and (x3,y3), moved by (x0,y0). The vertices go
    ''' up the x1 side, across to x3 and down. There is no document lock and no error handler, so
    ''' any exception reaches the caller.
    ''' </summary>
    Public Sub hinh_vuong(ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal lays As String, ByVal daypoly As Double,
                          ByVal x0 As Double, ByVal y0 As Double)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim acPline1 As New Polyline
            acPline1.SetDatabaseDefaults()
            acPline1.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            acPline1.AddVertexAt(1, New Point2d(x1 + x0, y3 + y0), 0, 0, 0)
            acPline1.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
            acPline1.AddVertexAt(3, New Point2d(x3 + x0, y1 + y0), 0, 0, 0)
            ' All four segments, including the closing one, get the constant width daypoly.
            For i As Integer = 0 To 3
                acPline1.SetStartWidthAt(i, daypoly)
                acPline1.SetEndWidthAt(i, daypoly)
            Next
            acPline1.Layer = lays

            acPline1.Closed = True
            acBlkTblRec.AppendEntity(acPline1)

            acTrans.AddNewlyCreatedDBObject(acPline1, True)
            acTrans.Commit()

        End Using
    End Sub

    ''' <summary>
    ''' Adds one line of single-line text centred on (X,Y). The Decimal inputs are converted to
    ''' Double. There is no error handler, so failures reach the caller.
    ''' </summary>
    Public Sub Add_Text_M_SMText_LT_with_Height_Rotation1(ByVal X As Decimal, ByVal Y As Decimal,
                                    ByVal tText As String, ByVal Text_H As Decimal, ByVal Rote As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable
            acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acDBText As New DBText()
            acDBText.SetDatabaseDefaults()

            ' With a centred horizontal mode, the text is placed by AlignmentPoint and not by
            ' Position. This is why only AlignmentPoint is set.
            acDBText.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
            acDBText.AlignmentPoint = New Point3d(Convert.ToDouble(X), Convert.ToDouble(Y), 0)
            ' DBText.Rotation is measured in radians, so Rote must be passed in radians.
            acDBText.Rotation = Convert.ToDouble(Rote)
            ' The text style table indexer throws if no style named SYS_TEXTSTYLE_SXC exists.
            ' Nothing here catches that exception.
            SET_TEXT_STYLE(acDBText, acTextStyleTbl(SYS_TEXTSTYLE_SXC))
            acDBText.Height = Convert.ToDouble(Text_H)
            acDBText.TextString = tText
            ' A width factor of 0.75 narrows each glyph to three quarters of the style's normal
            ' width.
            acDBText.WidthFactor = 0.75
            acDBText.Layer = LA_TEXT()

            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)
            acTrans.Commit()
        End Using
    End Sub

    '=================================================================================================
    Public Sub Ve_PL_bon_diem(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer,
                                               ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer,
                                               ByVal lays As String, daypoly As Integer, ByVal x0 As Integer, y0 As Integer)
        ' Draws an open polyline through four integer points, each moved by (x0,y0), with constant
        ' width daypoly. Because Closed is never set, only three segments are drawn. Any failure
        ' is written as a message and the entity is not committed.
        Try
            Using acLckDoc As DocumentLock = Curs.Document.LockDocument()
                Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim acPoly As New Polyline()
                    acPoly.SetDatabaseDefaults()
                    acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                    For i As Integer = 0 To 3
                        acPoly.SetStartWidthAt(i, daypoly)
                        acPoly.SetEndWidthAt(i, daypoly)
                    Next

                    acPoly.Layer = lays
                    acBlkTblRec.AppendEntity(acPoly)
                    acTrans.AddNewlyCreatedDBObject(acPoly, True)

                    acTrans.Commit()
                End Using

            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline: " & ex.Message, "")
        End Try
    End Sub
    ' Lênh vẽ đường thẳng 
    Public Sub Addline(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String)

        ' A failing statement jumps to the handler at the end, which writes the message; nothing
        ' is committed.
        On Error GoTo LoiAddline
        ' Unlike most methods here, no (x0,y0) offset is applied and no document lock is taken.
        ' The endpoints are used exactly as given.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acLine As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            acLine.SetDatabaseDefaults()

            acLine.Layer = lays

            acBlkTblRec.AppendEntity(acLine)

            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acTrans.Commit()

        End Using

        ' This exit keeps a successful run from falling through into the error handler below.
        Exit Sub
LoiAddline:
        ' Err.Description holds the message of whichever statement failed after the On Error line.
        EDs.WriteLine("Addline: " & Err.Description, "")
    End Sub
    '=============================================================================
    '=============================================================================
    Public Sub AddLeader3(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal LayerStyle As String)
        ' Adds a three-vertex leader from (x1,y1) through (x2,y2) to (x3,y3), with an arrowhead at
        ' the first vertex. The layer comes from LA_DIM() and not from LayerStyle. Failures are
        ' written as a message.
        Try
            Using acLckDoc As DocumentLock = Curs.Document.LockDocument()
                Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim acDimStyleTbl As DimStyleTable
                    acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                    Dim acLeader As New Leader()
                    acLeader.SetDatabaseDefaults()
                    ' The vertex order matters, because the arrowhead is drawn at the first
                    ' appended vertex.
                    acLeader.AppendVertex(New Point3d(x1, y1, 0))
                    acLeader.AppendVertex(New Point3d(x2, y2, 0))
                    acLeader.AppendVertex(New Point3d(x3, y3, 0))
                    acLeader.HasArrowHead = True
                    acLeader.DimensionStyle = acCurDb.Dimstyle
                    ' This assignment replaces the one just above. SDIM25 must exist in the
                    ' dimension style table, or the indexer throws and the Catch drops the
                    ' whole leader.
                    acLeader.DimensionStyle = acDimStyleTbl("SDIM25")

                    acLeader.Layer = LA_DIM()

                    acBlkTblRec.AppendEntity(acLeader)

                    acTrans.AddNewlyCreatedDBObject(acLeader, True)

                    acTrans.Commit()

                End Using

            End Using
        Catch ex As Exception
            EDs.WriteLine("AddLeader3: " & ex.Message, "")
        End Try

    End Sub
    '=================================================================================================
    Public Sub AddCircle(ByVal x1 As Integer, ByVal y1 As Integer, ByVal BanKinh As Integer, ByVal LayerStyle As String)
        ' Failures are caught and a message is written, and the exception goes no further.
        Try
            ' Draws a circle from integer centre and radius values, so fractional sizes cannot be
            ' passed. No offset is applied and no document lock is taken.
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acCircle As New Circle()
                acCircle.SetDatabaseDefaults()

                acCircle.Center = New Point3d(x1, y1, 0)
                acCircle.Radius = BanKinh
                acCircle.Layer = LayerStyle

                acBlkTblRec.AppendEntity(acCircle)

                acTrans.AddNewlyCreatedDBObject(acCircle, True)

                acTrans.Commit()
            End Using
        Catch ex As Exception
            EDs.WriteLine("AddCircle: " & ex.Message, "")
        End Try
    End Sub
    '=================================================================================================
    Public Sub AddPolylinethep3canh1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer,
                                               ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer,
                                               ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer,
                                               ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal x0 As Integer, y0 As Integer)
        ' Draws an open six-vertex polyline through integer points, each moved by (x0,y0).
        ' Segments 1 and 3 are arcs and the other segments are straight. Here the database is read
        ' before the document lock is taken. Failures are only written as a message.
        Try
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

            Dim acCurDb As Database = acDoc.Database
            Using acLckDoc As DocumentLock = Curs.Document.LockDocument()
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim acPoly As New Polyline()
                    acPoly.SetDatabaseDefaults()
                    acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                    acPoly.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                    ' Bulge cong applies to the segments from vertex 1 to 2 and from vertex 3 to
                    ' 4. Its value is tan(angle/4), and a positive value turns counterclockwise.
                    ' For example, cong=0.4142 gives a 90° counterclockwise arc, and cong=0 leaves
                    ' the segment straight.
                    acPoly.SetBulgeAt(1, cong)
                    acPoly.SetBulgeAt(3, cong)
                    ' Width daypoly is set on all six vertices. For an open polyline, the width
                    ' stored at the last vertex has no following segment to draw.
                    For i As Integer = 0 To 5
                        acPoly.SetStartWidthAt(i, daypoly)
                        acPoly.SetEndWidthAt(i, daypoly)
                    Next

                    acPoly.Layer = lays

                    acBlkTblRec.AppendEntity(acPoly)

                    acTrans.AddNewlyCreatedDBObject(acPoly, True)

                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline thép mặt cắt dọc: " & ex.Message, "")
        End Try
    End Sub
    '=================================================================================================
    Public Sub Polyline4_BT(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer,
                                               ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer,
                                               ByVal lays As String, daypoly As Integer)

        ' Draws an open four-vertex polyline at absolute integer coordinates, with no offset and
        ' no document lock. Any failing statement jumps to the handler at the end, and nothing is
        ' committed.
        On Error GoTo LoiPolyline4
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As New Polyline()
            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            For i As Integer = 0 To 3
                acPoly.SetStartWidthAt(i, daypoly)
                acPoly.SetEndWidthAt(i, daypoly)
            Next

            acPoly.Layer = lays

            acBlkTblRec.AppendEntity(acPoly)

            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using
        ' This exit keeps a successful run from reaching the handler below, so no message is
        ' written after a committed polyline.
        Exit Sub
LoiPolyline4:
        EDs.WriteLine("Polyline4_BT: " & Err.Description, "")
    End Sub
    '=================================================================================================

End Module
