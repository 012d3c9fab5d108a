' Draws rebar shapes as open polylines in the model space of the active AutoCAD document, each
' call using its own transaction and the layer returned by LA_TC(). The square-cornered variants
' also attach a SteelInfor record with leg lengths, total length DAI, member name and counts, plus
' optional xdata. The "_with_Round" variants replace each corner with a quarter-circle arc and
' attach no data. No state is shared between methods; hook length and bend radius are read from
' helper functions on every call.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic

Partial Module molDRAW_ORG2

#Region "Phần Thép"


    ''' <summary>
    ''' Draws a bracket opening toward +X: a top leg at Y1, a vertical leg at Xo - DT/2 and a bottom
    ''' leg at Y2, each horizontal leg DT long.
    ''' </summary>
    Public Sub Add_Typical_Bar(Xo As Decimal, Y1 As Decimal, Y2 As Decimal, TENCK As String _
                               , SLCK As Double,
                SH As String, DK As Double, SL As Double,
                   Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim DT As Decimal = molSYS_VAR2.SYS_Rebar_Doan_Be_Moc_Draw
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        ' If an exception occurs before Commit, disposing the transaction at End Using aborts it,
        ' so nothing partial is left in the drawing.
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim btl As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim modelSpace As BlockTableRecord = CType(trans.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acPoly As New Polyline

            acPoly.SetDatabaseDefaults()

            ' Vertices run from the right end of the Y1 leg, through both corners, to the right
            ' end of the Y2 leg, so the open polyline follows the bar as one stroke.
            acPoly.AddVertexAt(0, New Point2d(Xo + DT / 2, Y1), 0, 0, 0)

            acPoly.AddVertexAt(1, New Point2d(Xo - DT / 2, Y1), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(Xo - DT / 2, Y2), 0, 0, 0)

            acPoly.AddVertexAt(3, New Point2d(Xo + DT / 2, Y2), 0, 0, 0)

            acPoly.Layer = mdl_setup_sxcad.LA_TC()
            acPoly.Closed = False

            Dim _DaiChieuChan As Double
            ' The vertical length is |Y1 - Y2| rounded to whole units; Math.Round uses banker's
            ' rounding by default, so 1500.5 becomes 1500 while 1501.5 becomes 1502.
            _DaiChieuChan = DaiAB(CDbl(Xo), CDbl(Y1), CDbl(Xo), CDbl(Y2))
            _DaiChieuChan = Math.Round(_DaiChieuChan, 0)

            ' With DT = 100 and a vertical length of 1500, L1 = L3 = 100, L2 = 1500 and DAI =
            ' 1700; SLA is the member count times the bars per member, e.g. SLCK 4 and SL 3 give
            ' 12.
            Dim _Thep As New Tao_Thep.SteelInfor With {
                .Block = "TH.9",
                .L1 = CStr(DT),
                .L2 = CStr(_DaiChieuChan),
                .L3 = CStr(DT),
                .DAI = CStr(CDbl(DT) + _DaiChieuChan + CDbl(DT)),
                .CauKien = TENCK,
                .SLA = CStr(SLCK * SL),
                .SH = SH,
                .DK = CStr(DK),
                .SL1 = CStr(SL)
            }

            ' The steel data and xdata are written before AppendEntity, so they are stored
            ' together with the new entity.
            If _Thep.IsNN() Then _Thep.SaveTo(acPoly)
            If xmb.IsNN() Then Xdatas.AddXdata(acPoly, xmb, "")

            ' AppendEntity must come before AddNewlyCreatedDBObject, because the transaction can
            ' only take over an object that already has a database id.
            modelSpace.AppendEntity(acPoly)
            trans.AddNewlyCreatedDBObject(acPoly, True)

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws the same bracket as Add_Typical_Bar, but with both corners rounded to radius
    ''' bv_thep_mong(); it attaches no steel data or xdata.
    ''' </summary>
    Public Sub Add_Typical_Bar_with_Round(Xo As Decimal, Y1 As Decimal, Y2 As Decimal)
        Dim DT As Decimal = molSYS_VAR2.SYS_Rebar_Doan_Be_Moc_Draw
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim btl As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim modelSpace As BlockTableRecord = CType(trans.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acPoly As New Polyline

            acPoly.SetDatabaseDefaults()

            acPoly.AddVertexAt(0, New Point2d(Xo + DT / 2, Y1), 0, 0, 0)
            ' The offsets Y1 - r and Y2 + r place the arc ends correctly only when Y1 is above Y2.
            acPoly.AddVertexAt(1, New Point2d(Xo - DT / 2 + bv_thep_mong(), Y1), 0, 0, 0)

            acPoly.AddVertexAt(2, New Point2d(Xo - DT / 2, Y1 - bv_thep_mong()), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(Xo - DT / 2, Y2 + bv_thep_mong()), 0, 0, 0)

            acPoly.AddVertexAt(4, New Point2d(Xo - DT / 2 + bv_thep_mong(), Y2), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(Xo + DT / 2, Y2), 0, 0, 0)

            ' A bulge of tan(22.5°) ≈ 0.4142 makes a 90° arc from that vertex to the next, and the
            ' positive sign makes it run counterclockwise, turning from the top leg down the left
            ' side.
            acPoly.SetBulgeAt(1, 0.41421356237309515)
            acPoly.SetBulgeAt(3, 0.41421356237309515)

            acPoly.Layer = mdl_setup_sxcad.LA_TC()

            modelSpace.AppendEntity(acPoly)
            trans.AddNewlyCreatedDBObject(acPoly, True)

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws an L: a vertical leg from Y1 down to a foot at Y2 that turns left or right by is_Left,
    ''' with a fixed bend at the corner.
    ''' </summary>
    Public Sub Add_L_Bar_Y(Xo As Decimal, Y1 As Decimal, Y2 As Decimal, is_Left As Boolean,
                           TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double,
                           Optional xmb As String = "MIVELIA.MBD.TCT.MB")

        ' DT comes from thep_chan_Cot_MD() here, not from the system hook length used by
        ' Add_Typical_Bar.
        Dim DT As Decimal = thep_chan_Cot_MD()
        ' dg is the bend radius in drawing units; the foot's free end still sits DT from Xo, so
        ' the bend lies inside the drawn foot length.
        Dim dg As Double = 25
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim btl As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim modelSpace As BlockTableRecord = CType(trans.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acPoly As New Polyline

            acPoly.SetDatabaseDefaults()

            ' The two branches are mirror images: the foot goes toward -X or +X, and the bulge
            ' sign is negative (clockwise) or positive (counterclockwise) so the arc turns toward
            ' the foot.
            If is_Left Then

                acPoly.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Y2 + dg), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo - dg, Y2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo - DT, Y2), 0, 0, 0)
                acPoly.SetBulgeAt(1, -0.41421356237309515)

            Else

                acPoly.AddVertexAt(0, New Point2d(Xo, Y1), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(Xo, Y2 + dg), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(Xo + dg, Y2), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(Xo + DT, Y2), 0, 0, 0)
                acPoly.SetBulgeAt(1, 0.41421356237309515)

            End If


            acPoly.Layer = mdl_setup_sxcad.LA_TC()
            acPoly.Closed = False


            ' Lengths are not rounded here: with DT = 300, Y1 = 2000 and Y2 = 0, L2 is 2000 and
            ' DAI is 2300.
            Dim _Thep As New Tao_Thep.SteelInfor With {
                .Block = "TH.6",
                .L1 = CStr(DT),
                .L2 = CStr(Math.Abs(Y1 - Y2)),
                .DAI = CStr(DT + Math.Abs(Y1 - Y2)),
                .CauKien = TENCK,
                .SLA = CStr(SLCK * SL),
                .SH = SH,
                .DK = CStr(DK),
                .SL1 = CStr(SL)
            }

            If _Thep.IsNN() Then _Thep.SaveTo(acPoly)
            If xmb.IsNN() Then Xdatas.AddXdata(acPoly, xmb, "")

            modelSpace.AppendEntity(acPoly)
            trans.AddNewlyCreatedDBObject(acPoly, True)

            trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Draws a square-cornered L with its corner at (Xo, Yo), a horizontal leg of signed length Dx
    ''' and a vertical leg of signed length Dy.
    ''' </summary>
    Public Sub Add_L_Bar(Xo As Decimal, Yo As Decimal, Dx As Decimal, Dy As Decimal, TENCK As String _
                         , SLCK As Double,
                SH As String, DK As Double, SL As Double,
                   Optional xmb As String = "MIVELIA.MBD.TCT.MB")

        Dim x1, y1, x2, y2, x3, y3 As Decimal

        ' The four cases order the vertices so the path always turns clockwise at the corner; for
        ' example Dx = 100 and Dy = -200 runs up from (Xo, Yo - 200) to the corner and then right.
        ' A zero Dx or Dy falls into the Else branch and gives a zero-length leg.
        If Dx > 0 Then
            If Dy > 0 Then
                x1 = Xo + Dx : y1 = Yo
                x2 = Xo : y2 = Yo
                x3 = Xo : y3 = Yo + Dy
            Else
                x1 = Xo : y1 = Yo + Dy
                x2 = Xo : y2 = Yo
                x3 = Xo + Dx : y3 = Yo
            End If
        Else
            If Dy > 0 Then
                x1 = Xo : y1 = Yo + Dy
                x2 = Xo : y2 = Yo
                x3 = Xo + Dx : y3 = Yo
            Else
                x1 = Xo + Dx : y1 = Yo
                x2 = Xo : y2 = Yo
                x3 = Xo : y3 = Yo + Dy
            End If
        End If

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim btl As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim modelSpace As BlockTableRecord = CType(trans.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acPoly As New Polyline

            acPoly.SetDatabaseDefaults()

            acPoly.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)


            acPoly.Layer = mdl_setup_sxcad.LA_TC()
            acPoly.Closed = False

            ' Lengths are taken as absolute values, so Dx = -300 and Dy = 500 give L1 = 300, L2 =
            ' 500 and DAI = 800.
            Dim _Thep As New Tao_Thep.SteelInfor With {
                .Block = "TH.6",
                .L1 = CStr(Math.Abs(Dx)),
                .L2 = CStr(Math.Abs(Dy)),
                .DAI = CStr(Math.Abs(Dx) + Math.Abs(Dy)),
                .CauKien = TENCK,
                .SLA = CStr(SLCK * SL),
                .SH = SH,
                .DK = CStr(DK),
                .SL1 = CStr(SL)
            }

            If _Thep.IsNN() Then _Thep.SaveTo(acPoly)
            If xmb.IsNN() Then Xdatas.AddXdata(acPoly, xmb, "")

            modelSpace.AppendEntity(acPoly)
            trans.AddNewlyCreatedDBObject(acPoly, True)

            trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Draws the same L as Add_L_Bar, but replaces the corner with an arc of radius bv_thep_mong()
    ''' and attaches no steel data.
    ''' </summary>
    Public Sub Add_L_Bar_with_Round(Xo As Decimal, Yo As Decimal, Dx As Decimal, Dy As Decimal)
        Dim x1, y1, x2, y2, x3, y3, x4, y4 As Decimal

        ' Each case keeps Add_L_Bar's clockwise vertex order and pulls the two vertices next to
        ' the corner back by the radius along their legs.
        If Dx > 0 Then
            If Dy > 0 Then
                x1 = Xo + Dx : y1 = Yo
                x2 = Xo + bv_thep_mong() : y2 = Yo
                x3 = Xo : y3 = Yo + bv_thep_mong()
                x4 = Xo : y4 = Yo + Dy
            Else
                x1 = Xo : y1 = Yo + Dy
                x2 = Xo : y2 = Yo - bv_thep_mong()
                x3 = Xo + bv_thep_mong() : y3 = Yo
                x4 = Xo + Dx : y4 = Yo
            End If
        Else
            If Dy > 0 Then
                x1 = Xo : y1 = Yo + Dy
                x2 = Xo : y2 = Yo + bv_thep_mong()
                x3 = Xo - bv_thep_mong() : y3 = Yo
                x4 = Xo + Dx : y4 = Yo
            Else
                x1 = Xo + Dx : y1 = Yo
                x2 = Xo - bv_thep_mong() : y2 = Yo
                x3 = Xo : y3 = Yo - bv_thep_mong()
                x4 = Xo : y4 = Yo + Dy
            End If
        End If

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim btl As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim modelSpace As BlockTableRecord = CType(trans.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acPoly As New Polyline

            acPoly.SetDatabaseDefaults()

            acPoly.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)

            ' One negative bulge fits all four cases, because every case turns clockwise at the
            ' corner, so the clockwise quarter arc always joins the two legs.
            acPoly.SetBulgeAt(1, -0.41421356237309515)

            acPoly.Layer = mdl_setup_sxcad.LA_TC()

            modelSpace.AppendEntity(acPoly)
            trans.AddNewlyCreatedDBObject(acPoly, True)

            trans.Commit()

        End Using

    End Sub

#End Region

End Module
