' Adds lightweight polylines to the model space of the active drawing. They come in three kinds:
' fixed-count vertex lists shifted by a base point, straight lines with a diagonal break symbol at
' their midpoint, and open hooked shapes whose two arcs use a fixed bulge. Each public Sub is
' self-contained: inside its own transaction it opens model space for write, builds one Polyline,
' sets its layer and, for some, widths, closure or extended data, then appends it, registers it
' and commits. No state is shared between the methods, so they can be called in any order, but
' each one needs an active document. Any exception is caught inside the method and reported only
' through a message box, so a failed call returns normally with nothing committed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl_ve
    ''' <summary>
    ''' Builds one polyline from eleven relative points, each shifted by (x0, y0), so a caller can
    ''' describe a shape around the origin and place it anywhere. Integer inputs put every vertex on
    ''' whole drawing units. daypoly sets the width of the last vertex's segment, KhepKin sets
    ''' closure, and rb is attached as extended data.
    ''' </summary>
    Public Sub AddPL11(ByVal x1 As Integer, ByVal y1 As Integer,
                ByVal x2 As Integer, ByVal y2 As Integer,
                ByVal x3 As Integer, ByVal y3 As Integer,
                ByVal x4 As Integer, ByVal y4 As Integer,
                ByVal x5 As Integer, ByVal y5 As Integer,
                ByVal x6 As Integer, ByVal y6 As Integer,
                ByVal x7 As Integer, ByVal y7 As Integer,
                ByVal x8 As Integer, ByVal y8 As Integer,
                ByVal x9 As Integer, ByVal y9 As Integer,
                ByVal x10 As Integer, ByVal y10 As Integer,
                ByVal x11 As Integer, ByVal y11 As Integer,
                ByVal lays As String, ByVal daypoly As Integer, ByVal KhepKin As Boolean, ByVal x0 As Integer, ByVal y0 As Integer, ByVal rb As ResultBuffer)
        Try
            ' MdiActiveDocument is read on every call, so the polyline goes into whichever drawing
            ' is active at that moment.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Everything below runs inside this transaction. If any step throws before Commit,
            ' leaving the Using block disposes the transaction uncommitted and the partly built
            ' entity is not kept.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                ' Model space is opened for write because AppendEntity modifies it; the block
                ' table is only read to look up that record.
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()
                ' The current drawing defaults are applied first, so the explicit Layer assignment
                ' below overrides just that property.
                acPoly.SetDatabaseDefaults()

                ' Vertices go in at consecutive indexes 0 to 10 with zero bulge and zero widths,
                ' so every segment is straight and thin until widths change below. Example: x1 =
                ' 5, y1 = -3 with base (100, 200) gives vertex (105, 197).
                acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                acPoly.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                acPoly.AddVertexAt(7, New Point2d(x8 + x0, y8 + y0), 0, 0, 0)
                acPoly.AddVertexAt(8, New Point2d(x9 + x0, y9 + y0), 0, 0, 0)
                acPoly.AddVertexAt(9, New Point2d(x10 + x0, y10 + y0), 0, 0, 0)
                acPoly.AddVertexAt(10, New Point2d(x11 + x0, y11 + y0), 0, 0, 0)

                ' Only vertex 10 gets width daypoly. A vertex's widths apply to the segment that
                ' starts there, and from the last vertex that segment is the closing one back to
                ' vertex 0, which exists only when KhepKin is True.
                acPoly.SetStartWidthAt(10, daypoly)
                acPoly.SetEndWidthAt(10, daypoly)

                acPoly.Layer = lays
                acPoly.Closed = KhepKin

                ' Assigning XData needs every application name in rb to be registered in the
                ' drawing already. Otherwise the assignment throws, the catch below reports it,
                ' and nothing is committed.
                acPoly.XData = rb

                acBlkTblRec.AppendEntity(acPoly)
                ' The new entity is registered with the transaction after appending it so that
                ' Commit writes it to the drawing.
                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The exception detail is neither shown nor rethrown, so the caller cannot tell that
            ' the polyline was not added.
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as AddPL11, but with twenty-one relative points at vertex indexes 0 to 20.
    ''' </summary>
    Public Sub AddPL21(ByVal x1 As Integer, ByVal y1 As Integer,
            ByVal x2 As Integer, ByVal y2 As Integer,
            ByVal x3 As Integer, ByVal y3 As Integer,
            ByVal x4 As Integer, ByVal y4 As Integer,
            ByVal x5 As Integer, ByVal y5 As Integer,
            ByVal x6 As Integer, ByVal y6 As Integer,
            ByVal x7 As Integer, ByVal y7 As Integer,
            ByVal x8 As Integer, ByVal y8 As Integer,
            ByVal x9 As Integer, ByVal y9 As Integer,
            ByVal x10 As Integer, ByVal y10 As Integer,
            ByVal x11 As Integer, ByVal y11 As Integer,
            ByVal x12 As Integer, ByVal y12 As Integer,
            ByVal x13 As Integer, ByVal y13 As Integer,
            ByVal x14 As Integer, ByVal y14 As Integer,
            ByVal x15 As Integer, ByVal y15 As Integer,
            ByVal x16 As Integer, ByVal y16 As Integer,
            ByVal x17 As Integer, ByVal y17 As Integer,
            ByVal x18 As Integer, ByVal y18 As Integer,
            ByVal x19 As Integer, ByVal y19 As Integer,
            ByVal x20 As Integer, ByVal y20 As Integer,
            ByVal x21 As Integer, ByVal y21 As Integer,
            ByVal lays As String, ByVal daypoly As Integer, ByVal KhepKin As Boolean, ByVal x0 As Integer, ByVal y0 As Integer, ByVal rb As ResultBuffer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()
                acPoly.SetDatabaseDefaults()

                acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                acPoly.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                acPoly.AddVertexAt(7, New Point2d(x8 + x0, y8 + y0), 0, 0, 0)
                acPoly.AddVertexAt(8, New Point2d(x9 + x0, y9 + y0), 0, 0, 0)
                acPoly.AddVertexAt(9, New Point2d(x10 + x0, y10 + y0), 0, 0, 0)
                acPoly.AddVertexAt(10, New Point2d(x11 + x0, y11 + y0), 0, 0, 0)
                acPoly.AddVertexAt(11, New Point2d(x12 + x0, y12 + y0), 0, 0, 0)
                acPoly.AddVertexAt(12, New Point2d(x13 + x0, y13 + y0), 0, 0, 0)
                acPoly.AddVertexAt(13, New Point2d(x14 + x0, y14 + y0), 0, 0, 0)
                acPoly.AddVertexAt(14, New Point2d(x15 + x0, y15 + y0), 0, 0, 0)
                acPoly.AddVertexAt(15, New Point2d(x16 + x0, y16 + y0), 0, 0, 0)
                acPoly.AddVertexAt(16, New Point2d(x17 + x0, y17 + y0), 0, 0, 0)
                acPoly.AddVertexAt(17, New Point2d(x18 + x0, y18 + y0), 0, 0, 0)
                acPoly.AddVertexAt(18, New Point2d(x19 + x0, y19 + y0), 0, 0, 0)
                acPoly.AddVertexAt(19, New Point2d(x20 + x0, y20 + y0), 0, 0, 0)
                acPoly.AddVertexAt(20, New Point2d(x21 + x0, y21 + y0), 0, 0, 0)

                ' As in AddPL11, width goes only on the last vertex, index 20, so it affects only
                ' the closing segment drawn when KhepKin is True.
                acPoly.SetStartWidthAt(20, daypoly)
                acPoly.SetEndWidthAt(20, daypoly)

                acPoly.Layer = lays
                acPoly.Closed = KhepKin

                ' rb is attached as given, so its application names must already be registered for
                ' the commit to happen.
                acPoly.XData = rb

                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Seven-point variant of the same builder with no extended data parameter, so the polyline
    ''' carries only geometry, layer, closure and the last vertex's width.
    ''' </summary>
    Public Sub AddPL7(ByVal x1 As Integer, ByVal y1 As Integer,
                ByVal x2 As Integer, ByVal y2 As Integer,
                ByVal x3 As Integer, ByVal y3 As Integer,
                ByVal x4 As Integer, ByVal y4 As Integer,
                ByVal x5 As Integer, ByVal y5 As Integer,
                ByVal x6 As Integer, ByVal y6 As Integer,
                ByVal x7 As Integer, ByVal y7 As Integer,
                ByVal lays As String, ByVal daypoly As Integer, ByVal KhepKin As Boolean, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()

                acPoly.SetDatabaseDefaults()

                acPoly.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                acPoly.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)

                ' Index 6 is the last vertex here, so daypoly again reaches only the closing
                ' segment.
                acPoly.SetStartWidthAt(6, daypoly)
                acPoly.SetEndWidthAt(6, daypoly)

                acPoly.Layer = lays
                acPoly.Closed = KhepKin

                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a vertical line at x1 from y1 - a to y2 + a with a break symbol at the midpoint of y1
    ''' and y2. At the break the line steps left by a, runs diagonally to a right of the line, and
    ''' steps back. Double parameters keep fractional positions.
    ''' </summary>
    Public Sub NetCatY(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal a As Double, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()

                acPoly.SetDatabaseDefaults()

                ' Example with x1 = 0, y1 = 0, y2 = 100, a = 5 and base (0, 0): the midpoint is 50
                ' and the vertices are (0, -5), (0, 45), (-5, 45), (5, 55), (0, 55), (0, 105). The
                ' segment from vertex 2 to 3 is the break stroke, and both ends overshoot by a
                ' when y2 is above y1.
                acPoly.AddVertexAt(0, New Point2d(x1 + x0, (y1 - a) + y0), 0, 0, 0)
                ' The / operator yields a Double, so a sum such as y1 + y2 = 101 puts the midpoint
                ' at 50.5 rather than a truncated value.
                acPoly.AddVertexAt(1, New Point2d(x1 + x0, ((y1 + y2) / 2 - a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d((x1 - a) + x0, ((y1 + y2) / 2 - a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d((x1 + a) + x0, ((y1 + y2) / 2 + a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x1 + x0, ((y1 + y2) / 2 + a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x1 + x0, (y2 + a) + y0), 0, 0, 0)
                ' Zero width on the last vertex matches the zero widths from AddVertexAt, and the
                ' polyline stays open, so no closing segment is drawn.
                acPoly.SetStartWidthAt(5, 0)
                acPoly.SetEndWidthAt(5, 0)

                acPoly.Layer = lays

                acBlkTblRec.AppendEntity(acPoly)

                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Horizontal counterpart of NetCatY: the line runs along y1 from x1 - a to x2 + a with the
    ''' break symbol at the midpoint of x1 and x2. At the break it steps up by a, crosses diagonally
    ''' to a below the line, and returns.
    ''' </summary>
    Public Sub NetCatX(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal a As Double, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()

                acPoly.SetDatabaseDefaults()

                ' Example with x1 = 0, x2 = 100, y1 = y2 = 0 and a = 5: the vertices are (-5, 0),
                ' (45, 0), (45, 5), (55, -5), (55, 0), (105, 0). Only the final vertex takes its
                ' height from y2, so when y2 differs from y1 the last segment slopes.
                acPoly.AddVertexAt(0, New Point2d((x1 - a) + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(((x1 + x2) / 2 - a) + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(((x1 + x2) / 2 - a) + x0, (y1 + a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(((x1 + x2) / 2 + a) + x0, (y1 - a) + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(((x1 + x2) / 2 + a) + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d((x2 + a) + x0, y2 + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(5, 0)
                acPoly.SetEndWidthAt(5, 0)

                acPoly.Layer = lays

                acBlkTblRec.AppendEntity(acPoly)

                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Draws an open six-vertex shape between two upper corners (x1, y1) and (x2, y2). A straight
    ''' run is inset by Lopbv, and at each end an arc turns down into a short angled leg. The
    ''' offsets 15, 40, 2, 25 and 10 are fixed drawing units; VeDaiMOCTL is the scaled form.
    ''' </summary>
    Public Sub VeDaiMOC(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal Lopbv As Double, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()
                acPoly.SetDatabaseDefaults()
                ' Example with x1 = 0, y1 = 300, x2 = 200, y2 = 300, Lopbv = 25 and base (0, 0):
                ' the vertices are (40, 235), (27, 250), (35, 275), (165, 275), (173, 250), (160,
                ' 235). The run from vertex 2 to 3 sits 25 below the corners and 35 in from each
                ' side.
                acPoly.AddVertexAt(0, New Point2d(x1 + Lopbv + 15 + x0, (y1 - 40) - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x1 + Lopbv + 2 + x0, (y1 - 25) - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x1 + Lopbv + 10 + x0, y1 - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x2 - Lopbv - 10 + x0, y2 - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x2 - Lopbv - 2 + x0, (y2 - 25) - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x2 - Lopbv - 15 + x0, (y2 - 40) - Lopbv + y0), 0, 0, 0)

                ' Lopbv cancels out of this expression, so the bulge is about -0.4142 for any
                ' nonzero value. Because a bulge is the tangent of a quarter of the arc angle,
                ' segments 1 to 2 and 3 to 4 become arcs of roughly 90 degrees, and the negative
                ' sign makes them clockwise. A Lopbv of 0 turns the expression into 0/0, which is
                ' NaN in Double arithmetic.
                acPoly.SetBulgeAt(1, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
                acPoly.SetBulgeAt(3, -(Lopbv / 3.4142) / (Lopbv / 1.4142))

                ' Unlike the AddPL builders, every vertex gets daypoly as both start and end
                ' width, so the whole shape, arcs included, is drawn at one width.
                For i As Integer = 0 To 5
                    acPoly.SetStartWidthAt(i, daypoly)
                    acPoly.SetEndWidthAt(i, daypoly)
                Next

                acPoly.Layer = lays
                ' Kept open so the two leg ends at vertices 0 and 5 are not joined.
                acPoly.Closed = False

                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Same shape as VeDaiMOC, but the fixed hook offsets are multiplied by tyle while Lopbv and
    ''' the base point are not, so tyle = 1 reproduces VeDaiMOC exactly.
    ''' </summary>
    Public Sub VeDaiMOCTL(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal Lopbv As Double, ByVal tyle As Double, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                'Add the Polyline to the model space and the transaction.
                Dim acPoly As New Polyline()

                acPoly.SetDatabaseDefaults()

                ' Example with tyle = 2 and x1 = 0, y1 = 300, Lopbv = 25: vertex 0 becomes (0 + 25
                ' + 30, 300 - 80 - 25) = (55, 195) and vertex 2 becomes (45, 275). The hook grows
                ' while the inset from the corner stays 25.
                acPoly.AddVertexAt(0, New Point2d(x1 + Lopbv + 15 * tyle + x0, y1 - 40 * tyle - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x1 + Lopbv + 2 * tyle + x0, y1 - 25 * tyle - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x1 + Lopbv + 10 * tyle + x0, y1 - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x2 - Lopbv - 10 * tyle + x0, y2 - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(4, New Point2d(x2 - Lopbv - 2 * tyle + x0, y2 - 25 * tyle - Lopbv + y0), 0, 0, 0)
                acPoly.AddVertexAt(5, New Point2d(x2 - Lopbv - 15 * tyle + x0, y2 - 40 * tyle - Lopbv + y0), 0, 0, 0)

                ' The bulge does not involve tyle, so the arcs stay near 90 degrees at any scale;
                ' only their chord length changes with the scaled vertex positions.
                acPoly.SetBulgeAt(1, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
                acPoly.SetBulgeAt(3, -(Lopbv / 3.4142) / (Lopbv / 1.4142))

                For i As Integer = 0 To 5
                    acPoly.SetStartWidthAt(i, daypoly)
                    acPoly.SetEndWidthAt(i, daypoly)
                Next

                acPoly.Layer = lays
                acPoly.Closed = False

                acBlkTblRec.AppendEntity(acPoly)

                acTrans.AddNewlyCreatedDBObject(acPoly, True)

                ' Save the new object to the database
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

End Module
