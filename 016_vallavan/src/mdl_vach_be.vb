' Draws leader-and-bubble annotations, rotated dimensions and scaled block references into the
' model space of the active AutoCAD drawing. The nine leader routines each draw a fixed layout:
' leader lines, sometimes a slash through the anchor, a circle at the far end, and two text
' strings. Every offset in that layout is multiplied by tyle and then shifted by (x0, y0).
' Geometry is added in one inner transaction and text in a second, both nested in an outer
' transaction. The two dimension routines look up a dimension style by name, such as one built per
' drawing scale by Create_Dim_Style_Scale, so that style must exist before they are called.
' Drawing routines catch failures and show a message box, while Create_Dim_Style_Scale lets
' exceptions reach its caller.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module mdl_vach_be
    Private ThenacDimStyleTbl As Object

    ''' <summary>
    ''' Draws a leader running left from the anchor (x1 + x0, y1 + y0), with a slash through the
    ''' anchor and a circle at the leader's far end; text sits on the leader and stt sits inside the
    ''' circle. Example with tyle 1, x1 1000, y1 2000 and x0 = y0 = 0: the leader runs from
    ''' (1025,2000) to (450,2000), the slash from (1020,2020) to (980,1980), and the circle is
    ''' centred at (350,2000) with radius 100, so its right edge meets the leader at x 450. Text
    ''' starts at (470,2020) and stt at (325,1950).
    ''' </summary>
    Public Sub KHT_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            ' If there is no active document, the exception is raised inside the Try and ends in
            ' the generic message box below.
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            ' Lines and circle are committed here, before any text exists, inside an outer
            ' transaction. If the text step then throws (for example, the drawing has no "STEXT"
            ' style), the outer transaction is not committed and the geometry is undone as well.
            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The leader overshoots the anchor by 25*tyle to the right and reaches 550*tyle to
                ' the left. That end is exactly where the circle's edge lies, because 650 − 100 =
                ' 550.
                Dim ln As Line = New Line(New Point3d(x1 + 25 * tyle + x0, y1 + y0, 0), New Point3d(x1 - 550 * tyle + x0, y1 + y0, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)

                ' A 45° slash through the anchor, extending 20*tyle each way in x and y, about
                ' 56.6*tyle long.
                Dim ln1 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + 20 * tyle + y0, 0), New Point3d(x1 - 20 * tyle + x0, y1 - 20 * tyle + y0, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' The centre offset 650 and the radius 100 together put the circle's near edge on
                ' the leader end. If either value changes, the other must change with it, or the
                ' leader and circle will gap or overlap.
                cir1.Center = New Point3d(x1 - 650 * tyle + x0, y1 + y0, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            ' bt and btr from the geometry stage belong to that stage's Using block, so they are
            ' opened again in this transaction before text is added.
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' With default left justification, Position is the left end of the baseline. Here
                ' the text starts 20*tyle past the circle's edge (−530 against −550) and sits
                ' 20*tyle above the leader.
                dbTX.Position = New Point3d(x1 - 530 * tyle + x0, y1 + 20 * tyle + y0, 0)
                ' txt.Item throws when the text style table has no "STEXT" record, and the message
                ' box then follows. SET_TEXT_STYLE receives that record's ObjectId.
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                ' Text height equals the circle radius, both 100*tyle, and the 0.7 width factor
                ' below narrows the glyphs.
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' The stt string starts 25*tyle left of the circle centre, with its baseline
                ' 50*tyle below it. Its 100*tyle height then spans from y1 − 50*tyle to y1 +
                ' 50*tyle, the middle half of the circle's 200*tyle diameter.
                dbTX1.Position = New Point3d(x1 - 675 * tyle + x0, y1 - 50 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            ' Only this commit makes both stages permanent. If the method leaves before this line,
            ' the outer transaction is disposed uncommitted and both stages are rolled back.
            traAll.Commit()
            End Using
        Catch ex As Exception
            ' The exception detail is dropped, so every failure in either transaction shows the
            ' same message. The first one's entities are kept only when the second one also
            ' succeeds.
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of KHT_1 to the right of the anchor, with the same slash and the same circle size.
    ''' Example with tyle 1 at (1000,2000): the leader runs from 975 to 1550, and the circle centre
    ''' at 1650 puts its left edge at 1550. The label begins near the anchor at (1120,2020), not
    ''' near the circle, since left-justified text grows rightward toward the bubble.
    ''' </summary>
    Public Sub KHP_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The leader overshoots 25*tyle to the left of the anchor and ends 550*tyle to the
                ' right, at the circle's left edge.
                Dim ln As Line = New Line(New Point3d(x1 - 25 * tyle + x0, y1 + y0, 0), New Point3d(x1 + 550 * tyle + x0, y1 + y0, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + 20 * tyle + y0, 0), New Point3d(x1 - 20 * tyle + x0, y1 - 20 * tyle + y0, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' The centre lies 650*tyle right of the anchor; with radius 100*tyle its left edge
                ' meets the leader end.
                cir1.Center = New Point3d(x1 + 650 * tyle + x0, y1 + y0, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' The label starts 120*tyle right of the anchor and 20*tyle above the leader, so
                ' with tyle 1 it runs rightward from x1 + 120.
                dbTX1.Position = New Point3d(x1 + 120 * tyle + x0, y1 + 20 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = text
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                Dim dbTX2 As DBText = New DBText
                dbTX2.SetDatabaseDefaults()
                ' stt starts 25*tyle left of the circle centre (650 − 25 = 625), with its baseline
                ' 50*tyle below it, matching KHT_1's placement inside the bubble.
                dbTX2.Position = New Point3d(x1 + 625 * tyle + x0, y1 - 50 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX2, txt.Item("STEXT"))
                dbTX2.Height = 100 * tyle
                dbTX2.TextString = stt
                dbTX2.Layer = Laytext
                dbTX2.WidthFactor = 0.7
                dbTX2.Rotation = 0
                btr.AppendEntity(dbTX2)
                tra.AddNewlyCreatedDBObject(dbTX2, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            ' Any failure in either stage, including a missing "STEXT" style, ends here with the
            ' same message, and nothing from the call remains in the drawing.
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Same right-hand layout as KHP_1 but without the slash at the anchor; only a single leader
    ''' line and the circle are drawn.
    ''' </summary>
    Public Sub KHP_2(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Without a slash, the leader overshoots the anchor by only 15*tyle, against
                ' 25*tyle in KHP_1.
                Dim ln As Line = New Line(New Point3d(x1 - 15 * tyle + x0, y1 + y0, 0), New Point3d(x1 + 550 * tyle + x0, y1 + y0, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)

                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' 650 − 100 = 550, so the circle's left edge meets the leader's right end.
                cir1.Center = New Point3d(x1 + 650 * tyle + x0, y1 + y0, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            ' Text stage, identical in placement to KHP_1: the label is at +120*tyle and stt sits
            ' inside the bubble at +625*tyle.
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                dbTX1.Position = New Point3d(x1 + 120 * tyle + x0, y1 + 20 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = text
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                Dim dbTX2 As DBText = New DBText
                dbTX2.SetDatabaseDefaults()
                dbTX2.Position = New Point3d(x1 + 625 * tyle + x0, y1 - 50 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX2, txt.Item("STEXT"))
                dbTX2.Height = 100 * tyle
                dbTX2.TextString = stt
                dbTX2.Layer = Laytext
                dbTX2.WidthFactor = 0.7
                dbTX2.Rotation = 0
                btr.AppendEntity(dbTX2)
                tra.AddNewlyCreatedDBObject(dbTX2, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Same left-hand layout as KHT_1 without the slash. The leader, circle and both texts use
    ''' KHT_1's offsets, except the 15*tyle overshoot.
    ''' </summary>
    Public Sub KHT_2(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The overshoot is 15*tyle past the anchor on the right; the far end at −550*tyle
                ' meets the circle centred at −650*tyle.
                Dim ln As Line = New Line(New Point3d(x1 + 15 * tyle + x0, y1 + y0, 0), New Point3d(x1 - 550 * tyle + x0, y1 + y0, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)

                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                cir1.Center = New Point3d(x1 - 650 * tyle + x0, y1 + y0, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            ' Text positions match KHT_1: the label starts at −530*tyle, 20*tyle above the leader,
            ' and stt is inside the circle.
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                dbTX.Position = New Point3d(x1 - 530 * tyle + x0, y1 + 20 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                dbTX1.Position = New Point3d(x1 - 675 * tyle + x0, y1 - 50 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Left-hand leader raised 116*tyle above the anchor, with a vertical stem dropping from the
    ''' leader's right end to just below the anchor and a slash across that stem. Example with tyle
    ''' 1 at (0,0): the leader runs along y 116 from x 75 to −550, the stem runs from (75,116) to
    ''' (75,−9), the slash runs from (55,−4) to (95,36), and the circle is centred at (−650,116).
    ''' </summary>
    Public Sub KHT_3(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Both ends use y1 + y0 + 116*tyle, so this line is horizontal. Its right end at
                ' x1 + 75*tyle is shared with the stem's top.
                Dim ln As Line = New Line(New Point3d(x1 + 75 * tyle + x0, y1 + y0 + 116 * tyle, 0), New Point3d(x1 - 550 * tyle + x0, y1 + y0 + 116 * tyle, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                ' The stem shares its top point with the leader's right end and goes down to
                ' 9*tyle below the anchor height, 125*tyle in all.
                Dim ln1 As Line = New Line(New Point3d(x1 + 75 * tyle + x0, y1 + y0 + 116 * tyle, 0), New Point3d(x1 + 75 * tyle + x0, y1 + y0 - 9 * tyle, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                ' The slash midpoint is ((55+95)/2, (−4+36)/2) = (75,16) times tyle. That point
                ' lies on the stem, so the 45° slash crosses the stem 16*tyle above the anchor
                ' height.
                Dim ln2 As Line = New Line(New Point3d(x1 + 55 * tyle + x0, y1 + y0 + -4 * tyle, 0), New Point3d(x1 + 95 * tyle + x0, y1 + y0 + 36 * tyle, 0))
                ln2.SetDatabaseDefaults()
                ln2.Layer = Layline
                btr.AppendEntity(ln2)
                tra.AddNewlyCreatedDBObject(ln2, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' Raised by the same 116*tyle as the leader, the circle's right edge still meets
                ' the leader end at −550*tyle.
                cir1.Center = New Point3d(x1 - 650 * tyle + x0, y1 + y0 + 116 * tyle, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' 136 = 116 + 20, which keeps the label 20*tyle above the raised leader, as in
                ' KHT_1.
                dbTX.Position = New Point3d(x1 - 530 * tyle + x0, y1 + 136 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' 66 = 116 − 50, which puts stt's baseline 50*tyle below the raised circle centre,
                ' as in the unraised layouts.
                dbTX1.Position = New Point3d(x1 - 675 * tyle + x0, y1 + 66 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws an L-shaped leader: a stem rising 550*tyle from the anchor, then an arm running
    ''' 500*tyle to the left, ending at a circle. Example with tyle 1 at (0,0): the stem runs from
    ''' (0,−25) to (0,550), the arm from (0,550) to (−500,550), and the circle is centred at
    ''' (−600,550).
    ''' </summary>
    Public Sub KHT_6(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The stem is vertical at the anchor's x. It starts 25*tyle below the anchor, so
                ' the slash drawn at the anchor lies on it.
                Dim ln As Line = New Line(New Point3d(x1 + x0, y1 + y0 - 25 * tyle, 0), New Point3d(x1 + x0, y1 + y0 + 550 * tyle, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                ' The arm begins at the stem's top point, so the two lines share a corner at
                ' height 550*tyle.
                Dim ln1 As Line = New Line(New Point3d(x1 + x0, y1 + y0 + 550 * tyle, 0), New Point3d(x1 - 500 * tyle + x0, y1 + y0 + 550 * tyle, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim ln2 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + y0 + 20 * tyle, 0), New Point3d(x1 - 20 * tyle + x0, y1 + y0 - 20 * tyle, 0))
                ln2.SetDatabaseDefaults()
                ln2.Layer = Layline
                btr.AppendEntity(ln2)
                tra.AddNewlyCreatedDBObject(ln2, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' 600 − 100 = 500, so the circle's right edge meets the arm's left end.
                cir1.Center = New Point3d(x1 - 600 * tyle + x0, y1 + y0 + 550 * tyle, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' The label starts 20*tyle past the circle's edge (−480 against −500) and 20*tyle
                ' above the arm (570 = 550 + 20).
                dbTX.Position = New Point3d(x1 - 480 * tyle + x0, y1 + 570 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' 625 = 600 + 25 and 500 = 550 − 50 give the same position inside the circle,
                ' relative to its centre, as the straight leaders.
                dbTX1.Position = New Point3d(x1 - 625 * tyle + x0, y1 + 500 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub


    ''' <summary>
    ''' Mirror of KHT_6 to the right: the stem rises 550*tyle, then the arm turns right for 500*tyle
    ''' to a circle centred at (x1 + 600*tyle, y1 + 550*tyle).
    ''' </summary>
    Public Sub KHT_7(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)

        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim ln As Line = New Line(New Point3d(x1 + x0, y1 + y0 - 25 * tyle, 0), New Point3d(x1 + x0, y1 + y0 + 550 * tyle, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                ' The arm runs right from the stem's top. Its end at +500*tyle meets the left edge
                ' of the circle at +600*tyle with radius 100*tyle.
                Dim ln1 As Line = New Line(New Point3d(x1 + x0, y1 + y0 + 550 * tyle, 0), New Point3d(x1 + 500 * tyle + x0, y1 + y0 + 550 * tyle, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim ln2 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + y0 + 20 * tyle, 0), New Point3d(x1 - 20 * tyle + x0, y1 + y0 - 20 * tyle, 0))
                ln2.SetDatabaseDefaults()
                ln2.Layer = Layline
                btr.AppendEntity(ln2)
                tra.AddNewlyCreatedDBObject(ln2, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                cir1.Center = New Point3d(x1 + 600 * tyle + x0, y1 + y0 + 550 * tyle, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' Left-justified text growing rightward, so the label starts 50*tyle right of the
                ' stem, not next to the circle as in KHT_6.
                dbTX.Position = New Point3d(x1 + 50 * tyle + x0, y1 + 570 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' 575 = 600 − 25, so stt starts 25*tyle left of the circle centre, with its
                ' baseline 50*tyle below it.
                dbTX1.Position = New Point3d(x1 + 575 * tyle + x0, y1 + 500 * tyle + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' KHT_6 flipped vertically: the stem drops 550*tyle below the anchor, and the arm runs left
    ''' 500*tyle to a circle centred at (x1 − 600*tyle, y1 − 550*tyle). The slash at the anchor is
    ''' unchanged.
    ''' </summary>
    Public Sub KHT_8(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The stem starts 25*tyle above the anchor and goes down to −550*tyle, so the
                ' overshoot is now on the upper side.
                Dim ln As Line = New Line(New Point3d(x1 + x0, y1 + y0 + 25 * tyle, 0), New Point3d(x1 + x0, y1 + y0 - 550 * tyle, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                Dim ln1 As Line = New Line(New Point3d(x1 + x0, y1 + y0 - 550 * tyle, 0), New Point3d(x1 - 500 * tyle + x0, y1 + y0 - 550 * tyle, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim ln2 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + y0 + 20 * tyle, 0), New Point3d(x1 - 20 * tyle + x0, y1 + y0 - 20 * tyle, 0))
                ln2.SetDatabaseDefaults()
                ln2.Layer = Layline
                btr.AppendEntity(ln2)
                tra.AddNewlyCreatedDBObject(ln2, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                ' The centre is at the arm's height; 600 − 100 = 500 puts the circle's right edge
                ' on the arm's left end.
                cir1.Center = New Point3d(x1 - 600 * tyle + x0, y1 + y0 - 550 * tyle, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' −530 = −550 + 20 keeps the label 20*tyle above the lowered arm. The x offset
                ' matches KHT_6.
                dbTX.Position = New Point3d(x1 - 480 * tyle + x0, -530 * tyle + y1 + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' −600 = −550 − 50 places stt's baseline 50*tyle below the circle centre, as in
                ' the other layouts.
                dbTX1.Position = New Point3d(x1 - 625 * tyle + x0, -600 * tyle + y1 + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' KHT_7 flipped vertically, or KHT_8 mirrored: the stem drops 550*tyle, and the arm runs right
    ''' 500*tyle to a circle centred at (x1 + 600*tyle, y1 − 550*tyle).
    ''' </summary>
    Public Sub KHT_9(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layline As String, ByVal Laytext As String, ByVal text As String, ByVal stt As String, ByVal tyle As Integer,ByVal x0 As Integer,ByVal y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using traAll As Transaction = db.TransactionManager.StartTransaction
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim ln As Line = New Line(New Point3d(x1 + x0, y1 + y0 + 25 * tyle, 0), New Point3d(x1 + x0, y1 + y0 - 550 * tyle, 0))
                ln.SetDatabaseDefaults()
                ln.Layer = Layline
                btr.AppendEntity(ln)
                tra.AddNewlyCreatedDBObject(ln, True)
                ' The arm starts at the stem's lower end and runs right to +500*tyle, where the
                ' circle's left edge lies.
                Dim ln1 As Line = New Line(New Point3d(x1 + x0, y1 + y0 - 550 * tyle, 0), New Point3d(x1 + 500 * tyle + x0, y1 + y0 - 550 * tyle, 0))
                ln1.SetDatabaseDefaults()
                ln1.Layer = Layline
                btr.AppendEntity(ln1)
                tra.AddNewlyCreatedDBObject(ln1, True)
                Dim ln2 As Line = New Line(New Point3d(x1 + 20 * tyle + x0, y1 + y0 + 20 * tyle, 0), New Point3d(x1 - 20 * tyle + x0, y1 + y0 - 20 * tyle, 0))
                ln2.SetDatabaseDefaults()
                ln2.Layer = Layline
                btr.AppendEntity(ln2)
                tra.AddNewlyCreatedDBObject(ln2, True)
                Dim cir1 As Circle = New Circle
                cir1.SetDatabaseDefaults()
                cir1.Center = New Point3d(x1 + 600 * tyle + x0, y1 + y0 - 550 * tyle, 0)
                cir1.Radius = 100 * tyle
                cir1.Layer = Layline
                btr.AppendEntity(cir1)
                tra.AddNewlyCreatedDBObject(cir1, True)

                tra.Commit()
            End Using
            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                Dim dbTX As DBText = New DBText
                dbTX.SetDatabaseDefaults()
                ' The label starts 50*tyle right of the stem and 20*tyle above the arm (−530 =
                ' −550 + 20).
                dbTX.Position = New Point3d(x1 + 50 * tyle + x0, -530 * tyle + y1 + y0, 0)
                SET_TEXT_STYLE(dbTX, txt.Item("STEXT"))
                dbTX.Height = 100 * tyle
                dbTX.TextString = text
                dbTX.Layer = Laytext
                dbTX.WidthFactor = 0.7
                dbTX.Rotation = 0
                btr.AppendEntity(dbTX)
                tra.AddNewlyCreatedDBObject(dbTX, True)

                Dim dbTX1 As DBText = New DBText
                dbTX1.SetDatabaseDefaults()
                ' stt begins 25*tyle left of the circle centre (575 = 600 − 25), with its baseline
                ' 50*tyle below it.
                dbTX1.Position = New Point3d(x1 + 575 * tyle + x0, -600 * tyle + y1 + y0, 0)
                SET_TEXT_STYLE(dbTX1, txt.Item("STEXT"))
                dbTX1.Height = 100 * tyle
                dbTX1.TextString = stt
                dbTX1.Layer = Laytext
                dbTX1.WidthFactor = 0.7
                dbTX1.Rotation = 0
                btr.AppendEntity(dbTX1)
                tra.AddNewlyCreatedDBObject(dbTX1, True)

                tra.Commit()
            End Using
            traAll.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a dimension rotated 90°, so it measures the vertical distance between (x1, y1) and (x2,
    ''' y2). All three defining points are shifted by (X0, Y0), and their x values are also shifted
    ''' by the numeric value of KC_CHAN. Example: x1 = x2 = 0, y1 0, y2 3000, kcX −500, KC_CHAN "0"
    ''' and no offset give a 3000-unit span, with the dimension line at x −500. The displayed value
    ''' is that span times the style's Dimlfac.
    ''' </summary>
    Public Sub DIM_Y_SCALE(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal StyleDim As String, ByVal KC_CHAN As String,ByVal X0 As Integer,ByVal Y0 As Integer)
        ' These two lookups run before the Try, so a failure here reaches the caller instead of
        ' showing the message box.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Try
            Using tra As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sdt As DimStyleTable = tra.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim Dim_X As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                Dim_X.SetDatabaseDefaults()
                ' CType converts KC_CHAN from string to Double. A non-numeric string throws, and
                ' the message box below then follows.
                Dim_X.XLine1Point = New Point3d(x1 + X0 + CType(KC_CHAN, Double), y1 + Y0, 0)
                Dim_X.XLine2Point = New Point3d(x2 + X0 + CType(KC_CHAN, Double), y2 + Y0, 0)
                ' The dimension line passes through x1 + kcX (plus the offsets), so kcX is the
                ' distance of the dimension line from the first point. A negative value puts it on
                ' the left.
                Dim_X.DimLinePoint = New Point3d(kcX + X0 + x1 + CType(KC_CHAN, Double), 0 + Y0 + y1, 0)
                ' π/2 turns the measuring direction to vertical, so only the y difference between
                ' the extension-line points is measured.
                Dim_X.Rotation = Math.PI / 2
                Dim_X.DimensionStyle = db.Dimstyle
                ' This second assignment replaces the one above, so the named style decides the
                ' result. sdt.Item throws when StyleDim is not in the table, and the message box
                ' then follows.
                Dim_X.DimensionStyle = sdt.Item(StyleDim)
                Dim_X.Layer = LA_DIM()
                btr.AppendEntity(Dim_X)
                tra.AddNewlyCreatedDBObject(Dim_X, True)
                tra.Commit()
            End Using
        Catch ex As Exception
            ' Reports any failure inside the Try with one fixed message. The new dimension is
            ' discarded because tra was not committed.
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Horizontal counterpart of DIM_Y_SCALE. With rotation 0 it measures the x distance between
    ''' the two points. KC_CHAN shifts the y values, and the dimension line is placed kcY above the
    ''' first point.
    ''' </summary>
    Public Sub DIM_X_SCALE(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcY As Integer, ByVal StyleDim As String, ByVal KC_CHAN As String,ByVal X0 As Integer,ByVal Y0 As Integer)
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tra As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sdt As DimStyleTable = tra.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                Dim Dim_Y As New Autodesk.AutoCAD.DatabaseServices.RotatedDimension
                Dim_Y.SetDatabaseDefaults()
                ' KC_CHAN is added to y here, not to x as in DIM_Y_SCALE, so it moves the whole
                ' dimension up or down.
                Dim_Y.XLine1Point = New Point3d(CType(x1 + X0, Double), y1 + Y0 + CType(KC_CHAN, Double), 0)
                Dim_Y.XLine2Point = New Point3d(CType(x2 + X0, Double), y2 + Y0 + CType(KC_CHAN, Double), 0)
                ' The dimension line's height is y1 + kcY + Y0 + KC_CHAN. Its x value does not
                ' affect where a horizontal dimension line sits.
                Dim_Y.DimLinePoint = New Point3d(CType(0 + X0 + x1, Double), kcY + Y0 + y1 + CType(KC_CHAN, Double), 0)
                Dim_Y.Rotation = 0
                Dim_Y.DimensionStyle = db.Dimstyle
                ' As in DIM_Y_SCALE, the named style replaces db.Dimstyle, and a style name
                ' missing from the table throws into the catch.
                Dim_Y.DimensionStyle = sdt.Item(StyleDim)
                Dim_Y.Layer = LA_DIM()
                btr.AppendEntity(Dim_Y)
                tra.AddNewlyCreatedDBObject(Dim_Y, True)

                tra.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Creates, once per scale, a dimension style whose sizes grow with Draw_Scale and whose
    ''' measured values shrink by it. A style that already exists is left unchanged. There is no
    ''' Try, so a missing "STEXT" style or a failed block lookup throws to the caller, and the
    ''' uncommitted transaction is rolled back.
    ''' </summary>
    Public Sub Create_Dim_Style_Scale(ByVal Draw_Scale As Integer)
        ' The style name is the SYS_DIMSTYLE_SXC value with Draw_Scale appended, so each scale
        ' gets its own style. Calling again with the same scale finds the existing style.
        Dim Dim_Style_Name As String = SYS_DIMSTYLE_SXC & Draw_Scale
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        EnsureArchTickBlock(db)
        Using tra As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim sdt As DimStyleTable = tra.GetObject(db.DimStyleTableId, OpenMode.ForRead)

            ' Has compares names, so an existing style with this name is not updated even if its
            ' settings differ from those below.
            If sdt.Has(Dim_Style_Name) = True Then
                ' TH auto Dim da ton tai
            Else
                Dim txt As TextStyleTable = tra.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The table was opened for read, and it must be write-enabled before sdt.Add can
                ' insert a record.
                If sdt.IsWriteEnabled = False Then sdt.UpgradeOpen()
                Dim Dim_Style As New DimStyleTableRecord
                Dim_Style.Name = Dim_Style_Name
                With Dim_Style
                    ' txt.Item throws when "STEXT" is missing, and with no Try here the exception
                    ' leaves this method.
                    .Dimtxsty = txt.Item("STEXT")
                    .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)
                    ' Sizes scale linearly with Draw_Scale. With 20, text height is 2000, arrow
                    ' size 1000, extension and dimension-line extensions 1000 each, baseline
                    ' spacing 1000, and text gap 400.
                    .Dimtxt = 100 * Draw_Scale
                    ' VB's / returns Double, so 1/20 = 0.05 and a 2000-unit distance is labelled
                    ' 100. With Draw_Scale 0 the division gives Infinity; it does not raise an
                    ' error.
                    .Dimlfac = 1 / Draw_Scale
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13
                    .Dimaltz = 13
                    ' Item throws unless the block table already holds a _ArchTick block. The
                    ' EnsureArchTickBlock call above loads it before this lookup.
                    .Dimblk = bt.Item("_ArchTick")
                    .Dimblk1 = bt.Item("_ArchTick")
                    .Dimasz = 50 * Draw_Scale
                    .Dimcen = 0
                    .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                    .Dimdle = 50 * Draw_Scale
                    .Dimtofl = True
                    .Dimdli = 50 * Draw_Scale
                    .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)
                    .Dimexe = 50 * Draw_Scale
                    .Dimexo = 0
                    ' Dimtmove 2 lets dimension text be moved without a leader. Dimtix True keeps
                    ' text between the extension lines.
                    .Dimtmove = 2
                    .Dimdec = 0
                    .Dimtix = True
                    .Dimtih = False
                    .Dimgap = 20 * Draw_Scale
                    .Dimtoh = False
                    ' With Dimtad 1 the text sits above the dimension line. Dimtih and Dimtoh set
                    ' to False align text with the dimension line instead of forcing it
                    ' horizontal.
                    .Dimtad = 1
                    .Dimtdec = 0
                    .Dimtzin = 13
                    .Dimzin = 13
                End With
                ' The record is added to the table first and then registered with the transaction.
                ' If the transaction is not committed, both steps are undone.
                sdt.Add(Dim_Style)
                tra.AddNewlyCreatedDBObject(Dim_Style, True)
            End If
            ' The commit runs on both branches. When the style already existed, nothing was
            ' changed, so it has no effect.
            tra.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a reference to the block named Block_Name at (x1 + x0, y1 + y0), scaled uniformly by
    ''' tyle. tyle is a Decimal and is converted to Double for all three axes.
    ''' </summary>
    Public Sub Insert_Block_scale(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Block_Name As String, ByVal tyle As Decimal,ByVal x0 As Integer,ByVal y0 As Integer)

        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Using tra As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tra.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' bt.Item throws when no block of that name is defined in the drawing, and the
                ' "Err block" message then follows.
                Dim Block_Temp As ObjectId = bt.Item(Block_Name)
                Dim brf As BlockReference = New BlockReference(New Point3d(x1 + x0, y1 + y0, 0), Block_Temp)
                btr.AppendEntity(brf)
                tra.AddNewlyCreatedDBObject(brf, True)
                ' The scale is set after the reference is added, but still inside the same
                ' transaction, so the committed reference carries it. Rotation stays at its
                ' default of 0.
                brf.ScaleFactors = New Scale3d(Convert.ToDouble(tyle), Convert.ToDouble(tyle), Convert.ToDouble(tyle))
                tra.Commit()
            End Using
        Catch ex As Exception
            ' Any failure, such as an unknown block name, shows this message, and the reference is
            ' not kept because the transaction was not committed.
            MsgBox("Err block", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

End Module
