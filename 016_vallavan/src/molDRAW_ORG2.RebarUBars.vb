' Draws foundation reinforcement into the active AutoCAD drawing: straight and hooked bars along X
' or Y with their diameter-and-spacing labels and mark numbers, and U-shaped bars. The Add_Rebar_*
' routines work out a bar count from a span, the cover bv_thep_mong() and the spacing A, then pass
' the geometry to the module's drawing helpers (AddTH9_MOC, AddTH2, Add_PLine2c and the text
' routines). The two U-bar routines build their polyline themselves, each inside its own
' transaction on model space. The cover value is used throughout, both to shorten bars at each end
' and as the corner radius of rounded U-bars.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic

Partial Module molDRAW_ORG2
    Public Sub Add_Rebar_X2t(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer, ByVal TenCK As String, ByVal SLCK As Integer)
        ' The count spans Ly because this bar runs along X and is repeated across Y. For example,
        ' Ly=2000, cover 50 and A=200 give (2000-100)/200=9.5, which rounds up to 10, plus one for
        ' the first bar, so N is 11.
        Dim N As Double = Math.Ceiling(((Ly - 2 * bv_thep_mong()) / A)) + 1
        ' The start point X-Lx/2, Y+Ly/2 is the left end of the top edge of the Lx by Ly rectangle
        ' centred on (X,Y). The bar is drawn on the LA_TD layer with style letter "B".
        AddTH9_MOC(X - Lx / 2, Y + Ly / 2, bv_thep_mong(), -Thep_Cach_Mep_dai, Lx - bv_thep_mong(), -Thep_Cach_Mep_dai, M, "B", LA_TD, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
        ' The label sits at the centre X and Thep_Cach_Mep_dai below the top edge, the same inset
        ' that is passed to AddTH9_MOC.
        Add_text_thep_X(X, Y + Ly / 2 - Thep_Cach_Mep_dai, Fi, A, So_Hieu)
    End Sub
    Public Sub Add_Rebar_Y2t(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer, ByVal TenCK As String, ByVal SLCK As Integer)
        ' This is the Y-direction version of the count, spread across Lx because this bar runs
        ' along Y.
        Dim N As Double = Math.Ceiling(((Lx - 2 * bv_thep_mong()) / A)) + 1
        ' The start point X+Lx/2, Y-Ly/2 is the bottom end of the right edge of the rectangle,
        ' with style letter "L".
        AddTH9_MOC(X + Lx / 2, Y - Ly / 2, -Thep_Cach_Mep_dai, bv_thep_mong(), -Thep_Cach_Mep_dai, Ly - bv_thep_mong(), M, "L", LA_TD, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
        ' The rotated label is placed Thep_Cach_Mep_dai in from the right edge, at the rectangle's
        ' mid height.
        Add_text_thep_Y(X + Lx / 2 - Thep_Cach_Mep_dai, Y, Fi, A, So_Hieu)
    End Sub
    ''' <summary>
    ''' Unlike the 2t variants, (X,Y) is passed to the helper unchanged, the bar is put on LA_TC,
    ''' and no label is drawn.
    ''' </summary>
    Public Sub Add_Rebar_Xb1(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer, ByVal TenCK As String, ByVal SLCK As Integer)
        Dim N As Double = Math.Ceiling(((Ly - 2 * bv_thep_mong()) / A)) + 1
        ' The bar length is the span less the cover at both ends. For example, Lx=3000 and cover
        ' 50 give 2900.
        AddTH9_MOC(X, Y, 0, 0, Lx - 2 * bv_thep_mong(), 0, M, "T", LA_TC, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
    End Sub
    ''' <summary>
    ''' This routine matches Add_Rebar_Xb1 except that it passes style letter "B" instead of "T".
    ''' </summary>
    Public Sub Add_Rebar_Xt1(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal M As Integer, ByVal So_Hieu As Integer, ByVal TenCK As String, ByVal SLCK As Integer)
        Dim N As Double = Math.Ceiling(((Ly - 2 * bv_thep_mong()) / A)) + 1
        AddTH9_MOC(X, Y, 0, 0, Lx - 2 * bv_thep_mong(), 0, M, "B", LA_TC, TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")
    End Sub
    ''' <summary>
    ''' Unlike the other variants, this one takes no M argument and draws through AddTH2, which is
    ''' given no layer.
    ''' </summary>
    Public Sub Add_Rebar_Xb2(ByVal X As Decimal, ByVal Y As Decimal, ByVal Lx As Decimal, ByVal Ly As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, ByVal TenCK As String, ByVal SLCK As Integer)
        Dim N As Double = Math.Ceiling(((Ly - 2 * bv_thep_mong()) / A)) + 1
        AddTH2(X, Y, 0, 0, Lx - 2 * bv_thep_mong(), 0, "B", TenCK, SLCK, So_Hieu, Fi, N, "MIVELIA.MBD.TCT.MB")

    End Sub
    Public Sub Add_text_thep_X(ByVal X As Decimal, ByVal Y As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer)
        ' "%%c" is AutoCAD's diameter-symbol code, so Fi=12 and A=200 give the symbol, 12, the
        ' separator from ky_hieu_rai_thep_MD() and 200.
        Dim txt_fi As String = "%%c" & Fi & ky_hieu_rai_thep_MD() & A
        ' The diameter text is raised by SYS_TextFoot and the mark number is dropped by one text
        ' height, so the two sit on opposite sides of the bar line.
        Add_Text_M_SMText2(X, Y + SYS_TextFoot, txt_fi)
        Add_SoThep2(X, Y - caochu_MD(), So_Hieu)
    End Sub
    Public Sub Add_text_thep_Y(ByVal X As Decimal, ByVal Y As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer)
        Dim txt_fi As String = "%%c" & Fi & ky_hieu_rai_thep_MD() & A
        ' In the Y version the same two offsets are applied along X, and both texts use the
        ' 90-degree routines.
        Add_Text_M_SMText2_90(X - SYS_TextFoot, Y, txt_fi)
        Add_SoThep2_90(X + caochu_MD(), Y, So_Hieu)
    End Sub
    Public Sub Add_Rebar_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, ByVal is_Bottom_Layer As Boolean)
        'Duong bien:
        If is_Bottom_Layer Then
            'neu la lop day

            Dim plPoints As New ArrayList
            ' The four points make a hook leg, the bar and a second hook leg, with both ends inset
            ' by the cover. On the bottom layer the legs rise by SYS_Rebar_Doan_Be_Moc_Draw and
            ' the bar goes on LA_TC.
            plPoints.Add(New Point2d(X1 + bv_thep_mong(), Y + SYS_Rebar_Doan_Be_Moc_Draw))
            plPoints.Add(New Point2d(X1 + bv_thep_mong(), Y))
            plPoints.Add(New Point2d(X2 - bv_thep_mong(), Y))
            plPoints.Add(New Point2d(X2 - bv_thep_mong(), Y + SYS_Rebar_Doan_Be_Moc_Draw))
            Add_PLine2c(plPoints, LA_TC(), -1)
        Else

            Dim plPoints As New ArrayList
            ' On the top layer the hook legs point downward and the bar goes on LA_TD.
            plPoints.Add(New Point2d(X1 + bv_thep_mong(), Y - SYS_Rebar_Doan_Be_Moc_Draw))
            plPoints.Add(New Point2d(X1 + bv_thep_mong(), Y))
            plPoints.Add(New Point2d(X2 - bv_thep_mong(), Y))
            plPoints.Add(New Point2d(X2 - bv_thep_mong(), Y - SYS_Rebar_Doan_Be_Moc_Draw))
            Add_PLine2c(plPoints, LA_TD(), -1)
        End If
        Dim txt_fi As String = "%%c" & Fi & ky_hieu_rai_thep_MD() & A
        ' X1/4 + 3*X2/4 puts the label three quarters of the way from X1 to X2. For example, X1=0
        ' and X2=4000 give 3000.
        Add_Text_M_SMText2(X1 / 4 + (X2 * 3 / 4), Y + SYS_TextFoot, txt_fi)
        Add_SoThep2(X1 / 4 + (X2 * 3 / 4), Y - caochu_MD(), So_Hieu)
    End Sub

    Public Sub Add_Rebar_Y(ByVal X As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Fi As Integer, ByVal A As Integer, ByVal So_Hieu As Integer, ByVal is_Bottom_Layer As Boolean)
        'Duong bien:

        If is_Bottom_Layer Then
            'neu la lop day
            Dim plPoints As New ArrayList
            ' In the vertical version the bottom-layer hook legs point toward -X and the top-layer
            ' legs toward +X.
            plPoints.Add(New Point2d(X - SYS_Rebar_Doan_Be_Moc_Draw, Y1 + bv_thep_mong()))
            plPoints.Add(New Point2d(X, Y1 + bv_thep_mong()))
            plPoints.Add(New Point2d(X, Y2 - bv_thep_mong()))
            plPoints.Add(New Point2d(X - SYS_Rebar_Doan_Be_Moc_Draw, Y2 - bv_thep_mong()))
            Add_PLine2c(plPoints, LA_TC(), -1)
        Else
            'neu la lop tren
            Dim plPoints As New ArrayList
            plPoints.Add(New Point2d(X + SYS_Rebar_Doan_Be_Moc_Draw, Y1 + bv_thep_mong()))
            plPoints.Add(New Point2d(X, Y1 + bv_thep_mong()))
            plPoints.Add(New Point2d(X, Y2 - bv_thep_mong()))
            plPoints.Add(New Point2d(X + SYS_Rebar_Doan_Be_Moc_Draw, Y2 - bv_thep_mong()))
            Add_PLine2c(plPoints, LA_TD(), -1)
        End If
        Dim txt_fi As String = "%%c" & Fi & ky_hieu_rai_thep_MD() & A
        ' Both labels use the same three-quarter point, here measured from Y1 toward Y2.
        Add_Text_M_SMText2_90(X - SYS_TextFoot, Y1 / 4 + (Y2 * 3 / 4), txt_fi)
        Add_SoThep2_90(X + caochu_MD(), Y1 / 4 + (Y2 * 3 / 4), So_Hieu)


    End Sub

    Public Sub Add_U_Bar_with_Round(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal, ByVal is_Up As Boolean)
        've theo huong len
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = acDoc.Database

        ' The transaction opens model space for writing, and only a commit keeps the new polyline.
        ' Disposing the transaction without Commit discards it.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
            OpenMode.ForWrite)

            Dim polCircle As Polyline
            polCircle = New Polyline()
            polCircle.SetDatabaseDefaults()
            ' When is_Up is true the legs run down from Yo and the base lies at Yo-Dy. Otherwise
            ' the base lies at Yo and the legs hang down to Yo-Dy. Each corner is cut back by the
            ' cover so that an arc can replace it.
            If is_Up = True Then


                polCircle.AddVertexAt(0, New Point2d(Xo, Yo), 0, 0, 0)
                polCircle.AddVertexAt(1, New Point2d(Xo, Yo - Dy + bv_thep_mong()), 0, 0, 0)
                polCircle.AddVertexAt(2, New Point2d(Xo + bv_thep_mong(), Yo - Dy), 0, 0, 0)
                polCircle.AddVertexAt(3, New Point2d(Xo + Dx - bv_thep_mong(), Yo - Dy), 0, 0, 0)
                polCircle.AddVertexAt(4, New Point2d(Xo + Dx, Yo - Dy + bv_thep_mong()), 0, 0, 0)
                polCircle.AddVertexAt(5, New Point2d(Xo + Dx, Yo), 0, 0, 0)

                ' A bulge is tan(angle/4), so 0.414... (tan 22.5 degrees) turns segments 1-2 and
                ' 3-4 into quarter circles whose radius equals the cover. A positive bulge turns
                ' counterclockwise, as the path does here.
                polCircle.SetBulgeAt(1, 0.41421356237309515)
                polCircle.SetBulgeAt(3, 0.41421356237309515)
            Else

                polCircle.AddVertexAt(0, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                polCircle.AddVertexAt(1, New Point2d(Xo, Yo - bv_thep_mong()), 0, 0, 0)
                polCircle.AddVertexAt(2, New Point2d(Xo + bv_thep_mong(), Yo), 0, 0, 0)
                polCircle.AddVertexAt(3, New Point2d(Xo + Dx - bv_thep_mong(), Yo), 0, 0, 0)
                polCircle.AddVertexAt(4, New Point2d(Xo + Dx, Yo - bv_thep_mong()), 0, 0, 0)
                polCircle.AddVertexAt(5, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)

                ' The negative bulge makes the arcs run clockwise, matching the path's turn when
                ' the base is on top.
                polCircle.SetBulgeAt(1, -0.41421356237309515)
                polCircle.SetBulgeAt(3, -0.41421356237309515)
            End If
            ' The layer is LA_TC whichever direction is drawn.
            polCircle.Layer = LA_TC()
            ' Add the new object to the block table record and the transaction
            acBlkTblRec.AppendEntity(polCircle)
            acTrans.AddNewlyCreatedDBObject(polCircle, True)

            acTrans.Commit()

        End Using
    End Sub
    ''' <summary>
    ''' This version has square corners and carries bar data on the entity. xmb defaults to a fixed
    ''' tag string.
    ''' </summary>
    Public Sub Add_U_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Dx As Decimal, ByVal Dy As Decimal, ByVal is_Up As Boolean, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        've theo huong len
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
            OpenMode.ForWrite)

            Dim plUbar As Polyline
            plUbar = New Polyline()
            plUbar.SetDatabaseDefaults()
            If is_Up = True Then

                plUbar.AddVertexAt(0, New Point2d(Xo, Yo), 0, 0, 0)
                plUbar.AddVertexAt(1, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                plUbar.AddVertexAt(2, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)
                plUbar.AddVertexAt(3, New Point2d(Xo + Dx, Yo), 0, 0, 0)

            Else

                plUbar.AddVertexAt(0, New Point2d(Xo, Yo - Dy), 0, 0, 0)
                plUbar.AddVertexAt(1, New Point2d(Xo, Yo), 0, 0, 0)
                plUbar.AddVertexAt(2, New Point2d(Xo + Dx, Yo), 0, 0, 0)
                plUbar.AddVertexAt(3, New Point2d(Xo + Dx, Yo - Dy), 0, 0, 0)

            End If
            plUbar.Layer = LA_TC()
            ' Leaving the polyline open means no segment joins the two leg tips.
            plUbar.Closed = False
            ' L1, L2 and L3 record the leg, base and leg lengths, and DAI holds their sum. For
            ' example, Dx=1000 and Dy=300 give 1600. All values are stored as strings.
            Dim tG As New Tao_Thep.SteelInfor
            tG.Block = "TH.9"
            tG.L1 = CStr(Dy)
            tG.L2 = CStr(Dx)
            tG.L3 = CStr(Dy)
            tG.DAI = CStr(Dy + Dx + Dy)
            tG.CauKien = TENCK
            ' SLA is SLCK times SL. For example, 4 and 11 give 44.
            tG.SLA = CStr(SLCK * SL)
            tG.SH = SH
            tG.DK = CStr(DK)
            tG.SL1 = CStr(SL)
            ' The steel data and the xmb tag are attached only when their IsNN checks pass, and
            ' both are attached before the entity is appended.
            If tG.IsNN Then tG.SaveTo(plUbar)
            If xmb.IsNN Then Xdatas.AddXdata(plUbar, xmb, "")
            ' Add the new object to the block table record and the transaction
            acBlkTblRec.AppendEntity(plUbar)
            acTrans.AddNewlyCreatedDBObject(plUbar, True)

            ' The commit is made after both the append and the registration with the transaction,
            ' so the polyline and its attached data are kept together.
            acTrans.Commit()

        End Using
    End Sub
End Module
