' Draws annotation symbols into the model space of the active AutoCAD drawing. Each public Sub
' builds one fixed figure of strokes, a circle and two single-line texts around an anchor point,
' and every size comes from the integer tyle. The first nine Subs take Integer coordinates and
' share one scheme. They differ in where the stroke runs (straight left or right, raised with a
' vertical drop, or bent into an L up or down) and on which side the circle ends up. The last Sub
' draws a Leader entity whose height and length the caller gives. Each Sub reads the active
' document, opens its own transactions, appends new entities and commits, keeping no state between
' calls, so they can be called in any order; every Sub looks up the text style STEXT, and every
' failure ends in a message box instead of an exception reaching the caller.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Members of a Module are Shared, so callers use these Subs without creating anything. In every
''' Sub, (x0, y0) is added to each computed point and so shifts the whole figure, while (x1, y1) is
''' the anchor all offsets are measured from. Layline receives every stroke and circle, and Laytext
''' receives every text.
''' </summary>
Module KH_TyLe_Be3D
    ''' <summary>
    ''' Straight figure running left; offsets below are in units of KC1. A horizontal line starts 25
    ''' units right of the anchor and ends 550 units left of it, a 45-degree tick crosses the
    ''' anchor, and a circle sits at the far end. The text is written above the line and stt inside
    ''' the circle. With tyle = 100, KC1 = 2.5: the line spans x1+62.5 to x1-1375, and the circle is
    ''' centred at x1-1625 with radius 250, so its right rim lands at x1-1375, exactly on the line
    ''' end.
    ''' </summary>
    Public Sub KHT_1_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            ' KC1 is the length unit of the figure: every offset below is a multiple of it, so
            ' doubling tyle doubles the whole drawing about the anchor. Text height is 2.5 * tyle,
            ' which equals 100 * KC1, the circle radius, so glyphs and circle keep the same
            ' proportion at any tyle.
            KC1 = tyle * 0.025
            ' When no drawing is open, MdiActiveDocument is Nothing and reading Database on the
            ' next line throws; the Catch at the end then reports it like any other failure.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' trAll is the outer transaction around both inner ones. Work committed by an inner
            ' transaction becomes permanent only when trAll commits. If an exception leaves this
            ' block earlier, Using disposes trAll uncommitted, which aborts it and leaves the
            ' drawing as it was.
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                ' AppendEntity changes model space, so its record is opened ForWrite; the block
                ' table is only read, to find model space's ObjectId.
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + 25 * KC1 + x0, y1 + y0, 0), New Point3d(x1 - 550 * KC1 + x0, y1 + y0, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ' SetDatabaseDefaults first gives ln the current layer, colour and linetype, and
                ' this assignment then replaces the layer so the caller's Layline wins. Setting a
                ' layer name that is not in the drawing throws, which also ends in the Catch.
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                ' AddNewlyCreatedDBObject hands the new entity to tr, so it is committed or
                ' discarded together with tr and trAll; AppendEntity alone only places it in model
                ' space.
                tr.AddNewlyCreatedDBObject(ln, True)
                ' The tick runs from (+20, +20) to (-20, -20) units, a 45-degree stroke whose
                ' midpoint is the anchor itself. At tyle = 100 each leg is 100 drawing units, so
                ' the tick is about 141 units long.
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + 20 * KC1 + y0, 0), New Point3d(x1 - 20 * KC1 + x0, y1 - 20 * KC1 + y0, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                ' A centre 650 units out with radius 100 puts the near rim at 550 units, the same
                ' point where ln ends, so line and circle meet without a gap or overlap. Every
                ' straight figure in this module keeps this 650/100/550 relation.
                XEM.Center = New Point3d(x1 - 650 * KC1 + x0, y1 + y0, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                ' The geometry is committed on its own, before the text, inside the outer
                ' transaction. If the text transaction below throws, the outer one is not
                ' committed, so the line, tick and circle are rolled back as well.
                tr.Commit()
            End Using

            ' The texts get their own inner transaction. It again opens model space for writing
            ' and also opens the text style table, read only, so STEXT can be looked up by name.
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' DBText defaults to left-baseline alignment, so Position is the left end of the
                ' baseline and the string grows rightward toward the anchor. Starting 530 units
                ' left keeps the text over the line, 20 units in from the circle rim at 550 and 20
                ' units above ln. At tyle = 100 this is (x1-1325, y1+50).
                acDBText.Position = New Point3d(x1 - 530 * KC1 + x0, y1 + 20 * KC1 + y0, 0)
                ' The STEXT lookup throws if the drawing has no text style of that name. Control
                ' then jumps to the Catch, and the geometry from the first transaction is rolled
                ' back with the outer transaction.
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                ' WidthFactor 0.7 draws each glyph at 70 percent of its normal width, so a string
                ' takes less of the line's length. Rotation 0 keeps both texts horizontal,
                ' parallel to ln.
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                ' stt's baseline starts 25 units left of the circle centre and 50 units below it.
                ' Since the text is 100 units tall, it reaches about 50 units above the centre, so
                ' a short label sits roughly inside the circle. At tyle = 100 the point is
                ' (x1-1687.5, y1-125).
                acDBText1.Position = New Point3d(x1 - 675 * KC1 + x0, y1 - 50 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            ' This line is reached only after both inner commits. It makes the five new entities
            ' (line, tick, circle, two texts) part of the drawing.
            trAll.Commit()
            End Using
        Catch ex As Exception
            ' Every failure in this Sub lands here: no active document, a missing STEXT style or
            ' an unknown layer name. A fixed message is shown, ex is not used, and the Sub returns
            ' normally, so the caller cannot tell from the call itself that nothing was drawn.
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Right-hand counterpart of KHT_1: the line starts 25 units left of the anchor and runs 550
    ''' units right, and the circle is centred 650 units right, so its left rim again meets the line
    ''' end. The tick uses the same coordinates as in KHT_1 and still rises to the right; only the
    ''' line, circle and texts are mirrored. At tyle = 100 the circle centre is x1+1625.
    ''' </summary>
    Public Sub KHP_1_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 - 25 * KC1 + x0, y1 + y0, 0), New Point3d(x1 + 550 * KC1 + x0, y1 + y0, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                ' This tick is identical to KHT_1's and is not mirrored; KHP_3, by contrast,
                ' mirrors its tick.
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + 20 * KC1 + y0, 0), New Point3d(x1 - 20 * KC1 + x0, y1 - 20 * KC1 + y0, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                ' This mirrors KHT_1's circle: 650 out with radius 100, so the left rim is at
                ' +550, where ln ends.
                XEM.Center = New Point3d(x1 + 650 * KC1 + x0, y1 + y0, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' Left-aligned text always grows to the right, so here it starts near the anchor
                ' end, 120 units right and 20 above, instead of near the circle as in KHT_1.
                ' Either way it lies over the line. At tyle = 100 the point is (x1+300, y1+50).
                acDBText.Position = New Point3d(x1 + 120 * KC1 + x0, y1 + 20 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                ' 625 is 25 units left of the circle centre at 650, the same offset KHT_1 uses, so
                ' stt sits in the circle the same way on both sides.
                acDBText1.Position = New Point3d(x1 + 625 * KC1 + x0, y1 - 50 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            ' As in KHT_1, only this outer commit keeps the five entities; an earlier exception
            ' leaves nothing behind.
            trAll.Commit()
            End Using
        Catch ex As Exception
            ' Every Integer-coordinate Sub shows this same text, so the box alone does not say
            ' which figure failed.
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Like KHP_1 but with no tick: only the line, the circle and the two texts are drawn, four
    ''' entities in all. The line starts 15 units left of the anchor instead of 25, so it overshoots
    ''' the anchor less. Everything else, including the text and stt positions, matches KHP_1.
    ''' </summary>
    Public Sub KHP_2_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 - 15 * KC1 + x0, y1 + y0, 0), New Point3d(x1 + 550 * KC1 + x0, y1 + y0, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ' ln runs from x1 - 15 units to x1 + 550 units at height y1; at tyle = 100 that is
                ' x1-37.5 to x1+1375.
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                ' The circle is centred 650 units right with radius 100, so its left rim is at 550
                ' units, on the line end.
                XEM.Center = New Point3d(x1 + 650 * KC1 + x0, y1 + y0, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                acDBText.Position = New Point3d(x1 + 120 * KC1 + x0, y1 + 20 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 + 625 * KC1 + x0, y1 - 50 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            ' With no tick, this commit keeps four entities rather than five.
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Left-hand twin of KHP_2, that is, KHT_1 without the tick. The line starts 15 units right of
    ''' the anchor and runs to 550 left, the circle is centred 650 left, and both texts use KHT_1's
    ''' positions.
    ''' </summary>
    Public Sub KHT_2_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + 15 * KC1 + x0, y1 + y0, 0), New Point3d(x1 - 550 * KC1 + x0, y1 + y0, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ' At tyle = 100, ln spans x1+37.5 to x1-1375, and the circle rim sits at x1-1375.
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 - 650 * KC1 + x0, y1 + y0, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                acDBText.Position = New Point3d(x1 - 530 * KC1 + x0, y1 + 20 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 - 675 * KC1 + x0, y1 - 50 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Raised figure running left. The horizontal line sits 116 units above the anchor, a vertical
    ''' line drops from its right end to 9 units below the anchor, and the tick crosses that drop
    ''' rather than the anchor. With tyle = 100 the horizontal runs at y1+290 from x1+187.5 to
    ''' x1-1375. The drop goes from y1+290 to y1-22.5 at x1+187.5, and the circle is centred at
    ''' (x1-1625, y1+290).
    ''' </summary>
    Public Sub KHT_3_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + 75 * KC1 + x0, y1 + y0 + 116 * KC1, 0), New Point3d(x1 - 550 * KC1 + x0, y1 + y0 + 116 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                ' ln1 starts at exactly ln's right end, so the two form a closed corner. It is
                ' offset 75 units right of x1, so the drop does not pass through the anchor.
                Dim ln1 As New Line(New Point3d(x1 + 75 * KC1 + x0, y1 + y0 + 116 * KC1, 0), New Point3d(x1 + 75 * KC1 + x0, y1 + y0 - 9 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                ' The tick runs from (55, -4) to (95, 36) units: a 45-degree stroke whose midpoint
                ' (75, 16) lies on ln1, 16 units above the anchor. At tyle = 100 it crosses the
                ' drop at (x1+187.5, y1+40).
                Dim lne As New Line(New Point3d(x1 + 55 * KC1 + x0, y1 + y0 + -4 * KC1, 0), New Point3d(x1 + 95 * KC1 + x0, y1 + y0 + 36 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                ' The circle is raised by the same 116 units as ln and keeps the 650/100 spacing,
                ' so its rim meets ln's left end.
                XEM.Center = New Point3d(x1 - 650 * KC1 + x0, y1 + y0 + 116 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' 136 is ln's height of 116 plus the usual 20-unit gap, and x stays at -530, so
                ' the text rests on the raised line as it does in KHT_1.
                acDBText.Position = New Point3d(x1 - 530 * KC1 + x0, y1 + 136 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                ' 66 is 116 minus 50, the same offset below the circle centre that KHT_1 uses for
                ' stt.
                acDBText1.Position = New Point3d(x1 - 675 * KC1 + x0, y1 + 66 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of KHT_3 to the right. The raised line starts at the drop, 75 units left of the
    ''' anchor, and runs to 550 right, and the circle is centred 650 units right at the raised
    ''' height. Unlike in KHP_1, the tick here is mirrored as well.
    ''' </summary>
    Public Sub KHP_3_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 - 75 * KC1 + x0, y1 + y0 + 116 * KC1, 0), New Point3d(x1 + 550 * KC1 + x0, y1 + y0 + 116 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As New Line(New Point3d(x1 - 75 * KC1 + x0, y1 + y0 + 116 * KC1, 0), New Point3d(x1 - 75 * KC1 + x0, y1 + y0 - 9 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                ' The tick runs from (-55, -4) to (-95, 36): slope -1, the mirror image of KHT_3's
                ' tick, with its midpoint (-75, 16) on ln1.
                Dim lne As New Line(New Point3d(x1 - 55 * KC1 + x0, y1 + y0 + -4 * KC1, 0), New Point3d(x1 - 95 * KC1 + x0, y1 + y0 + 36 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 + 650 * KC1 + x0, y1 + y0 + 116 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)
                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' This is the KHP_1 text position lifted by 116 units; stt below likewise keeps
                ' KHP_1's 625 with a height of 116 - 50 = 66.
                acDBText.Position = New Point3d(x1 + 120 * KC1 + x0, y1 + 136 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 + 625 * KC1 + x0, y1 + 66 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' L-shaped figure going up, then left. A vertical line runs from 25 units below the anchor to
    ''' 550 above, a horizontal line runs 500 units left from its top, the tick crosses the anchor,
    ''' and the circle sits at the end of the horizontal. At tyle = 100 the vertical spans y1-62.5
    ''' to y1+1375, and the horizontal ends at x1-1250. The circle is centred at (x1-1500, y1+1375)
    ''' with radius 250, so its rim lies on that end.
    ''' </summary>
    Public Sub KHT_6_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + x0, y1 + y0 - 25 * KC1, 0), New Point3d(x1 + x0, y1 + y0 + 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ' ln overshoots the anchor downward by 25 units, the same overshoot the straight
                ' figures use sideways.
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                ' The horizontal is 500 units long, not 550, and the circle is placed at 600, so
                ' the 100-unit radius still makes its rim meet this line's end.
                Dim ln1 As New Line(New Point3d(x1 + x0, y1 + y0 + 550 * KC1, 0), New Point3d(x1 - 500 * KC1 + x0, y1 + y0 + 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                ' This is the same 45-degree tick through the anchor as in KHT_1, here crossing
                ' the vertical line instead of a horizontal one.
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + y0 + 20 * KC1, 0), New Point3d(x1 - 20 * KC1 + x0, y1 + y0 - 20 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 - 600 * KC1 + x0, y1 + y0 + 550 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' The text starts 20 units in from the rim at 500 and 20 above the horizontal at
                ' 550, so it grows rightward along that line toward the corner.
                acDBText.Position = New Point3d(x1 - 480 * KC1 + x0, y1 + 570 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                ' 625 left and 500 up is 25 left of and 50 below the circle centre (600, 550), the
                ' same placement inside the circle as in the other figures.
                acDBText1.Position = New Point3d(x1 - 625 * KC1 + x0, y1 + 500 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' KHT_6 turned to the right: a vertical from 25 below to 550 above the anchor, a horizontal
    ''' 500 units to the right, and a circle centred 600 right at the top. The text starts 50 units
    ''' right of the corner and 20 above the horizontal; stt starts at 575, 25 left of the circle
    ''' centre.
    ''' </summary>
    Public Sub KHT_7_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + x0, y1 + y0 - 25 * KC1, 0), New Point3d(x1 + x0, y1 + y0 + 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As New Line(New Point3d(x1 + x0, y1 + y0 + 550 * KC1, 0), New Point3d(x1 + 500 * KC1 + x0, y1 + y0 + 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + y0 + 20 * KC1, 0), New Point3d(x1 - 20 * KC1 + x0, y1 + y0 - 20 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 + 600 * KC1 + x0, y1 + y0 + 550 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' Being left-aligned, the text begins just past the corner at +50 and grows toward
                ' the circle, whose rim is at +500.
                acDBText.Position = New Point3d(x1 + 50 * KC1 + x0, y1 + 570 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 + 575 * KC1 + x0, y1 + 500 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub


    ''' <summary>
    ''' KHT_6 turned downward: the vertical starts 25 units above the anchor and falls to 550 below
    ''' it, the horizontal runs 500 units left at that depth, and the circle is centred at (-600,
    ''' -550). At tyle = 100 the circle centre is (x1-1500, y1-1375).
    ''' </summary>
    Public Sub KHT_8_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + x0, y1 + y0 + 25 * KC1, 0), New Point3d(x1 + x0, y1 + y0 - 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As New Line(New Point3d(x1 + x0, y1 + y0 - 550 * KC1, 0), New Point3d(x1 - 500 * KC1 + x0, y1 + y0 - 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + y0 + 20 * KC1, 0), New Point3d(x1 - 20 * KC1 + x0, y1 + y0 - 20 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 - 600 * KC1 + x0, y1 + y0 - 550 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' -530 is 20 units above the horizontal at -550, so the text still rests on top of
                ' its line; stt at -600 is 50 below the circle centre.
                acDBText.Position = New Point3d(x1 - 480 * KC1 + x0, y1 + -530 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 - 625 * KC1 + x0, y1 + -600 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Downward and to the right: the vertical falls from 25 above to 550 below the anchor, the
    ''' horizontal runs 500 units right, and the circle is centred at (+600, -550). The text starts
    ''' 50 right of the corner and 20 above the horizontal; stt starts 25 left of the circle centre
    ''' and 50 below it.
    ''' </summary>
    Public Sub KHT_9_TyLe(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim KC1 As Double
            KC1 = tyle * 0.025
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using trAll As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------- Tạo nét thẳng
                Dim ln As New Line(New Point3d(x1 + x0, y1 + y0 + 25 * KC1, 0), New Point3d(x1 + x0, y1 + y0 - 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                acBlkTblRec.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As New Line(New Point3d(x1 + x0, y1 + y0 - 550 * KC1, 0), New Point3d(x1 + 500 * KC1 + x0, y1 + y0 - 550 * KC1, 0))
                '-------------------Them thuoc tinh cho line
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                acBlkTblRec.AppendEntity(ln1)
                tr.AddNewlyCreatedDBObject(ln1, True)
                Dim lne As New Line(New Point3d(x1 + 20 * KC1 + x0, y1 + y0 + 20 * KC1, 0), New Point3d(x1 - 20 * KC1 + x0, y1 + y0 - 20 * KC1, 0))
                lne.SetDatabaseDefaults()
                lne.Layer = Layline
                acBlkTblRec.AppendEntity(lne)
                tr.AddNewlyCreatedDBObject(lne, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                XEM.Center = New Point3d(x1 + 600 * KC1 + x0, y1 + y0 - 550 * KC1, 0)
                XEM.Radius = 100 * KC1
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                tr.Commit()
            End Using

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                '-------------------------- Tạo Text
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                acDBText.Position = New Point3d(x1 + 50 * KC1 + x0, y1 + -530 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = 2.5 * tyle
                acDBText.TextString = text
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acDBText.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)
                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                acDBText1.Position = New Point3d(x1 + 575 * KC1 + x0, y1 + -600 * KC1 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = 2.5 * tyle
                acDBText1.TextString = stt
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acDBText1.Rotation = 0
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
            trAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a Leader from a point up to a given height and then across, ending in a circle with
    ''' TextKyHieu centred in it and TextNoiDung written above the horizontal part. Unlike the Subs
    ''' above, the coordinates, H and L are Double, and all the work runs in a single transaction.
    ''' With x1 = 0, y1 = 0, H = 500, L = 1000, tyle = 100 and zero offsets, the leader goes (0,0)
    ''' to (0,500) to (1750,500), and the circle is centred at (2000,500) with radius 250.
    ''' </summary>
    Public Sub KyHieuDayR_TyLe(ByVal x1 As Double, ByVal y1 As Double, ByVal H As Double, ByVal L As Double, ByVal Layline As String, ByVal Laytext As String, ByVal TextNoiDung As String, _
                               ByVal TextKyHieu As String, ByVal tyle As Integer, ByVal x0 As Double, ByVal y0 As Double)
        Try
            ' KCtext, 2.5 * tyle, is both the text height and, tripled, extra length added to L.
            ' KC plays the role KC1 plays above, so the circle radius 100 * KC equals KCtext as
            ' well.
            Dim KCtext As Double = 2.5 * tyle
            Dim KC As Double
            KC = tyle * 0.025
            Dim XC, YC, X11, Y11 As Double
            XC = x1
            YC = y1 + H
            ' X11 = x1 + L + 7.5 * tyle, so the horizontal part is L plus three text heights long,
            ' measured from the corner at (x1, y1 + H). A negative L shortens it and, below -3 *
            ' KCtext, turns it to the left of the corner.
            X11 = XC + L + 3 * KCtext
            Y11 = YC
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' One transaction holds everything here, so any exception, such as a missing STEXT
            ' style, discards the leader and circle together with the texts.
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim Ledr As New Leader()
                Ledr.SetDatabaseDefaults()
                ' The vertices go anchor, then the corner straight above (or below, for negative
                ' H), then the horizontal end; H = 0 makes the first two vertices coincide.
                Ledr.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                Ledr.AppendVertex(New Point3d(XC + x0, YC + y0, 0))
                Ledr.AppendVertex(New Point3d(X11 + x0, Y11 + y0, 0))
                ' The arrowhead is drawn at the leader's first vertex, the point (x1, y1), so the
                ' finished figure points at the anchor.
                Ledr.HasArrowHead = True
                Ledr.Layer = Layline
                acBlkTblRec.AppendEntity(Ledr)
                tr.AddNewlyCreatedDBObject(Ledr, True)
                Dim XEM As New Circle()
                XEM.SetDatabaseDefaults()
                ' The centre lies 100 * KC beyond the leader's end and the radius is also 100 *
                ' KC, so the circle's left rim touches the last vertex.
                XEM.Center = New Point3d(X11 + 100 * KC + x0, Y11 + y0, 0)
                XEM.Radius = 100 * KC
                XEM.Layer = Layline
                acBlkTblRec.AppendEntity(XEM)
                tr.AddNewlyCreatedDBObject(XEM, True)

                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = tr.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                Dim acDBText As New DBText()
                acDBText.SetDatabaseDefaults()
                ' With centre and middle alignment the text is placed by AlignmentPoint, not
                ' Position. TextKyHieu is therefore centred both ways on the circle's centre,
                ' whatever its length.
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = New Point3d(X11 + 100 * KC + x0, Y11 + y0, 0)
                SET_TEXT_STYLE(acDBText, acTextStyleTbl("STEXT"))
                acDBText.Height = KCtext
                acDBText.TextString = TextKyHieu
                acDBText.Layer = Laytext
                acDBText.WidthFactor = 0.7
                acBlkTblRec.AppendEntity(acDBText)
                tr.AddNewlyCreatedDBObject(acDBText, True)

                Dim acDBText1 As New DBText()
                acDBText1.SetDatabaseDefaults()
                ' XC + 15 is a fixed 15 drawing units from the corner and does not change with
                ' tyle. KCtext / 4.5 lifts the baseline above the horizontal part by an amount
                ' that does, about 55.6 at tyle = 100. Left-aligned, TextNoiDung then runs
                ' rightward along the leader.
                acDBText1.Position = New Point3d(XC + 15 + x0, Y11 + KCtext / 4.5 + y0, 0)
                SET_TEXT_STYLE(acDBText1, acTextStyleTbl("STEXT"))
                acDBText1.Height = KCtext
                acDBText1.TextString = TextNoiDung
                acDBText1.Layer = Laytext
                acDBText1.WidthFactor = 0.7
                acBlkTblRec.AppendEntity(acDBText1)
                tr.AddNewlyCreatedDBObject(acDBText1, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            ' This message differs from the one the other Subs show, so it names the routine that
            ' failed. As above, ex is not shown and the call returns normally.
            MsgBox("Err KyHieuDayR_TyLe", vbExclamation, "Thông báo!")
        End Try
    End Sub
End Module
