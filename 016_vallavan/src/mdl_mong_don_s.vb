' Creates polylines in the current space of the working database and tags them with extended data,
' so values can later be read back from the drawing. Add_PL_Xdata_MD draws a two-point line and
' stores nine values under APP_XDATA_MONG_DON, the name LineInfo reads. Add_PL_Xdata_MD_MB draws a
' closed footing outline, a column rectangle and detail lines chosen by where the column sits, and
' stores the same nine-value layout under APP_XDATA_MONG_DON_MB. Each method works inside one
' transaction, and the new polyline is committed only if trans.Commit is reached.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Module mdl_mong_don_s
    Public APP_XDATA_MONG_DON_MB As String = "MONGDON_VALLAVAN_MB"
    Public APP_XDATA_MONG_DON As String = "MONGDON_VALLAVAN"

    ''' <summary>
    ''' Draws from (X1, Y1) to (X2, Y2), both shifted by (X0, Y0). For example, X1=0, Y1=0, X2=1000,
    ''' Y2=0, X0=500, Y0=200 gives (500,200)-(1500,200). LineInfo then reads Xmong as 1000 from
    ''' those vertices, whatever Xmong was passed here.
    ''' </summary>
    Public Sub Add_PL_Xdata_MD(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, BTL As Double, Xmong As Double, Ymong As Double, Hdm1 As Double, HCM As Double, Hcom As Double, Xcot1 As Double, Ycot1 As Double, thep As Double, X0 As Double, Y0 As Double)

        Dim vector As New Polyline
        If vector Is Nothing Then Exit Sub
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            vector.AddVertexAt(0, New Point2d(X1 + X0, Y1 + Y0), 0.0, 0.0, 0.0) 'add unique point ID 0
            vector.AddVertexAt(1, New Point2d(X2 + X0, Y2 + Y0), 0.0, 0.0, 0.0) 'add unique point ID 1

            ms.AppendEntity(vector)
            ' Registers the entity with the transaction, so it is kept only if Commit is reached.
            trans.AddNewlyCreatedDBObject(vector, True)


            ' The order of these nine values must match the order LineInfo parses at entries 1 to
            ' 9.
            Xdatas.AddXdata(vector, APP_XDATA_MONG_DON, {BTL, Xmong, Ymong, Hdm1, HCM, Hcom, Xcot1, Ycot1, thep})

            trans.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Outline corners are given relative to (Xcc1, Ycc1) and shifted by (X0 − Xcc1, Y0 − Ycc1).
    ''' For example, X1=0, Xcc1=300, X0=1000 puts the first vertex at x=700.
    ''' </summary>
    Public Sub Add_PL_Xdata_MD_MB(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, X3 As Double, Y3 As Double, X4 As Double, Y4 As Double, Xmong As Double, Ymong As Double, Xcc1 As Double, Ycc1 As Double, _
                                 BTL As Double, HDM As Double, HCM As Double, Hcom As Double, Hg As Double, Xcot1 As Double, Ycot1 As Double, X1M As Double, Y1M As Double, FaX As Double, FaY As Double, _
                                  a_X As Double, a_Y As Double, SL_FA_X_CC As Double, SL_FA_Y_CC As Double, FA_CC As Double, FA_DAI_CC As Double, A_FA_DAI_CC As Double, thep As Double, X0 As Double, Y0 As Double)

        Dim vector As New Polyline
        If vector Is Nothing Then Exit Sub
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim ms As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            vector.AddVertexAt(0, New Point2d(X1 + X0 - Xcc1, Y1 + Y0 - Ycc1), 0.0, 0.0, 0.0) 'add unique point ID 0
            vector.AddVertexAt(1, New Point2d(X2 + X0 - Xcc1, Y2 + Y0 - Ycc1), 0.0, 0.0, 0.0) 'add unique point ID 1

            vector.AddVertexAt(2, New Point2d(X3 + X0 - Xcc1, Y3 + Y0 - Ycc1), 0.0, 0.0, 0.0) 'add unique point ID 2
            vector.AddVertexAt(3, New Point2d(X4 + X0 - Xcc1, Y4 + Y0 - Ycc1), 0.0, 0.0, 0.0) 'add unique point ID 3
            vector.Closed = True

            Dim dkthep As Double = CDbl(bv_thep())
            'ADD CỘT
          
            AddPL4(Xcc1 + X1M - Xcot1, Ycc1 + Y1M, Xcc1 + X1M, Ycc1 + Y1M,
                    Xcc1 + X1M, Ycc1 + Y1M - Ycot1, Xcc1 + X1M - Xcot1, Ycc1 + Y1M - Ycot1,
                    LA_BT(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
            'ADD CHI TIẾT MÓNG DON
            If X1M = Xcc1 AndAlso Ycc1 > Y1M Then
                ' The column rectangle drawn above has its top-right corner at (Xcc1 + X1M, Ycc1 +
                ' Y1M) and extends Xcot1 left and Ycot1 down. Each branch enlarges it by 50 on
                ' chosen sides. This case (X1M = Xcc1 and Ycc1 > Y1M) enlarges it up, right and
                ' down, joins it to the footing's right-hand corners, and frames the footing with
                ' a BTL margin everywhere except the left.
                AddPL4(Xcc1 + X1M - Xcot1, Ycc1 + Y1M + 50, Xcc1 + X1M + 50, Ycc1 + Y1M + 50,
                       Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1 - 50, Xcc1 + X1M - Xcot1, Ycc1 + Y1M - Ycot1 - 50,
                       LA_KHAC(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, 0, Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1 - 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, Ymong, Xcc1 + X1M + 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, -BTL, Xmong + BTL, -BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, -BTL, Xmong + BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, Ymong + BTL, 0, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, Ymong + BTL, 0, -BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)

            ElseIf Y1M = Ycc1 AndAlso Xcc1 > X1M Then
                ' Used when Y1M = Ycc1 and Xcc1 > X1M. The rectangle is enlarged left, up and
                ' right and joined to the footing's top corners, with a BTL margin on all sides
                ' but the bottom.
                AddPL4(Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, Xcc1 + X1M + 50, Ycc1 + Y1M + 50,
                         Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M - Ycot1,
                         LA_KHAC(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, Ymong, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, Ymong, Xcc1 + X1M + 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(-BTL, 0, Xmong + BTL, 0, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, 0, Xmong + BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, Ymong + BTL, -BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(-BTL, Ymong + BTL, -BTL, 0, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
            ElseIf Y1M = Ycc1 AndAlso X1M = Xcc1 Then
                ' Reached when both offsets are equal, for example X1M = Xcc1 = Y1M = Ycc1 = 400,
                ' because the earlier cases need a strict inequality. Only the top and right are
                ' enlarged, and the frame has a BTL margin on the right and top.
                AddPL4(Xcc1 + X1M - Xcot1, Ycc1 + Y1M + 50, Xcc1 + X1M + 50, Ycc1 + Y1M + 50,
                         Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1, Xcc1 + X1M - Xcot1, Ycc1 + Y1M - Ycot1,
                         LA_KHAC(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, Ymong, Xcc1 + X1M + 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, 0, Xmong + BTL, 0, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, 0, Xmong + BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, Ymong + BTL, 0, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, Ymong + BTL, 0, 0, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
            ElseIf X1M = Xmong - Xcc1 Then
                ' Here the column's right edge lies at Xcc1 + X1M = Xmong. The rectangle is
                ' enlarged left, up and down and joined to the footing's two left corners, and no
                ' outer frame is drawn.
                AddPL4(Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, Xcc1 + X1M, Ycc1 + Y1M + 50,
                         Xcc1 + X1M, Ycc1 + Y1M - Ycot1 - 50, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M - Ycot1 - 50,
                         LA_KHAC(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, Ymong, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, 0, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M - Ycot1 - 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
            Else
                ' Any other position enlarges the rectangle 50 on all sides, joins each footing
                ' corner to the matching rectangle corner, and draws a frame with a BTL margin all
                ' round.
                AddPL4(Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, Xcc1 + X1M + 50, Ycc1 + Y1M + 50,
                       Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1 - 50, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M - Ycot1 - 50,
                       LA_KHAC(), 0, True, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, Ymong, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(0, 0, Xcc1 + X1M - Xcot1 - 50, Ycc1 + Y1M - Ycot1 - 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, 0, Xcc1 + X1M + 50, Ycc1 + Y1M - Ycot1 - 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong, Ymong, Xcc1 + X1M + 50, Ycc1 + Y1M + 50, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(-BTL, -BTL, Xmong + BTL, -BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, -BTL, Xmong + BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(Xmong + BTL, Ymong + BTL, -BTL, Ymong + BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
                Addline1(-BTL, Ymong + BTL, -BTL, -BTL, LA_KHAC, pt.X - Xcc1, pt.Y - Ycc1, Nothing)
            End If

            ' The outline is appended only after all the details. Its xdata uses the same order as
            ' Add_PL_Xdata_MD, with HDM in the Hdm1 slot, so values such as Xcc1, Hg, X1M or the
            ' reinforcement inputs are not stored on it.
            ms.AppendEntity(vector)
            trans.AddNewlyCreatedDBObject(vector, True)
            'Them Xdatas
            Xdatas.AddXdata(vector, APP_XDATA_MONG_DON_MB, {BTL, Xmong, Ymong, HDM, HCM, Hcom, Xcot1, Ycot1, thep})

            trans.Commit()
        End Using

    End Sub
End Module
