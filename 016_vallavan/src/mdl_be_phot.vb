' Draws annotation groups into the model space of the active AutoCAD drawing: bent leaders with
' arrowheads, circles holding a symbol text, content texts, axis circles and rings of small
' solid-filled circles. Each public routine stands alone and keeps no state. It opens its own
' transaction on the active database, builds its entities, appends each one to model space,
' registers it with the transaction, and commits only after the last one. The routines that draw
' leaders or texts look up the SDIM25 dimension style and the STEXT text style by name inside that
' transaction. All points are worked out relative to (x1, y1) and then shifted by the offset (x0,
' y0), so a caller can move a whole group by changing only the offset. The many KHT variants
' mostly differ in which way the leader turns (up or down, left or right), in whether the rise
' cao_led and run dai_led are fixed or passed in, and in where the elbow and the texts sit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD

''' <summary>
''' A module holds only shared routines and, here, no fields. Calls therefore affect one another
''' only through the entities they leave in the drawing, and they can be called in any order. Any
''' exception inside a routine is caught there and shown as a message box, so no exception reaches
''' the caller.
''' </summary>
Module mdl_be_phot
#Region "KHT_tren_phai"
    ''' <summary>
    ''' Draws the up-and-right leader pair with only a content text, and no circle or symbol. The
    ''' elbow is 100 units right of the foot and cao_led above it, and the run ends dai_led right of
    ''' the foot. Example: x1 = 0, y1 = 0, khoang_cach = 200, cao_led = 300, dai_led = 600 and a
    ''' zero offset give elbow (100, 300), run end (600, 300), feet at (0, 0) and (-200, 0), and the
    ''' text at (120, 320).
    ''' </summary>
    Public Sub KHT_tren_phai_tuybien1(ByVal x1 As Integer, ByVal y1 As Integer,
                                      ByVal khoang_cach As Integer,
                                      ByVal LayerLeader As String,
                                      ByVal TextNoiDung As String,
                                      ByVal HeightText As Double,
                                      ByVal WidthText As Double,
                                      ByVal LayerText As String,
                                      ByVal cao_led As Integer,
                                      ByVal dai_led As Integer,
                                      ByVal x0 As Integer,
                                      ByVal y0 As Integer)
        Try
            ' MdiActiveDocument is Nothing when no drawing is open. Reading its Database then
            ' throws, the catch shows the message, and nothing is drawn.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Every entity of the group is created in this one transaction. The entities stay in
            ' the drawing only if Commit at the end is reached. Otherwise, disposing the
            ' transaction at End Using rolls all of them back together.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table for read
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim blockTblRcrd As BlockTableRecord
                ' Model space is opened for write because every entity is appended to it. The
                ' block table itself is only read, to find that record.
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1 + 100
                ' The elbow (Line1) and the run end (Line2) share the height cao_led + y1, so the
                ' last leader segment is always horizontal. These values are still relative to the
                ' foot; x0 and y0 are added only when each Point3d is built.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' First leader: it starts at the foot (x1, y1), where the arrowhead goes, climbs
                ' to the elbow, then runs to the end of the horizontal.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' Item throws when the drawing has no dimension style named SDIM25. Control then
                ' goes to the catch before Commit, so neither leader nor text is kept.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                ' AddNewlyCreatedDBObject follows AppendEntity so the transaction takes charge of
                ' the new leader and commits or discards it together with the rest of the group.
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leader starts khoang_cach left of the first foot at the same height
                ' and shares the elbow and run end. The two slanted legs therefore meet at the
                ' elbow and both end on one horizontal run. With khoang_cach = 0 the second leader
                ' lies exactly on the first.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' The dimension style table opened for the first leader is reused, so only the
                ' record lookup is repeated here.
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                Dim Acad_text As New DBText()              'khai báo kiểu cho KHT
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of and 20 above the elbow, so it sits over the
                ' start of the horizontal run instead of over the slanted legs.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                ' SET_TEXT_STYLE receives the STEXT record. Item throws if the drawing has no text
                ' style by that name, and the whole group is then rolled back.
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                ' Height and WidthFactor are assigned after SET_TEXT_STYLE, so the caller's
                ' HeightText and WidthText are the last values this method writes to the text.
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' Commit is the last step inside the Using block. An exception on any earlier line
                ' leaves none of the three entities in the drawing.
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' After the message the Sub returns normally, so the caller goes on with its next step
            ' whether or not this group was kept.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws the same leader pair and content text as KHT_tren_phai_tuybien1, plus a circle of
    ''' radius Bankinh touching the right end of the run and a symbol text inside the circle.
    ''' Example: x1 = 0, y1 = 0, cao_led = 300, dai_led = 600, Bankinh = 100 and a zero offset give
    ''' run end (600, 300), circle centre (700, 300), symbol text at (675, 250) and content text at
    ''' (120, 320).
    ''' </summary>
    Public Sub KHT_tren_phai_tuybien(
                                ByVal x1 As Integer,            ' y1 là hoành độ chân leader Y
                                ByVal y1 As Integer,
                                ByVal khoang_cach As Integer,   'Đoạn thẳng Leader ngoài THANG_NGANG 
                                ByVal LayerLeader As String,
                                ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT    'bk điểm SDIM25
                                ByVal TextNoiDung As String,        'Nội dung text
                                ByVal TextKyHieu As String,     'Tên kí mã hiệu             'Tên chữ cái : a,b,c,d ....
                                ByVal HeightText As Double,
                                ByVal WidthText As Double,
                                ByVal LayerText As String,
                                ByVal cao_led As Integer,
                                ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' With no open drawing, MdiActiveDocument is Nothing. The next line then throws into
            ' the catch, and nothing is created.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Every entity below belongs to this transaction, and only the Commit at the end makes
            ' any of them permanent.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                ' Model space must be opened ForWrite because AppendEntity changes it. Opening it
                ' ForRead would make the first append throw.
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1 + 100
                ' The elbow is always 100 units right of the foot whatever cao_led is, so the leg
                ' rises cao_led for every 100 across. With cao_led = 300 it climbs three units for
                ' each one across.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As Leader = New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader goes foot, elbow, run end. The arrowhead is drawn at this first
                ' vertex.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' The SDIM25 style must exist in the drawing; a missing name throws here and the
                ' group is rolled back.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                ' Appending to model space and then registering with the transaction, in that
                ' order, keeps the new leader under the transaction's control until Commit.
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach to the left, at the same y as the first, so both
                ' legs end at the shared elbow and carry one label.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As Circle = New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The centre is one radius beyond the run end, so the circle's leftmost point is
                ' exactly Line2 and the leader stops on the circle's edge.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As DBText = New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                ' The text style table is opened once and serves both the symbol text and the
                ' content text.
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts a quarter radius left of the circle centre and half a
                ' radius below it. In Visual Basic "/" always gives a Double, so Bankinh = 150
                ' gives offsets 37.5 and 75 with nothing truncated.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                ' The symbol text and the content text share HeightText, WidthText and LayerText.
                ' Only their strings and positions differ.
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText()              'khai báo kiểu cho KHT
                Acad_text.SetDatabaseDefaults()
                ' The content text is anchored to the elbow, 20 across and 20 up, while the symbol
                ' text is anchored to the circle at the far end of the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' Every failure, whether a missing style, layer or document, ends in this same fixed
            ' message, and nothing from this call remains.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Same as KHT_tren_phai_tuybien except that the elbow is straight above the foot, so the first
    ''' leader rises vertically. Example: x1 = 0, y1 = 0, khoang_cach = 200, cao_led = 300, dai_led
    ''' = 600, Bankinh = 100 and a zero offset give elbow (0, 300), run end (600, 300), second foot
    ''' (-200, 0), circle centre (700, 300), symbol at (675, 250) and content at (20, 320).
    ''' </summary>
    Public Sub KHT_tren_phai_tuybien0(
                                ByVal x1 As Integer,            ' y1 là hoành độ chân leader Y
                                ByVal y1 As Integer,
                                ByVal khoang_cach As Integer,   'Đoạn thẳng Leader ngoài THANG_NGANG 
                                ByVal LayerLeader As String,
                                ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT    'bk điểm SDIM25
                                ByVal TextNoiDung As String,        'Nội dung text
                                ByVal TextKyHieu As String,     'Tên kí mã hiệu             'Tên chữ cái : a,b,c,d ....
                                ByVal HeightText As Double,
                                ByVal WidthText As Double,
                                ByVal LayerText As String,
                                ByVal cao_led As Integer,
                                ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' One transaction covers all six entities, so they are kept or discarded together.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' With Line1_x = x1 the first leg is vertical and cao_led long. A negative cao_led
                ' puts the elbow and run below the foot.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As Leader = New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader runs from the foot up to the elbow and then along the run.
                ' Because the elbow is directly above the foot, its first segment is vertical.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' SDIM25 is looked up by name. If it is absent the lookup throws and the catch
                ' discards the group.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leader slants from khoang_cach left of the foot to the same elbow.
                ' The result is a vertical leg and a slanted leg meeting at the top.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As Circle = New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' Bankinh past the run end puts the circle's left edge on Line2, so the run ends
                ' on the circle.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As DBText = New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' the run. Because "/" is Double division, odd radii keep their fractional
                ' offsets.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText()              'khai báo kiểu cho KHT
                Acad_text.SetDatabaseDefaults()
                ' Since Line1_x = x1, the content text starts 20 right of the vertical leg and 20
                ' above the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The message is fixed and does not include the exception, so the cause is not shown
            ' to the user.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
#Region "KHT_tren_trai"
    ''' <summary>
    ''' Mirror of the up-right variant: the run goes left from an elbow straight above the foot, and
    ''' the circle touches the left end. Example: x1 = 0, y1 = 0, khoang_cach = 200, cao_led = 300,
    ''' dai_led = 600, Bankinh = 100 and a zero offset give run end (-600, 300), second foot (200,
    ''' 0), circle centre (-700, 300), symbol at (-725, 250) and content at (-580, 320).
    ''' </summary>
    Public Sub KHT_tren_trai_tuybien0(
        ByVal x1 As Integer,            ' y1 là hoành độ chân leader Y
        ByVal y1 As Integer,
        ByVal khoang_cach As Integer,   'Đoạn thẳng Leader ngoài THANG_NGANG 
        ByVal LayerLeader As String,
        ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT    'bk điểm SDIM25
        ByVal TextNoiDung As String,        'Nội dung text
        ByVal TextKyHieu As String,     'Tên kí mã hiệu             'Tên chữ cái : a,b,c,d ....
                                ByVal HeightText As Double,
                                ByVal WidthText As Double,
                                ByVal LayerText As String,
                                ByVal cao_led As Integer,
                                ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities of the group live in this transaction until Commit, and are dropped
            ' together if anything throws first.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                Dim Line1_y As Decimal = cao_led + y1
                ' Writing 0 - dai_led + x1 puts the run end dai_led to the left of the foot. A
                ' negative dai_led would flip the run to the right.
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As Leader = New Leader()
                objLeader.SetDatabaseDefaults()
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                ' The first leader climbs vertically from the foot to the elbow and then runs left
                ' along the horizontal.
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' The SDIM25 style lookup throws when the style is absent, and the catch then
                ' discards the group.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach to the right, the mirror of the right-hand
                ' variants, which subtract it.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As Circle = New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The centre is one radius left of the run end, so the circle's rightmost point is
                ' Line2 and the run ends on the circle.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As DBText = New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' Line2_x - Bankinh is the circle centre, and a further quarter radius moves the
                ' symbol text's start left of it. Half a radius down puts the text below the run's
                ' height.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText()              'khai báo kiểu cho KHT
                Acad_text.SetDatabaseDefaults()
                ' The content text is anchored at the run end, not at the elbow, so it starts 20
                ' right of the circle's touching point and 20 above the run, over the left end of
                ' the horizontal.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The fixed message hides which step failed, and the caller continues as if the group
            ' had been drawn.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same entities at the same points as KHT_tren_trai_tuybien0 for the same
    ''' arguments. Swapping one call for the other does not change the drawing.
    ''' </summary>
    Public Sub KHT_tren_trai_tuybien(
        ByVal x1 As Integer,            ' y1 là hoành độ chân leader Y
        ByVal y1 As Integer,
        ByVal khoang_cach As Integer,   'Đoạn thẳng Leader ngoài THANG_NGANG 
        ByVal LayerLeader As String,
        ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT    'bk điểm SDIM25
        ByVal TextNoiDung As String,        'Nội dung text
        ByVal TextKyHieu As String,     'Tên kí mã hiệu             'Tên chữ cái : a,b,c,d ....
                                ByVal HeightText As Double,
                                ByVal WidthText As Double,
                                ByVal LayerText As String,
                                ByVal cao_led As Integer,
                                ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' One transaction holds all six entities, so a failure anywhere leaves nothing from
            ' this call.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                Dim Line1_y As Decimal = cao_led + y1
                ' The run end is dai_led left of the foot at height cao_led. Example: x1 = 1000,
                ' dai_led = 600 gives Line2_x = 400.
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As Leader = New Leader()
                objLeader.SetDatabaseDefaults()
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leader starts khoang_cach right of the foot and meets the vertical
                ' first leg at the elbow.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As Circle = New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle is centred Bankinh left of the run end, so the circle and the run
                ' meet at Line2.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As DBText = New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' With Bankinh = 100 and run end (400, 300), the symbol text starts at (275, 250):
                ' 125 left of the run end and 50 below it.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText()              'khai báo kiểu cho KHT
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the run end and 20 above the run, next to
                ' the circle's right edge.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-right group with fixed sizes: a rise of 100, a run of 330 and an elbow 100 right of the
    ''' foot. Example: x1 = 0, y1 = 0, khoang_cach = 150, Bankinh = 100 and a zero offset give elbow
    ''' (100, 100), run end (330, 100), second foot (-150, 0), circle centre (430, 100), symbol at
    ''' (405, 50) and content at (120, 120).
    ''' </summary>
    Public Sub KHT_tren_phai_11(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' The local cao_led and dai_led play the role of the parameters that the tuybien variants
        ' take from the caller. Changing them here reshapes every group this routine draws.
        Dim cao_led As Integer = 100
        Dim dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Each entity waits in this transaction until Commit, so a failure keeps none of them.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1 + 100
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The arrowhead goes on this first vertex, the foot at (x1, y1) shifted by the
                ' offset.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' SDIM25 must exist in the drawing, or this lookup throws and the group is rolled
                ' back.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg starts khoang_cach left of the foot. Both legs meet at the elbow
                ' (x1 + 100, y1 + 100).
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle touches the run's right end because its centre is exactly one radius
                ' past Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' it. Division by 4 and by 2 is done in Double.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of and 20 above the elbow, over the horizontal
                ' run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' Any exception lands here with a fixed message, and the transaction is disposed
            ' without Commit.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-left group with fixed sizes: a rise of 100, a run of 300 and an elbow 100 left of the
    ''' foot. Example: x1 = 0, y1 = 0, khoang_cach = 150, Bankinh = 100 and a zero offset give elbow
    ''' (-100, 100), run end (-300, 100), second foot (150, 0), circle centre (-400, 100), symbol at
    ''' (-425, 50) and content at (-280, 120).
    ''' </summary>
    Public Sub KHT_tren_trai_11(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' The fixed rise and run stand in for caller parameters. The run here is 300, shorter than
        ' the 330 used by KHT_tren_phai_11.
        Dim cao_led As Integer = 100
        Dim dai_led As Integer = 300
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities are held in one transaction and committed at the end, or dropped
            ' together on failure.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1 - 100
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader runs foot, then the elbow left of it, then the left run end.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach right of the first, so both legs lean left toward
                ' the shared elbow.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The centre one radius left of the run end makes the circle's right edge meet the
                ' run.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 1.25 radii left of the run end and half a radius below
                ' it, inside the circle.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text is placed from the run end, 20 right and 20 up, next to the
                ' circle.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A fixed message reports any failure, and no entity from the group remains.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-left group with fixed sizes: a rise of 100 and a run of 250, with the elbow straight
    ''' above the foot. Example: x1 = 0, y1 = 0, khoang_cach = 150, Bankinh = 100 and a zero offset
    ''' give elbow (0, 100), run end (-250, 100), second foot (150, 0), circle centre (-350, 100),
    ''' symbol at (-375, 50) and content at (-230, 120).
    ''' </summary>
    Public Sub KHT_tren_trai_111(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' The fixed rise of 100 and run of 250 set the group's size for every call.
        Dim cao_led As Integer = 100
        Dim dai_led As Integer = 250
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' One transaction wraps all the entities, so the group is kept whole or not at all.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader rises vertically to the elbow and then runs 250 left.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg leans from khoang_cach right of the foot to the top of the
                ' vertical leg.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle sits left of the run end and touches it at Line2.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text's start is a quarter radius left of the circle centre and half a
                ' radius below the run.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the run end and 20 above the run.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' After this message the Sub returns normally, with nothing drawn.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws one leader from (x1, y1) through the bend (x2, y2) to a horizontal run Dai long, plus
    ''' two texts above and below that run, with no circle. Example: x2 = 500, y2 = 400, Dai = 300,
    ''' HeightText = 100. With Phia = TRAI the run ends at x = 200 and the texts start at (150, 425)
    ''' and (150, 275). With any other Phia the run ends at x = 800 and the texts start at (550,
    ''' 425) and (550, 275).
    ''' </summary>
    Public Sub Note_tren(ByVal x1 As Integer, ByVal y1 As Integer,
                         ByVal x2 As Integer, ByVal y2 As Integer,
                         ByVal Dai As Integer,
                         ByVal LayerLeader As String,
                         ByVal Text1 As String,
                         ByVal Text2 As String,
                         ByVal Phia As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Dim Line_x As Decimal
        ' Only a value equal to TRAI takes the left branch. Any other value, Nothing included,
        ' draws the run to the right.
        If Phia = "TRAI" Then
            Line_x = x2 - Dai
        Else
            Line_x = x2 + Dai
        End If
        ' Line_y = y2 keeps the last segment horizontal at the bend's height.
        Dim Line_y As Decimal = y2
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The leader and both texts share this transaction, so a failure in the second text
            ' also drops the leader.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-----------------------------------------------------LEADER
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The leader's three vertices are the arrow point, the caller's bend point and the
                ' run end. Unlike the KHT routines, no point is derived from fixed rise or run
                ' lengths.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(x2 + x0, y2 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line_x + x0, Line_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' SDIM25 must exist, or this lookup throws and nothing is committed.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------------------------dòng text 1
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                If Phia = "TRAI" Then
                    ' On the left side both texts start 50 beyond the run's far end. On the right
                    ' side they start 50 past the bend, over the run.
                    Acad_text1.Position = New Point3d(Line_x - 50 + x0, Line_y + 25 + y0, 0)
                Else
                    Acad_text1.Position = New Point3d(x2 + 50 + x0, y2 + 25 + y0, 0)
                End If
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                ' Text1 goes on the upper line, with its baseline 25 above the run.
                Acad_text1.TextString = Text1
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '----------------------------------------------------------------------dòng text 2
                Dim Acad_text2 As New DBText()
                Acad_text2.SetDatabaseDefaults()
                If Phia = "TRAI" Then
                    ' The lower line's baseline is 25 plus one text height below the run, so its
                    ' top is about 25 under the run. Of the two lines, only this one moves with
                    ' HeightText.
                    Acad_text2.Position = New Point3d(Line_x - 50 + x0, Line_y - 25 - HeightText + y0, 0)
                Else
                    Acad_text2.Position = New Point3d(x2 + 50 + x0, y2 - 25 - HeightText + y0, 0)
                End If
                ' Both lines reuse the STEXT record looked up above. A missing STEXT throws on the
                ' first line, before either text is appended.
                SET_TEXT_STYLE(Acad_text2, Text_style.Item("STEXT"))
                Acad_text2.Height = HeightText
                Acad_text2.TextString = Text2
                Acad_text2.Layer = LayerText
                Acad_text2.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text2)
                acTrans.AddNewlyCreatedDBObject(Acad_text2, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A fixed message covers every failure here, the same text the KHT routines use.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-left group with fixed sizes (rise 250, run 330) that takes Double coordinates, so
    ''' fractional positions are kept. Example: x1 = 1000.5, y1 = 0, Bankinh = 100 and a zero offset
    ''' give elbow (1000.5, 250), run end (670.5, 250), circle centre (570.5, 250), symbol at
    ''' (545.5, 200) and content at (690.5, 270).
    ''' </summary>
    Public Sub KHT_tren_trai_1(ByVal x1 As Double, 'x1 y1 điểm leader
                         ByVal y1 As Double,
                         ByVal khoang_cach As Double,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Double,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Double, ByVal y0 As Double)
        ' These Integer locals combine with the Double arguments. The sums below become Double
        ' before being stored as Decimal.
        Dim cao_led As Integer = 250
        Dim dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities stay in this transaction until Commit at the end.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' Decimal plus Double gives Double, so these Point3d values carry the caller's
                ' fractions.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach right of the first; khoang_cach is a Double here,
                ' like the coordinates.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle's right edge meets the run end because the centre lies one radius to
                ' its left.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 1.25 radii left of the run end and half a radius below
                ' the run.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text is anchored at the run end, 20 right and 20 up.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The fixed message does not name the failing step, and the group is not kept.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-left group like KHT_tren_trai_1 but with Integer inputs, the caller's cao_led and a fixed
    ''' run of 330. Example: x1 = 0, y1 = 0, cao_led = 400, khoang_cach = 100, Bankinh = 80 and a
    ''' zero offset give elbow (0, 400), run end (-330, 400), second foot (100, 0), circle centre
    ''' (-410, 400), symbol at (-430, 360) and content at (-310, 420).
    ''' </summary>
    Public Sub KHT_tren_trai_1_cao(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal cao_led As Integer,
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Only the run length is fixed here; the rise comes from the cao_led argument.
        Dim dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The whole group is committed together at the end, or dropped together on failure.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' A negative cao_led puts the elbow and run below the foot, turning this into a
                ' downward group.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader rises vertically cao_led units and then runs 330 left.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg slants from khoang_cach right of the foot to the same elbow.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The centre one radius left of Line2 makes the circle touch the run end.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts a quarter radius left of the centre and half a radius
                ' down, computed in Double.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the run end and 20 above the run.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' On failure only this fixed message is shown, and no entity of the group remains.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
#Region "khoan nhồi"
    ''' <summary>
    ''' khoan nhồi
    ''' </summary>
    ''' <param name="x1">x sị trr</param>
    ''' <param name="y1">y</param>
    ''' <param name="TextKyHieu">tên</param>
    ''' <param name="HeightText">chiều cao text</param>
    Public Sub KHT_coc_khoan_nhoi(ByVal x1 As Integer, ByVal y1 As Integer,
                             ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                             ByVal TextNoiDung As String,
                             ByVal TextKyHieu As String,
                             ByVal HeightText As Double,
                             ByVal WidthText As Double,
                             ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)

        ' Draws a circle whose rightmost point is (x1, y1), plus two texts turned vertical; no
        ' leader is drawn. Any failure shows a message and nothing is kept. Example: x1
        ' = 0, y1 = 0 and Bankinh = 300 put the circle centre at (-300, 0), the symbol text at
        ' (-150, -100) and the content text at (-36, 100).
        Try
            ' If no drawing is open, the next line throws and the catch below shows its message.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The circle and both texts are committed together at the end, or rolled back
            ' together.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '------------------------------------------------
                Dim obj_arrow As New Circle()
                obj_arrow.SetDatabaseDefaults()

                ' The centre is shifted only in x, so the circle's centre stays at height y1.
                obj_arrow.Center = New Point3d(x1 - Bankinh + x0, y1 + y0, 0)
                obj_arrow.Radius = Bankinh
                ' The circle's layer comes from mdl_setup_sxcad.LA_KHAC() rather than from an
                ' argument, while both texts take LayerText. That call runs inside the Try, so a
                ' failure there is reported like any other.
                obj_arrow.Layer = mdl_setup_sxcad.LA_KHAC()

                blockTblRcrd.AppendEntity(obj_arrow)
                acTrans.AddNewlyCreatedDBObject(obj_arrow, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text1   
                Dim Acad_text1 As New DBText()      'khai báo kiểu cho KHT
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' Half a radius left and a third of a radius down from (x1, y1), in Double.
                ' Bankinh = 100 gives offsets of 50 and 33.33.
                Acad_text1.Position = New Point3d(x1 - Bankinh / 2 + x0, y1 - Bankinh / 3 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                ' Rotation is in radians, so π/2 turns the baseline to point up and the text reads
                ' from bottom to top starting at Position.
                Acad_text1.Rotation = Math.PI / 2 'quay cái text
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText

                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text2
                Dim Acad_text2 As New DBText()
                Acad_text2.SetDatabaseDefaults()
                ' The 36 and 100 offsets do not scale with Bankinh or HeightText. Only the symbol
                ' text's position follows the radius.
                Acad_text2.Position = New Point3d(x1 - 36 + x0, y1 + 100 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text2, Text_style.Item("STEXT"))
                ' This text gets the same quarter-turn as the symbol text, so both read in the
                ' same direction.
                Acad_text2.Rotation = Math.PI / 2 'quay cái text
                Acad_text2.Height = HeightText
                Acad_text2.TextString = TextNoiDung  ' "TRỤC 1/A"
                Acad_text2.Layer = LayerText
                Acad_text2.WidthFactor = WidthText

                blockTblRcrd.AppendEntity(Acad_text2)
                acTrans.AddNewlyCreatedDBObject(Acad_text2, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' This message names the routine, unlike the generic text used by the leader routines.
            MsgBox("Err KHT_coc_khoan_nhoi", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
#Region "KHT_duoi_trai"
    ''' <summary>
    ''' Down-left group with fixed sizes: the elbow is 250 straight below the foot and the run goes
    ''' 330 left. Example: x1 = 0, y1 = 0, khoang_cach = 200, Bankinh = 100 and a zero offset give
    ''' elbow (0, -250), run end (-330, -250), second foot (200, 0), circle centre (-430, -250),
    ''' symbol at (-455, -300) and content at (-310, -230).
    ''' </summary>
    Public Sub KHT_duoi_trai_1(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT  
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' The rise and run are Const, so they cannot be changed at run time and shape every call
        ' alike.
        Const cao_led As Integer = 250
        Const dai_led As Integer = 330

        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The group's entities are held in this transaction and kept only if Commit is
            ' reached.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' Subtracting cao_led puts the elbow and run 250 below the foot, so the group
                ' hangs under the point it marks.
                Dim Line1_y As Decimal = 0 - cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = 0 - cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader drops vertically to the elbow, then runs left to Line2.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' The SDIM25 style must be present. Item throws otherwise, and the group is not
                ' committed.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach right of the first, so the two legs meet at the
                ' elbow below.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0)) ' tính góc nghiêng
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle is placed one radius left of the run end so its right edge meets
                ' Line2.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts 1.25 radii left of the run end and half a radius below
                ' the run.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 above the run, which here means between the run and
                ' the foot above it.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A fixed message reports the failure, and nothing from this call stays in the
            ' drawing.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Down-left group as KHT_duoi_trai_1, but the drop below the foot is the caller's cao_led. The
    ''' run stays a fixed 330. Example: cao_led = 400 with x1 = 0, y1 = 0 puts the elbow at (0,
    ''' -400) and the run end at (-330, -400).
    ''' </summary>
    Public Sub KHT_duoi_trai_1_cao(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal cao_led As Integer,
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT  
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Only the run is fixed; the drop comes from the argument.
        Const dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The entities are committed together at the end or discarded together on any
            ' exception.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' The elbow is cao_led below the foot. A negative cao_led lifts the group above
                ' the foot instead.
                Dim Line1_y As Decimal = 0 - cao_led + y1
                Dim Line2_x As Decimal = 0 - dai_led + x1
                Dim Line2_y As Decimal = 0 - cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader drops vertically from the foot to the elbow, then runs left.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg starts khoang_cach right of the foot and meets the first at the
                ' elbow.
                obj_leader.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0)) ' tính góc nghiêng
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius left of Line2 puts the circle's right edge on the run end.
                Objcirc.Center = New Point3d(Line2_x - Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts a quarter radius left of the circle centre, half a radius
                ' below the run.
                Acad_text1.Position = New Point3d(Line2_x - Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text is 20 right of the run end and 20 above the run.
                Acad_text.Position = New Point3d(Line2_x + 20 + x0, Line2_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The fixed message is all the user sees, and the group is rolled back.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
    Public Function ghi_chu_truc(ByVal x1 As Integer, ByVal y1 As Integer,
                                 ByVal Bankinh As Integer,
                                 ByVal Layer As String, ByVal x0 As Integer, ByVal y0 As Integer) As Object
        ' Any failure shows a message, and the circle is not kept.
        Try
            ' MdiActiveDocument is Nothing with no drawing open, which makes the next line throw
            ' into the catch.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The single circle is committed only when the block completes.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults()
                ' The circle is centred on the point itself, with no shift by the radius, unlike
                ' the KHT circles that touch a run end.
                Objcirc.Center = New Point3d(x1 + x0, y1 + y0, 0)
                Objcirc.Radius = Bankinh
                ' Setting Layer to a name the drawing does not have throws, and the catch then
                ' reports it.
                Objcirc.Layer = Layer
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err ghi_chu_truc", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Function
    Public Sub Thep_tron(ByVal x1 As Integer, ByVal y1 As Integer,
                         ByVal so_luong_thep_tron As Integer,
                         ByVal Bankinh_nho As Integer,
                         ByVal Bankinh_lon As Integer,
                         ByVal Layer As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' A failure anywhere in the loop shows a message, and because Commit is never
        ' reached none of the circles or fills are kept.
        Try
            ' With no open drawing the next line throws, and the catch shows the Thep_tron
            ' message.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Every circle and fill in the ring belongs to this single transaction.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' The loop runs so_luong_thep_tron times. A count of zero or less gives an empty
                ' range, so the division below never runs and an empty transaction is committed.
                For i As Integer = 0 To so_luong_thep_tron - 1
                    ' Angles step by 2π/n counterclockwise from the +x direction. With n = 4 they
                    ' are 0, π/2, π and 3π/2.
                    Dim goc As Double = 2 * Math.PI / so_luong_thep_tron * i
                    ' The centres lie on a ring of radius Bankinh_lon - Bankinh_nho, so each small
                    ' circle reaches out exactly to Bankinh_lon. Example: Bankinh_lon = 500,
                    ' Bankinh_nho = 25 and n = 4 give centres (475, 0), (0, 475), (-475, 0) and
                    ' (0, -475) around (x1, y1), up to floating rounding.
                    Dim dx As Double = (Bankinh_lon - Bankinh_nho) * Math.Cos(goc)
                    Dim dy As Double = (Bankinh_lon - Bankinh_nho) * Math.Sin(goc)
                    '-----------------------------------------------------------------vẽ đoạn tròn
                    Dim Objcirc As New Circle()
                    Objcirc.SetDatabaseDefaults()
                    ' The Double ring offsets are added to the Integer centre and offset, so the
                    ' centres keep their fractions.
                    Objcirc.Center = New Point3d(x1 + dx + x0, y1 + dy + y0, 0)
                    Objcirc.Radius = Bankinh_nho
                    Objcirc.Layer = Layer
                    blockTblRcrd.AppendEntity(Objcirc)
                    ' The circle is appended and registered before its ObjectId is read just
                    ' below, because only a database-resident circle has an id that can serve as a
                    ' hatch boundary.
                    acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                    '-----------------------------------------------------------------tô đặc
                    Dim acObjIdColl As New ObjectIdCollection()
                    acObjIdColl.Add(Objcirc.ObjectId)
                    Dim acHatch As New Hatch()
                    ' The hatch is put into model space before its pattern and loop are set, so it
                    ' is already in the database when it is tied to the circle by ObjectId.
                    blockTblRcrd.AppendEntity(acHatch)
                    acTrans.AddNewlyCreatedDBObject(acHatch, True)
                    acHatch.SetDatabaseDefaults()
                    ' The predefined solid pattern fills the whole area inside the loop.
                    acHatch.SetHatchPattern(HatchPatternType.PreDefined, "solid")
                    acHatch.SetHatchPattern(acHatch.PatternType, acHatch.PatternName)
                    ' Associative keeps the fill linked to its boundary circle, so later edits to
                    ' that circle also reshape the fill.
                    acHatch.Associative = True
                    ' The circle becomes the outermost boundary loop, so the fill covers the full
                    ' disc.
                    acHatch.AppendLoop(HatchLoopTypes.Outermost, acObjIdColl)
                    ' EvaluateHatch builds the fill geometry from the loop just appended.
                    acHatch.EvaluateHatch(True)
                    ' The fill takes the same Layer argument as its circle.
                    acHatch.Layer = Layer
                Next
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' Because the catch wraps the whole loop, one failing circle means the message appears
            ' once and no part of the ring is kept.
            MsgBox("Err Thep_tron", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws two circles with a common centre at (x1 + x0, y1 + y0) and radii Bankinh_lon and
    ''' Bankinh_nho. Example: 500 and 450 give two rings 50 apart.
    ''' </summary>
    Public Sub Duong_tron_ckn(ByVal x1 As Integer, ByVal y1 As Integer,
                              ByVal Bankinh_nho As Integer,
                              ByVal Bankinh_lon As Integer,
                              ByVal Layer As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Both circles are committed together or not at all.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-----------------------------------------------------------------đường tròn lớn
                Dim Objcirc_lon As New Circle()
                Objcirc_lon.SetDatabaseDefaults()
                ' The larger circle is centred on the given point, with no shift by the radius.
                Objcirc_lon.Center = New Point3d(x1 + x0, y1 + y0, 0)
                Objcirc_lon.Radius = Bankinh_lon
                Objcirc_lon.Layer = Layer
                ' A fixed colour index is set on each circle, so their colour no longer follows
                ' the layer.
                Objcirc_lon.ColorIndex = 6
                blockTblRcrd.AppendEntity(Objcirc_lon)
                acTrans.AddNewlyCreatedDBObject(Objcirc_lon, True)
                '-----------------------------------------------------------------đường tròn nhỏ
                Dim Objcirc_nho As New Circle()
                Objcirc_nho.SetDatabaseDefaults()
                ' The inner circle shares the outer circle's centre. Its radius is not checked
                ' against Bankinh_lon, so the order of the two radii is up to the caller.
                Objcirc_nho.Center = New Point3d(x1 + x0, y1 + y0, 0)
                Objcirc_nho.Radius = Bankinh_nho
                Objcirc_nho.Layer = Layer
                Objcirc_nho.ColorIndex = 6
                blockTblRcrd.AppendEntity(Objcirc_nho)
                acTrans.AddNewlyCreatedDBObject(Objcirc_nho, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The message names this routine, and neither circle remains after a failure.
            MsgBox("Err Duong_tron_ckn", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a leader from (x1, y1) to an elbow at (x1 + DaiX, y1 + DaiY), then a run L long to the
    ''' right, a circle at the run end and two texts. Example: x1 = 0, y1 = 0, DaiX = 200, DaiY =
    ''' 300, L = 400, Bankinh = 100 and a zero offset give elbow (200, 300), run end (600, 300),
    ''' circle centre (700, 300), symbol at (675, 250) and content at (300, 325).
    ''' </summary>
    Public Sub KH_phai(ByVal x1 As Integer, ByVal y1 As Integer,
                       ByVal DaiX As Integer, ByVal DaiY As Integer,
                       ByVal L As Integer,
                       ByVal LayerLeader As String,
                       ByVal Bankinh As Integer,
                       ByVal TextNoiDung As String,
                       ByVal TextKyHieu As String,
                       ByVal HeightText As Double,
                       ByVal WidthText As Double,
                       ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' With no open drawing, the next line throws and the catch shows this routine's
            ' message.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The leader, circle and both texts belong to one transaction that only Commit makes
            ' permanent.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1 + DaiX
                Dim Line1_y As Decimal = y1 + DaiY
                Dim Line2_x As Decimal = Line1_x + L
                Dim Line2_y As Decimal = Line1_y
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' Only one leader is drawn here, from the start through the elbow to the run end.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' SDIM25 must exist in the drawing, or this lookup throws and the group is rolled
                ' back.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius past the run end puts the circle's left edge on Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' Line2_x - L is the elbow's x, so the content text starts 100 right of the elbow
                ' and 25 above the run. An L below 100 starts it past the run end.
                Acad_text.Position = New Point3d(Line2_x - L + 100 + x0, Line2_y + 25 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The message names the routine and is shared with KH_phai_2P.
            MsgBox("Err ghi ký hiệu thép KH_PHAI", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Like KH_phai, but the caller gives the bend point (x2, y2) directly instead of an offset
    ''' from the start. Example: x1 = 0, y1 = 0, x2 = 200, y2 = 300, L = 400, Bankinh = 100 and a
    ''' zero offset give run end (600, 300), circle centre (700, 300), symbol at (675, 250) and
    ''' content at (300, 325).
    ''' </summary>
    Public Sub KH_phai_2P(ByVal x1 As Integer, ByVal y1 As Integer,
                          ByVal x2 As Integer, ByVal y2 As Integer,
                          ByVal L As Integer,
                          ByVal LayerLeader As String,
                          ByVal Bankinh As Integer,
                          ByVal TextNoiDung As String,
                          ByVal TextKyHieu As String,
                          ByVal HeightText As Double,
                          ByVal WidthText As Double,
                          ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' If no drawing is active, the next line throws into the catch and nothing is drawn.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All four entities are kept only if the Commit at the end runs.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line2_x As Decimal = x2 + L
                Dim Line2_y As Decimal = y2
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The leader's vertices are the arrow point, the caller's bend and the run end.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(x2 + x0, y2 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' A missing SDIM25 style throws here and ends the routine through the catch.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle touches the run end from the right, since its centre is one radius
                ' past Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts a quarter radius left of the circle centre and half a
                ' radius down; the fractions are computed in Double.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' Line2_x - L equals x2, so the content text starts 100 right of the bend and 25
                ' above the run.
                Acad_text.Position = New Point3d(Line2_x - L + 100 + x0, Line2_y + 25 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The message text is the same as KH_phai's.
            MsgBox("Err ghi ký hiệu thép KH_PHAI", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Draws two horizontal leaders along height y1, ending at x1 + Dai, with a circle at that end
    ''' and two texts. Example: x1 = 0, y1 = 0, Dai = 500, Bankinh = 100 and a zero offset give
    ''' leaders over 0 to 500 and 170 to 500, circle centre (600, 0), symbol at (575, -50) and
    ''' content at (270, 25).
    ''' </summary>
    Public Sub KHT_phai(ByVal x1 As Integer, ByVal y1 As Integer,
                        ByVal Dai As Integer,
                        ByVal LayerLeader As String,
                        ByVal Bankinh As Integer,
                        ByVal TextNoiDung As String,
                        ByVal TextKyHieu As String,
                        ByVal HeightText As Double,
                        ByVal WidthText As Double,
                        ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' MdiActiveDocument is Nothing without an open drawing, and the following line then
            ' throws into the catch.
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' Both leaders, the circle and the texts are committed as one unit at the end.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' Line1 equals the start point, so the first leader's first two vertices coincide
                ' and it appears as a single horizontal run Dai long.
                Dim Line1_y As Decimal = y1
                Dim Line2_x As Decimal = x1 + Dai
                Dim Line2_y As Decimal = y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' The SDIM25 style is required. Its absence throws here and nothing is kept.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' Because Line1_y = y1, this leader's first two vertices are both (Line2_x - 330,
                ' y1), so it covers the last 330 units of the run. With Dai under 330 it starts
                ' left of x1.
                obj_leader.AppendVertex(New Point3d(Line2_x - 330 + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x - 330 + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius past the run end makes the circle's left edge meet Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' it.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' Line2_x - 330 + 100 puts the content text 230 left of the run end, whatever Dai
                ' is, and 25 above the run.
                Acad_text.Position = New Point3d(Line2_x - 330 + 100 + x0, Line2_y + 25 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A fixed message reports any failure, and the group is rolled back.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-right group with fixed sizes: a rise of 250 and a run of 330, with the elbow straight
    ''' above the foot. Example: x1 = 0, y1 = 0, khoang_cach = 200, Bankinh = 100 and a zero offset
    ''' give elbow (0, 250), run end (330, 250), second foot (-200, 0), circle centre (430, 250),
    ''' symbol at (405, 200) and content at (20, 270).
    ''' </summary>
    Public Sub KHT_tren_phai_1(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' These fixed sizes match the ones used by KHT_tren_trai_1 and KHT_duoi_trai_1, so those
        ' variants mirror this one.
        Dim cao_led As Integer = 250
        Dim dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities wait in this transaction, and only Commit keeps them.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' The elbow has the same x as the foot, so the first leg is vertical and 250 long.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader goes up the vertical leg, then 330 to the right.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' A missing SDIM25 style throws here, and the group is not kept.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg leans in from khoang_cach left of the foot to the top of the
                ' vertical leg.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius right of Line2 makes the circle touch the run end.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts a quarter radius left of the circle centre and half a
                ' radius below the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the vertical leg and 20 above the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' The fixed message does not say which step failed, and nothing is drawn.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Up-right group as KHT_tren_phai_1, but the rise is the caller's cao_led and the run stays at
    ''' 330. Example: cao_led = 400 with x1 = 0, y1 = 0 gives elbow (0, 400) and run end (330, 400).
    ''' </summary>
    Public Sub KHT_tren_phai_1_CAO(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal cao_led As Integer,
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Only the run length is fixed; the rise comes from the argument.
        Dim dai_led As Integer = 330
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The whole group is committed at the end or rolled back on any exception.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' A negative cao_led puts the elbow below the foot, so the group then hangs
                ' downward.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader rises vertically cao_led units and then runs right.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg starts khoang_cach left of the foot and ends at the shared elbow.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle's left edge touches the run end, because the centre is one radius
                ' past Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text's offsets from the circle centre are a quarter and a half
                ' radius, computed in Double.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text is 20 right of the vertical leg and 20 above the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' Only the fixed message is shown, and the group is discarded.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#Region "KHT_duoi_phai"
    ''' <summary>
    ''' Down-right group with fixed sizes that takes Double coordinates: the elbow is 250 straight
    ''' below the foot and the run goes 330 right. Example: x1 = 0, y1 = 0, khoang_cach = 200,
    ''' Bankinh = 100 and a zero offset give elbow (0, -250), run end (330, -250), second foot
    ''' (-200, 0), circle centre (430, -250), symbol at (405, -300) and content at (20, -230).
    ''' </summary>
    Public Sub KHT_duoi_phai_1(ByVal x1 As Double, 'x1 y1 điểm leader
                         ByVal y1 As Double,
                         ByVal khoang_cach As Double,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Double,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Double, ByVal y0 As Double)

        ' These Const Integers mix with the Double arguments, so every sum below is computed in
        ' Double.
        Const cao_led As Integer = 250
        Const dai_led As Integer = 330

        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' One transaction holds all entities, so they are kept together or not at all.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' Subtracting cao_led puts the elbow below the foot. Storing the Double sum in a
                ' Decimal throws OverflowException for NaN or infinite inputs, and the catch
                ' reports it.
                Dim Line1_y As Decimal = 0 - cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = 0 - cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader drops vertically from the foot to the elbow, then runs right.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' The SDIM25 lookup throws if the style is missing, and the group is not
                ' committed.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach left of the first, so both legs meet at the elbow
                ' below.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0)) ' tính góc nghiêng
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius right of Line2 puts the circle's left edge on the run end.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu       
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the vertical leg and 20 above the run,
                ' between the run and the foot.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A failure here ends with the fixed message, and nothing from the group remains.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Down-right group as KHT_duoi_phai_1, but with Integer inputs and the caller's cao_led; the
    ''' run is fixed at 330. Example: cao_led = 400 with x1 = 0, y1 = 0 gives elbow (0, -400) and
    ''' run end (330, -400).
    ''' </summary>
    Public Sub KHT_duoi_phai_1_cao(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal cao_led As Integer,
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)

        ' Only the run is fixed; the drop comes from cao_led.
        Const dai_led As Integer = 330

        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities are committed together at the end, or dropped together on any
            ' exception.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' The elbow is cao_led below the foot. A negative cao_led would put it above.
                Dim Line1_y As Decimal = 0 - cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = 0 - cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader goes down the vertical leg and then right along the run.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg starts khoang_cach left of the foot and meets the vertical leg at
                ' the elbow.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0)) ' tính góc nghiêng
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The circle's left edge meets the run end, since the centre is one radius past
                ' Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text starts a quarter radius left of the circle centre and half a
                ' radius below the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the vertical leg and 20 above the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn        
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' Any exception gives this fixed message, and the group is rolled back.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Down-right group where both the drop cao_led and the run dai_led come from the caller, with
    ''' the elbow straight below the foot. Example: x1 = 0, y1 = 0, cao_led = 300, dai_led = 500,
    ''' khoang_cach = 100, Bankinh = 80 and a zero offset give elbow (0, -300), run end (500, -300),
    ''' second foot (-100, 0), circle centre (580, -300), symbol at (560, -340) and content at (20,
    ''' -280).
    ''' </summary>
    Public Sub KHT_duoi_phai_0(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String,
                         ByVal cao_led As Integer,
                         ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)

        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' The group's entities are held in this transaction and kept only when Commit runs.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' The elbow and run are cao_led below the foot, and the run reaches dai_led to the
                ' right. A negative dai_led turns the run left, toward the foot's other side.
                Dim Line1_y As Decimal = 0 - cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = 0 - cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader drops vertically from the foot to the elbow, then runs along
                ' the horizontal.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' SDIM25 must exist, or the lookup throws and nothing is committed.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                ' Add the new object to the block table record and the transaction
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second foot is khoang_cach left of the first, at the same height.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0)) ' tính góc nghiêng
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' The centre sits one radius past the run end, so the circle touches Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------    tạo text  ---  2 dòng
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead) 'gọi biến Text_style cho nó link đến bảng Standard text (TextStyleTable)
                ' The symbol text's start is a quarter radius left of the circle centre and half a
                ' radius below the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the vertical leg and 20 above the run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn        
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' After the fixed message the Sub returns, and none of the group is kept.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Up-right group with a longer fixed run: a rise of 200 and a run of 650, with the elbow
    ''' straight above the foot. Example: x1 = 0, y1 = 0, khoang_cach = 200, Bankinh = 100 and a
    ''' zero offset give elbow (0, 200), run end (650, 200), second foot (-200, 0), circle centre
    ''' (750, 200), symbol at (725, 150) and content at (20, 220).
    ''' </summary>
    Public Sub KHT_tren_phai_detail(ByVal x1 As Integer, 'x1 y1 điểm leader
                         ByVal y1 As Integer,
                         ByVal khoang_cach As Integer,            'Đoạn thẳng Leader ngoài THANG_NGANG
                         ByVal LayerLeader As String,
                         ByVal Bankinh As Integer,    'BẰNG CHIỀU CAO TEXT_KHT 
                         ByVal TextNoiDung As String,
                         ByVal TextKyHieu As String,
                         ByVal HeightText As Double,
                         ByVal WidthText As Double,
                         ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' These fixed values give a horizontal run of 650, leaving more room for the content text
        ' than the 330 runs of the other fixed variants.
        Dim cao_led As Integer = 200
        Dim dai_led As Integer = 650
        Try
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            ' All entities wait in this transaction, and the Commit at the end keeps them
            ' together.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' mở bảng block 
                Dim blockTbl As BlockTable
                blockTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' bảng ghi model 
                Dim blockTblRcrd As BlockTableRecord
                blockTblRcrd = acTrans.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                '-------------------------------------------------------------------------
                Dim Line1_x As Decimal = x1
                ' The elbow shares the foot's x, so the first leg is vertical and 200 long.
                Dim Line1_y As Decimal = cao_led + y1
                Dim Line2_x As Decimal = dai_led + x1
                Dim Line2_y As Decimal = cao_led + y1
                '-----------------------------------------------------LEADER vẽ đến thép            
                Dim objLeader As New Leader()
                objLeader.SetDatabaseDefaults()
                ' The first leader rises vertically to the elbow and then runs 650 right.
                objLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                objLeader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                objLeader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                ' Dimension Style 
                Dim DimStyle_gt As DimStyleTable
                DimStyle_gt = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' A missing SDIM25 style throws here, and the group is rolled back.
                objLeader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                objLeader.HasArrowHead = True
                objLeader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(objLeader)
                acTrans.AddNewlyCreatedDBObject(objLeader, True)
                '----------------------------------------------------vẽ đoạn leader 
                Dim obj_leader As New Leader
                obj_leader.SetDatabaseDefaults()
                ' The second leg leans from khoang_cach left of the foot to the top of the
                ' vertical leg.
                obj_leader.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line1_x + x0, Line1_y + y0, 0))
                obj_leader.AppendVertex(New Point3d(Line2_x + x0, Line2_y + y0, 0))
                obj_leader.DimensionStyle = DimStyle_gt.Item("SDIM25")
                obj_leader.HasArrowHead = True
                obj_leader.Layer = LayerLeader
                blockTblRcrd.AppendEntity(obj_leader)
                acTrans.AddNewlyCreatedDBObject(obj_leader, True)
                '-----------------------------------------------------------------vẽ đoạn tròn
                Dim Objcirc As New Circle()
                Objcirc.SetDatabaseDefaults() 'khai báo từ giá trị mặc định
                ' A centre one radius right of the run end puts the circle's left edge on Line2.
                Objcirc.Center = New Point3d(Line2_x + Bankinh + x0, Line2_y + y0, 0)
                Objcirc.Radius = Bankinh
                Objcirc.Layer = LayerLeader
                blockTblRcrd.AppendEntity(Objcirc)
                acTrans.AddNewlyCreatedDBObject(Objcirc, True)
                '----------------------------------------------------------------------dòng text kí hiệu     
                Dim Acad_text1 As New DBText()
                Acad_text1.SetDatabaseDefaults()
                Dim Text_style As TextStyleTable
                Text_style = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' The symbol text starts 0.75 radius right of the run end and half a radius below
                ' the run.
                Acad_text1.Position = New Point3d(Line2_x + Bankinh - Bankinh / 4 + x0, Line2_y - Bankinh / 2 + y0, 0) 'vị trí 
                SET_TEXT_STYLE(Acad_text1, Text_style.Item("STEXT"))
                Acad_text1.Height = HeightText
                Acad_text1.TextString = TextKyHieu
                Acad_text1.Layer = LayerText
                Acad_text1.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text1)
                acTrans.AddNewlyCreatedDBObject(Acad_text1, True)
                '-------------------------------------------------------------------dòng text nội dung
                Dim Acad_text As New DBText
                Acad_text.SetDatabaseDefaults()
                ' The content text starts 20 right of the vertical leg and 20 above the long run.
                Acad_text.Position = New Point3d(Line1_x + 20 + x0, Line1_y + 20 + y0, 0) 'vị trí đường chỉ dẫn
                SET_TEXT_STYLE(Acad_text, Text_style.Item("STEXT"))
                Acad_text.Height = HeightText
                Acad_text.TextString = TextNoiDung
                Acad_text.Layer = LayerText
                Acad_text.WidthFactor = WidthText
                blockTblRcrd.AppendEntity(Acad_text)
                acTrans.AddNewlyCreatedDBObject(Acad_text, True)
                ' đồng hoàn thành mọi thứ 
                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            ' A fixed message reports the failure, and no entity from the group stays in the
            ' drawing.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
End Module
