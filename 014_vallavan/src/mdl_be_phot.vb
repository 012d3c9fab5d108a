' Draws numbered callouts into model space of the active drawing. Each Sub runs one transaction
' and adds two three-vertex leaders: one from (x1, y1) and one that starts khoang_cach along the
' same horizontal line. Both leaders run to a shared shoulder and then along a shared horizontal
' segment to an end point. All Subs but KHT_tren_phai_tuybien1 also add a circle of radius Bankinh
' touching that end, with TextKyHieu inside it; every Sub adds TextNoiDung near the shoulder or
' end. The Subs differ in direction (up or down, right or left), in whether cao_led and dai_led
' are parameters or fixed numbers, and in whether the first segment is vertical or slanted by 100.
' They share no state, and every point is worked out in local x1/y1 terms and then shifted by
' x0/y0.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Module mdl_be_phot

    ''''phía trên tay phải
    Sub KHT_tren_phai_tuybien1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal TextNoiDung As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Draws the two-leader callout with only a content text and no circle or symbol. Example
        ' with x1 = 0, y1 = 0, cao_led = 200, dai_led = 400, khoang_cach = 150 and x0 = y0 = 0:
        ' the arrows sit at (0, 0) and (-150, 0), both leaders meet at the shoulder (100, 200) and
        ' end at (400, 200), and the text starts at (120, 220).
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            ' Every entity below is created inside this one transaction. Leaving the Using block
            ' without Commit disposes and aborts it, so an exception midway never leaves half a
            ' callout in the drawing.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                ' Model space is taken from the block table by its fixed name rather than from the
                ' current space, so the callout goes to model space even while a layout is active.
                ' It is opened for write because entities are appended to it.
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' These four values are the shoulder (sotudautien1, sotusecond1) and the end
                ' (sotuthird1, sotufourth1) in local coordinates, before x0/y0 are added. The
                ' fixed 100 moves the shoulder right of x1, so the first segment slants.
                Dim sotudautien1 As Decimal = x1 + 100
                Dim sotusecond1 As Decimal = cao_led + y1
                ' dai_led is measured from x1, not from the shoulder, so the horizontal segment is
                ' dai_led - 100 long: 300 for dai_led = 400.
                Dim sotuthird1 As Decimal = dai_led + x1
                ' The shoulder and the end get the same y, which is what keeps the second segment
                ' of each leader horizontal.
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                ' SetDatabaseDefaults first gives the new leader the working database's current
                ' settings; the style and layer set below then replace the ones that matter here.
                dgLeader.SetDatabaseDefaults()
                ' Vertices are appended in drawing order. The first vertex is where a leader's
                ' arrowhead is drawn, and every coordinate adds x0 and y0, which moves the whole
                ' callout as one piece.
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))


                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                ' The dimension style is looked up by name. If the drawing lacks it, the indexer
                ' throws, the transaction is never committed and the message box below appears, so
                ' the style has to exist before any of these Subs is called.
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                ' The arrowhead is switched on explicitly rather than left to the defaults.
                dgLeader.HasArrowHead = True
                ' LayerLeader has to name a layer that already exists in the drawing; both leaders
                ' use it.
                dgLeader.Layer = LayerLeader
                ' AppendEntity adds the leader to model space and AddNewlyCreatedDBObject hands it
                ' to the transaction. Both calls are needed, in this order, for the object to be
                ' saved on Commit or dropped on abort.
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second leader differs only in its first vertex, khoang_cach left of x1 on
                ' the same y1 line. It reuses the shoulder and the end, so two arrows point at two
                ' spots while the shared stretch is drawn twice on top of itself. With khoang_cach
                ' = 0 the two leaders coincide.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                ' It takes the same named dimension style, so both arrows look alike.
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                'create dbtext
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' A separate DBText object is built for the content string; nothing here wraps or
                ' measures it, so long strings simply run on to the right.
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts 20 units right of and above the shoulder; with the
                ' shoulder at (100, 200) its insertion point is (120, 220). DBText keeps its
                ' default left alignment, so Position is the left end of the baseline.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                ' The text style record is found by name, like the dimension style, and passed
                ' with the text to SET_TEXT_STYLEc. A missing name throws and aborts the whole
                ' callout.
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                ' Height and WidthFactor are assigned after the style call, so these two parameter
                ' values are what the entity ends up with.
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                ' LayerText may differ from LayerLeader, so text and linework can sit on different
                ' layers; it also has to exist already.
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit comes only after all three entities are appended; anything that throws
                ' before this line leaves the drawing unchanged.
                tr.Commit()
            End Using

        Catch ex As Exception
            ' The message is fixed and ex is not used, so the user learns only that the callout
            ' was not drawn, not which step failed.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''phía trên tay phải
    Sub KHT_tren_phai_tuybien(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Same leaders as KHT_tren_phai_tuybien1, plus a circle of radius Bankinh hanging off the
        ' end and TextKyHieu inside it. The shoulder is at (x1 + 100, y1 + cao_led) and the end at
        ' (x1 + dai_led, y1 + cao_led), shared by both leaders.
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 1000, y1 = 500, cao_led = 250 and dai_led = 330 give the shoulder
                ' (1100, 750) and the end (1330, 750) before x0/y0 are added.
                Dim sotudautien1 As Decimal = x1 + 100
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                ' The style lookup happens once; the table object is reused for the second leader.
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' With khoang_cach = 200 and x1 = 1000, the second arrow is at (800, 500) and the
                ' first at (1000, 500); both slant up to the shoulder (1100, 750).
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                ' The circle gets defaults first, like the leaders, so only center, radius and
                ' layer differ from the current settings.
                cen11.SetDatabaseDefaults()
                ' The center x is the end x plus Bankinh. With the end at (1330, 750) and Bankinh
                ' = 50 the center is (1380, 750), so the circle's leftmost point is exactly the
                ' leader's end and the line stops on the circle.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                ' Bankinh is an Integer, so the radius is always a whole number of drawing units.
                cen11.Radius = Bankinh
                ' The circle goes on the leader layer, not the text layer.
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                ' The text style table is opened once here and reused for both texts.
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' Bankinh / 4 and Bankinh / 2 use floating-point division, so an odd radius gives
                ' fractional offsets. With center (1380, 750) and Bankinh = 50 the symbol starts
                ' at (1367.5, 725): a quarter radius left of the center and half a radius below.
                ' Nothing scales the text to the circle, so a long string or a HeightText much
                ' larger than Bankinh runs past its edge.
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                ' TextKyHieu goes inside the circle; TextNoiDung goes above the shoulder further
                ' down.
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' With the shoulder at (1100, 750) the content text starts at (1120, 770), above
                ' the horizontal segment. Both texts share the height, width factor, style and
                ' layer.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' All five entities are committed together: two leaders, one circle, two texts.
                tr.Commit()
            End Using

        Catch ex As Exception
            ' The same fixed message as in the other Subs, so a failure here looks the same to the
            ' user as a failure anywhere else in this module.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    '''tên tiếng Anh
    ''''phía trên tay phải
    Sub KHT_tren_phai_tuybien0(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Differs from KHT_tren_phai_tuybien only in the shoulder: sotudautien1 is x1 with no
        ' +100, so the first segment rises straight up from (x1, y1) to (x1, y1 + cao_led). The
        ' circle and both texts are placed from the end and the shoulder by the same rules.
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Because the shoulder sits straight above x1, the content text at shoulder + 20
                ' starts 20 right of the arrow: x1 = 1000, y1 = 500 and cao_led = 250 put it at
                ' (1020, 770).
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                ' The horizontal segment runs from x1 itself, so it is the full dai_led long: 330
                ' for dai_led = 330.
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                ' The first leader's first two vertices share x, which makes its first segment
                ' vertical.
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' Here the second leader's first segment is the slanted one, from (x1 -
                ' khoang_cach, y1) up to (x1, y1 + cao_led), while the first leader's is vertical.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' With the end at (1330, 750) and Bankinh = 40 the center is (1370, 750); the
                ' circle spans x 1330 to 1410.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' For that circle the symbol starts at (1330 + 40 - 10, 750 - 20) = (1360, 730).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text is anchored at the shoulder, not the end, so it starts near the
                ' vertical segment rather than near the circle.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit is reached only when every lookup and property assignment above has
                ' succeeded.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''phía trên tay trai tên tiếng Anh
    Sub KHT_tren_trai_tuybien0(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Mirror image of KHT_tren_phai_tuybien0 to the left. The horizontal segment runs from the
        ' shoulder (x1, y1 + cao_led) leftward to x1 - dai_led, the second leader starts
        ' khoang_cach to the right of x1, and the circle hangs off the left end. The content text
        ' is anchored at the end point instead of the shoulder.
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' The shoulder again sits straight above x1, so the first leader's first segment
                ' is vertical.
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                ' 0 - dai_led + x1 puts the end dai_led to the left of x1; x1 = 1000 and dai_led =
                ' 330 give 670.
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                ' The arrow of the first leader sits at (x1, y1) after the offset, as on the
                ' right-hand side; only the later points flip.
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' khoang_cach is added here, where the right-hand Subs subtract it, so the second
                ' arrow lies on the side away from the horizontal segment: x1 = 1000 and
                ' khoang_cach = 200 give (1200, y1).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' The center is Bankinh left of the end, so the circle's rightmost point is the
                ' end: end x 670 and Bankinh = 50 give center x 620, the circle spanning 570 to
                ' 670.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol x is the center minus a quarter radius, 620 - 12.5 = 607.5; the y is
                ' half a radius below the end, as on the right-hand side.
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' Anchored at the end (sotuthird1, sotufourth1) plus 20 right and 20 up. With the
                ' end at (670, 750) the text starts at (690, 770), just right of where the circle
                ' meets the leader, and runs back toward the shoulder above the horizontal
                ' segment.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Nothing is added to the drawing until this Commit.
                tr.Commit()
            End Using

        Catch ex As Exception
            ' Any failure above, such as a missing style or layer, ends up in this message with
            ' nothing drawn.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub


    ''''phía trên tay trai
    Sub KHT_tren_trai_tuybien(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Step for step the same geometry and entities as KHT_tren_trai_tuybien0. cao_led and
        ' dai_led are parameters, the shoulder is straight above x1 and the horizontal segment
        ' runs left.
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 0, y1 = 0, cao_led = 150, dai_led = 400, x0 = 2000 and y0 = 0
                ' give, after the offset, the shoulder (2000, 150) and the end (1600, 150).
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                ' dai_led is subtracted, so a larger dai_led reaches further left; with 400 the
                ' end is 400 units left of x1.
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' In that example, khoang_cach = 100 puts the second arrow at (2100, 0), and its
                ' first segment slants up and left to the shoulder (2000, 150).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' With Bankinh = 40 the center is (-400 - 40 + 2000, 150) = (1560, 150), so the
                ' circle spans x 1520 to 1600 and touches the end.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol then starts at (-400 - 40 - 10 + 2000, 150 - 20) = (1550, 130).
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (-400 + 20 + 2000, 150 + 20) = (1620, 170), just
                ' right of the circle.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' One Commit for all five entities.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''tần''
    Sub KHT_tren_phai_11(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' cao_led is fixed at 100 here instead of being a parameter, so callers only choose the
        ' start point, the gap, the radius and the texts.
        Dim cao_led = 100
        ' dai_led is fixed at 330; with the shoulder at x1 + 100 the horizontal segment is 230
        ' long.
        Dim dai_led = 330
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' With x1 = 0 and y1 = 0 the shoulder is (100, 100) and the end (330, 100), so the
                ' first segment rises at 45 degrees.
                Dim sotudautien1 As Decimal = x1 + 100
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (-khoang_cach, 0) in that example, for instance (-150,
                ' 0), and slants more steeply... rather, less steeply, to the same shoulder (100,
                ' 100), since it has 250 units to cover sideways against 100 up.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 50 puts the center at (380, 100), so the circle spans x 330 to 430.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (330 + 50 - 12.5, 100 - 25) = (367.5, 75).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (120, 120), 20 right of and above the shoulder.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' The entities are kept only from this point on.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía trên tay trai
    Sub KHT_tren_trai_11(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Left-hand counterpart of KHT_tren_phai_11 with a shorter reach: cao_led is fixed at 100
        ' and dai_led at 300.
        Dim cao_led = 100
        Dim dai_led = 300
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Minus 100 slants the first segment up and to the left, toward the horizontal
                ' segment: x1 = 0 gives the shoulder (-100, 100) and the end (-300, 100), a
                ' horizontal segment 200 long.
                Dim sotudautien1 As Decimal = x1 - 100
                Dim sotusecond1 As Decimal = cao_led + y1
                ' The end is measured from x1, not from the shoulder, so it is 300 left of the
                ' arrow regardless of the 100 slant.
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (khoang_cach, 0), right of the first, e.g. (150, 0) for
                ' khoang_cach = 150; its first segment slants from there up to (-100, 100).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 50 gives the center (-350, 100), the circle spanning x -400 to -300.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (-300 - 50 - 12.5, 100 - 25) = (-362.5, 75).
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text is at end + 20, i.e. (-280, 120), left of the shoulder at -100,
                ' so it sits above the horizontal segment.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit adds both leaders, the circle and both texts at once.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía trên tay trai
    Sub KHT_tren_trai_111(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Same as KHT_tren_trai_11 except that the first segment is vertical and dai_led is fixed
        ' at 250, so the horizontal segment is the full 250 long.
        Dim cao_led = 100
        ' 250 is the shortest fixed dai_led in this module.
        Dim dai_led = 250
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 500 and y1 = 200 give the shoulder (500, 300) and the end (250,
                ' 300) before x0/y0 are added.
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' With khoang_cach = 100 the second arrow is at (600, 200).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 30 gives the center (220, 300), so the circle spans x 190 to 250.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (250 - 30 - 7.5, 300 - 15) = (212.5, 285).
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (270, 320).
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Nothing reaches the drawing before this line.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''dạ tác đủ'
    Sub KHT_tren_trai_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Taller fixed shoulder: cao_led 250 and dai_led 330, with the same left-hand,
        ' vertical-first layout as KHT_tren_trai_111.
        Dim cao_led = 250
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 0 and y1 = 0 give the shoulder (0, 250) and the end (-330, 250).
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (khoang_cach, 0) and slants up to (0, 250).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' With Bankinh = 40 the center is (-370, 250), the circle spanning x -410 to -330.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (-330 - 40 - 10, 250 - 20) = (-380, 230).
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (-310, 270), just right of the circle.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' The single Commit keeps the five entities together.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''dạ tác đủ'
    Sub KHT_tren_trai_1_cao(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal cao_led As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Only dai_led is fixed (330); cao_led comes from the caller, so the shoulder height
        ' varies while the reach stays the same. Called with cao_led = 250 it draws exactly what
        ' KHT_tren_trai_1 draws.
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' A negative cao_led puts the shoulder below y1 and gives the same points as
                ' KHT_duoi_trai_1_cao called with the positive value; for example cao_led = -250
                ' gives a shoulder y of y1 - 250.
                Dim sotusecond1 As Decimal = cao_led + y1
                ' Example: x1 = 200, y1 = 100 and cao_led = 400 give the shoulder (200, 500) and
                ' the end (-130, 500).
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow for that example with khoang_cach = 150 is at (350, 100).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' The circle is placed from the end only, so changing cao_led moves it up or down
                ' but never sideways.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol keeps its quarter-radius and half-radius offsets from the end
                ' whatever cao_led is.
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text also follows the end, 20 right and 20 up: (-110, 520) for that
                ' example.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit after every entity is appended.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''''phía dưới tay trai
    Sub KHT_duoi_trai_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Downward version of KHT_tren_trai_1: the same fixed 250 and 330, but cao_led is
        ' subtracted, so the shoulder and the horizontal segment lie below y1.
        Dim cao_led = 250
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' 0 - cao_led + y1 with y1 = 1000 gives a shoulder y of 750, below the arrow.
                Dim sotusecond1 As Decimal = 0 - cao_led + y1
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                ' The end shares that y, so the horizontal segment stays level at y1 - 250.
                Dim sotufourth1 As Decimal = 0 - cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' With x1 = 1000 and khoang_cach = 200 the second arrow is at (1200, 1000) and
                ' slants down to the shoulder (1000, 750).
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' With the end at (670, 750) and Bankinh = 50 the center is (620, 750).
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (607.5, 725); the half-radius drop is applied in both the
                ' upward and downward Subs.
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text is placed 20 up from the end even here: (690, 770), between the
                ' horizontal segment at 750 and the arrows at 1000.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit after the last append.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía dưới tay trai
    Sub KHT_duoi_trai_1_cao(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal cao_led As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' KHT_duoi_trai_1 with cao_led passed in; calling it with 250 reproduces that Sub exactly.
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' cao_led = 0 makes the shoulder the start point, so the first leader's first two
                ' vertices coincide; a negative value flips the callout upward.
                Dim sotusecond1 As Decimal = 0 - cao_led + y1
                ' Example: x1 = 0, y1 = 0 and cao_led = 100 give the shoulder (0, -100) and the
                ' end (-330, -100).
                Dim sotuthird1 As Decimal = 0 - dai_led + x1
                Dim sotufourth1 As Decimal = 0 - cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is khoang_cach to the right, at (khoang_cach, 0) in that
                ' example.
                dgLeaderCao.AppendVertex(New Point3d(x1 + khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' The circle center is (-330 - Bankinh, -100), so it touches the end from the
                ' left.
                cen11.Center = New Point3d(sotuthird1 - Bankinh + x0, sotufourth1 + y0, 0)

                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol offsets do not depend on cao_led.
                txtky.Position = New Point3d(sotuthird1 - Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)

                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (-310, -80) in that example.
                txtNoidung.Position = New Point3d(sotuthird1 + 20 + x0, sotufourth1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' The entities stay only if this Commit runs.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía trên tay phải
    Sub KHT_tren_phai_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Right-hand, upward layout with both lengths fixed, cao_led 250 and dai_led 330, and the
        ' first segment straight up from (x1, y1).
        Dim cao_led = 250
        Dim dai_led = 330
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 1000 and y1 = 500 give the shoulder (1000, 750) and the end (1330,
                ' 750).
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' With khoang_cach = 200 the second arrow is at (800, 500) and slants up to (1000,
                ' 750).
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 50 gives the center (1380, 750), the circle spanning x 1330 to 1430.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (1367.5, 725).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (1020, 770), 20 right of the vertical segment.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' One Commit for all five entities.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía trên tay phải
    Sub KHT_tren_phai_1_CAO(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal cao_led As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Same as KHT_tren_phai_1 but with cao_led from the caller; dai_led stays 330.
        Dim dai_led = 330
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' A negative cao_led gives the same points as KHT_duoi_phai_1_cao called with the
                ' positive value, e.g. -120 gives a shoulder at y1 - 120.
                Dim sotusecond1 As Decimal = cao_led + y1
                ' Example: x1 = 0, y1 = 0 and cao_led = 120 give the shoulder (0, 120) and the end
                ' (330, 120).
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (-khoang_cach, 0) in that example.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' The circle is placed from the end, so cao_led only shifts it vertically.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (20, 140) in that example.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit after the last append.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''''phía dưới tay phải
    Sub KHT_duoi_phai_1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Downward right-hand layout with the fixed 250 and 330: the shoulder is below y1 and the
        ' horizontal segment runs right.
        Dim cao_led = 250
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' Example: x1 = 0 and y1 = 0 give the shoulder (0, -250) and the end (330, -250).
                Dim sotusecond1 As Decimal = 0 - cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = 0 - cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (-khoang_cach, 0) and slants down to the shoulder.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 50 gives the center (380, -250).
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (367.5, -275).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text is anchored at the shoulder, 20 up: (20, -230), above the
                ' horizontal segment and below the arrows at y 0.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit keeps all five entities.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''''phía dưới tay phải
    Sub KHT_duoi_phai_1_cao(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal cao_led As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' KHT_duoi_phai_1 with cao_led from the caller; 250 gives identical output.
        Dim dai_led = 330
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' Example: cao_led = 400 with x1 = 0 and y1 = 0 gives the shoulder (0, -400) and
                ' the end (330, -400).
                Dim sotusecond1 As Decimal = 0 - cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = 0 - cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow again starts khoang_cach left of x1.
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Circle placement depends on dai_led and Bankinh only, not on cao_led, apart from
                ' its y.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (20, -380) in that example.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit after the last append.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''''''phía dưới tay phải
    Sub KHT_duoi_phai_0(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer,
        ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal cao_led As Integer, ByVal dai_led As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Downward right-hand layout with both cao_led and dai_led from the caller. It covers
        ' KHT_duoi_phai_1 (250, 330) and KHT_duoi_phai_1_cao (any cao_led, 330) as special cases.
        Try
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim sotudautien1 As Decimal = x1
                ' Example: x1 = 0, y1 = 0, cao_led = 150, dai_led = 500, x0 = 100 and y0 = 100
                ' give the arrow (100, 100), the shoulder (100, -50) and the end (600, -50).
                Dim sotusecond1 As Decimal = 0 - cao_led + y1
                ' dai_led = 0 puts the end on the shoulder, so the horizontal segment vanishes and
                ' the circle sits directly right of the shoulder.
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = 0 - cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' With Bankinh = 25 in that example the center is (625, -50).
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (500 + 25 - 6.25 + 100, -150 - 12.5 + 100) = (618.75,
                ' -62.5).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (120, -30), above the shoulder.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' One Commit for the whole callout.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
    ''''Detail
    Sub KHT_tren_phai_detail(ByVal x1 As Integer, ByVal y1 As Integer, ByVal khoang_cach As Integer, ByVal LayerLeader As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal HeightText As Double, ByVal WidthText As Double, ByVal LayerText As String, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Fixed lengths cao_led 200 and dai_led 650, the longest fixed reach in this module;
        ' otherwise laid out like KHT_tren_phai_1, with a vertical first segment going up and
        ' right.
        Dim cao_led = 200
        Dim dai_led = 650
        Try
            ' Top half left to right
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = Doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Example: x1 = 0 and y1 = 0 give the shoulder (0, 200) and the end (650, 200).
                Dim sotudautien1 As Decimal = x1
                Dim sotusecond1 As Decimal = cao_led + y1
                Dim sotuthird1 As Decimal = dai_led + x1
                Dim sotufourth1 As Decimal = cao_led + y1

                Dim dgLeader As Leader = New Leader()

                dgLeader.SetDatabaseDefaults()
                dgLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeader.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))

                Dim dimTab As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                dgLeader.DimensionStyle = dimTab("S.DIM25")
                dgLeader.HasArrowHead = True
                dgLeader.Layer = LayerLeader
                btr.AppendEntity(dgLeader)
                tr.AddNewlyCreatedDBObject(dgLeader, True)
                ' The Leader above into LayerLeader
                Dim dgLeaderCao As Leader = New Leader()
                dgLeaderCao.SetDatabaseDefaults()
                ' The second arrow is at (-khoang_cach, 0) and slants up to (0, 200).
                dgLeaderCao.AppendVertex(New Point3d(x1 - khoang_cach + x0, y1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotudautien1 + x0, sotusecond1 + y0, 0))
                dgLeaderCao.AppendVertex(New Point3d(sotuthird1 + x0, sotufourth1 + y0, 0))
                dgLeaderCao.DimensionStyle = dimTab("S.DIM25")
                dgLeaderCao.HasArrowHead = True
                dgLeaderCao.Layer = LayerLeader
                btr.AppendEntity(dgLeaderCao)
                tr.AddNewlyCreatedDBObject(dgLeaderCao, True)
                ' vòng tròn
                Dim cen11 As Circle = New Circle()
                cen11.SetDatabaseDefaults()
                ' Bankinh = 60 gives the center (710, 200), the circle spanning x 650 to 770.
                cen11.Center = New Point3d(sotuthird1 + Bankinh + x0, sotufourth1 + y0, 0)
                cen11.Radius = Bankinh
                cen11.Layer = LayerLeader
                btr.AppendEntity(cen11)
                tr.AddNewlyCreatedDBObject(cen11, True)
                'create dbtext
                Dim txtky As DBText = New DBText()
                txtky.SetDatabaseDefaults()
                Dim txtstyletab As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                ' The symbol starts at (650 + 60 - 15, 200 - 30) = (695, 170).
                txtky.Position = New Point3d(sotuthird1 + Bankinh - Bankinh / 4 + x0, sotufourth1 - Bankinh / 2 + y0, 0)
                SET_TEXT_STYLEc(txtky, txtstyletab("S.STEXT"))
                txtky.Height = HeightText
                txtky.TextString = TextKyHieu
                txtky.Layer = LayerText
                txtky.WidthFactor = WidthText
                btr.AppendEntity(txtky)
                tr.AddNewlyCreatedDBObject(txtky, True)
                'create dbtext
                Dim txtNoidung As DBText = New DBText()
                txtNoidung.SetDatabaseDefaults()
                ' The content text starts at (20, 220), leaving most of the 650-unit horizontal
                ' segment free to its right.
                txtNoidung.Position = New Point3d(sotudautien1 + 20 + x0, sotusecond1 + 20 + y0, 0)
                SET_TEXT_STYLEc(txtNoidung, txtstyletab("S.STEXT"))
                txtNoidung.Height = HeightText
                txtNoidung.TextString = TextNoiDung
                txtNoidung.Layer = LayerText
                txtNoidung.WidthFactor = WidthText
                btr.AppendEntity(txtNoidung)
                tr.AddNewlyCreatedDBObject(txtNoidung, True)
                ' Commit adds both leaders, the circle and both texts together.
                tr.Commit()
            End Using

        Catch ex As Exception
            ' Shown for any exception inside this Sub; nothing from this call remains in the
            ' drawing.
            MsgBox("Err Leader", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub
End Module
