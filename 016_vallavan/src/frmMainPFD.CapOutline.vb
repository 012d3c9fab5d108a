' Draws a pile cap outline in plan into model space of the active AutoCAD drawing and tags it with
' the data it was built from. Draw_Plan_Border1 reads the cap sizes from row 0 of
' molSYS_VAR2.Data_Pilecap_Table. It builds loose segments for a rectangle with none, one or two
' corners cut, joins them into curves and keeps the largest. That curve gets extended data holding
' the cap values, the column sizes, a total taken over TK_List2 and the lines of the temporary
' file named by molFile2.File_Save_Temp. Only the joined curve is added to the drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Xo, Yo is the centre of the outline; it extends LX/2 to either side horizontally and LY/2
    ''' above and below.
    ''' </summary>
    Public Sub Draw_Plan_Border1(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        ' The lines of the temporary file are copied unchanged into the curve's extended data near
        ' the end, one string entry per line.
        Dim AR_Lines_Rebar As String = molFile2.File_Save_Temp
        Dim data_Temp() As String = System.IO.File.ReadAllLines(AR_Lines_Rebar)
        If System.IO.File.Exists(AR_Lines_Rebar) Then data_Temp = System.IO.File.ReadAllLines(AR_Lines_Rebar)

        ' so_canh picks the shape (1 plain rectangle, 2 one corner cut, 3 two corners cut) and
        ' phuong_ve picks which corners. Any other value leaves Lines empty and nothing is drawn.
        ' Every cap value comes from row 0, so the table needs at least one row.
        Dim vt_cad As Integer = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("so_canh")
        Dim phuongve As Integer = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("phuong_ve")
        Dim LX As Decimal = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("lx")
        Dim LY As Decimal = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly")


        ' The sizes from each column row are kept as strings so that each list can be joined with
        ' ";" into a single extended data entry.
        Dim LCX As New List(Of String) : Dim LCY As New List(Of String)
        For Each nv As DataRow In molSYS_VAR2.Data_Column_Table.Rows
            LCX.Add(nv("cx").ToString()) : LCY.Add(nv("cy").ToString())
        Next

        ' LX1 and LY1 are the horizontal and vertical legs of each corner cut. A cut joins a point
        ' LY1 along the vertical edge to a point LX1 along the horizontal edge.
        Dim LX1 As Decimal = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("lx1")
        Dim LY1 As Decimal = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly1")

        Dim CH As Integer = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h")

        ' Example: Xo=0, Yo=0, LX=2000 and LY=1000 give Xl=-1000, Xr=1000, Yb=-500 and Yt=500.
        Dim Xl As Decimal = Xo - LX / 2
        Dim Xr As Decimal = Xo + LX / 2
        Dim Yb As Decimal = Yo - LY / 2
        Dim Yt As Decimal = Yo + LY / 2

        ' Every split point equals the centre, so each side is drawn as two segments that meet at
        ' its midpoint; the ends still touch, which lets the join below close the loop.
        Dim Yo_top As Decimal = Yo, Yo_top2 As Decimal = Yo
        Dim Yo_bot As Decimal = Yo, Yo_bot2 As Decimal = Yo

        Dim Xo_left As Decimal = Xo, Xo_left2 As Decimal = Xo
        Dim Xo_right As Decimal = Xo, Xo_right2 As Decimal = Xo

        ' The transaction is committed only when an outline is added; otherwise leaving the Using
        ' block ends it with nothing saved.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write because the finished curve is appended to it.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' These segments never enter the database themselves; they only feed the join step.
            Dim Lines As New List(Of Curve)
            Select Case vt_cad
                ' Plain rectangle: eight segments, two per side, going up the left side, along the
                ' top to the right, down the right side and back along the bottom.
                Case 1
                    Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                    Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))

                    Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))
                    Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                    Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                    Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))

                    Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                    Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))

                ' One cut corner: phuong_ve 1 cuts top-left, 2 top-right, 4 bottom-right and 3
                ' bottom-left, each corner replaced by one diagonal.
                Case 2
                    Select Case phuongve
                        Case 1
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt - LY1, LA_BT))
                            ' With LX1=300 and LY1=200 on the example cap, this diagonal runs from
                            ' (-1000, 300) to (-700, 500) and removes a triangle of 0.5*300*200 =
                            ' 30000.
                            Lines.Add(Add_LineEnt(Xl, Yt - LY1, Xl + LX1, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl + LX1, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))
                            'end ve lan 1

                        Case 2
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr - LX1, Yt, LA_BT))
                            ' Top-right cut: the top edge stops LX1 short of Xr, and the right
                            ' edge starts LY1 below Yt.
                            Lines.Add(Add_LineEnt(Xr - LX1, Yt, Xr, Yt - LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yt - LY1, Xr, Yo_bot2, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))
                            'end ve lan 1
                        Case 4
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb + LY1, LA_BT))
                            ' Bottom-right cut, the mirror of the top-right one below the centre.
                            Lines.Add(Add_LineEnt(Xr, Yb + LY1, Xr - LX1, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr - LX1, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))
                            'end ve lan 1
                        Case 3
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb + LY1, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl + LX1, Yb, LA_BT))
                            ' Bottom-left cut, closing the loop at the start of the left edge at
                            ' Yb + LY1.
                            Lines.Add(Add_LineEnt(Xl + LX1, Yb, Xl, Yb + LY1, LA_BT))
                            'end ve lan 1
                    End Select

                Case 3
                    ' Two cut corners: phuong_ve 1 cuts both top corners, 2 both bottom ones, 3
                    ' both left ones and 4 both right ones.
                    Select Case phuongve
                        Case 1
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt - LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt - LY1, Xl + LX1, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl + LX1, Yt, Xo_left, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr - LX1, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xr - LX1, Yt, Xr, Yt - LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yt - LY1, Xr, Yo_bot2, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))
                            'end ve lan 1
                        Case 2
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb + LY1, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb + LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb + LY1, Xr - LX1, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr - LX1, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl + LX1, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xl + LX1, Yb, Xl, Yb + LY1, LA_BT))
                            'end ve lan 1
                        Case 3
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb + LY1, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt - LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt - LY1, Xl + LX1, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl + LX1, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr, Yt, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yt, Xr, Yo_bot2, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl + LX1, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xl + LX1, Yb, Xl, Yb + LY1, LA_BT))
                            'end ve lan 1

                        Case 4
                            've lan 1
                            Lines.Add(Add_LineEnt(Xl, Yb, Xl, Yo_top, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yo_bot, Xl, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xl, Yt, Xo_left, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_right2, Yt, Xr - LX1, Yt, LA_BT))
                            Lines.Add(Add_LineEnt(Xr - LX1, Yt, Xr, Yt - LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yt - LY1, Xr, Yo_bot2, LA_BT))

                            Lines.Add(Add_LineEnt(Xr, Yo_top2, Xr, Yb + LY1, LA_BT))
                            Lines.Add(Add_LineEnt(Xr, Yb + LY1, Xr - LX1, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xr - LX1, Yb, Xo_right, Yb, LA_BT))
                            Lines.Add(Add_LineEnt(Xo_left2, Yb, Xl, Yb, LA_BT))
                            'end ve lan 1
                    End Select
            End Select
            ' An empty Lines, from an unmatched shape or corner code, skips all drawing. Each
            ' matched case adds at least eight segments.
            If Lines.Count > 2 Then
                ' TryCombine joins segments whose ends lie within 0.01 of each other. If several
                ' curves come back, sorting by Area and taking the last keeps the largest; an
                ' empty result gives Nothing.
                Dim main_curve = (From x In Mat_Bang_Dam.Curves.TryCombine(Lines.ToCollection(), False, 0.01).OfType(Of Curve)() Order By x.Area).LastOrDefault
                ' An area of 100 square units or less counts as a failed join, and nothing is
                ' added. The cut example has area 2000000 - 30000 = 1970000, well above that.
                If main_curve IsNot Nothing AndAlso main_curve.Area > 100 Then
                    Dim _H As Double = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h")
                    Dim h_cocot As Integer = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h_cocot")
                    Dim Lx1_Val As Double = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("lx1")
                    Dim Ly1_Val As Double = molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly1")
                    Dim cx As Double
                    Dim cy As Double
                    ' Each pass overwrites cx and cy, so they hold the last column row's values;
                    ' with no rows both stay 0.
                    For Each Dr As DataRow In molSYS_VAR2.Data_Column_Table.Rows
                        cx = Dr("cx")
                        cy = Dr("cy")
                    Next
                    Dim Label_Name As String = txtGEI_Label.Text
                    Dim Tong_KL_Thep_Dai As Decimal = 0
                    ' Runs before TK_List2 and TK_Num2 are read below.
                    HelpPFD.Draw_Tap_Hop_Thong_Ke_Cot_Thep()
                    ' Indices run from 1 through TK_Num2 inclusive. Only entries with A_Symbol
                    ' equal to 1 add to the total, and with TK_Num2 at 0 it stays 0.
                    For i As Integer = 1 To TK_Num2
                        If TK_List2(i).A_Symbol = 1 Then
                            Tong_KL_Thep_Dai += Tinh_Tong_Khoi_Luong_Thep_Dai_Mong(i)
                        End If
                    Next


                    ' First block, under MONGCOC_SXCAD: label, sizes, cut legs, the last column's
                    ' cx and cy, h_cocot, the total, the shape code and both joined column lists.
                    main_curve.XData = InitXdata("MONGCOC_SXCAD", Label_Name, LX, LY, _H, Lx1_Val, Ly1_Val, cx, cy, h_cocot, Tong_KL_Thep_Dai, vt_cad, String.Join(";", LCX), String.Join(";", LCY))

                    ' Second block, under MONGCOC_SXCAD.TH. It adds phuong_ve and CH, the same h
                    ' column read as an Integer, and is then extended with the temp-file lines.
                    Dim rs = InitXdata("MONGCOC_SXCAD.TH", CH, vt_cad, phuongve, LX, LY, String.Join(";", LCX), String.Join(";", LCY), Tong_KL_Thep_Dai, Lx1_Val, Ly1_Val)
                    For Each stringLine In data_Temp
                        ' Code 1000 marks an ASCII string entry in AutoCAD extended data.
                        rs.Add(New TypedValue(1000, stringLine))
                    Next
                    main_curve.XData = rs
                    ' The curve must be both appended and registered with the transaction before
                    ' Commit for it to be saved with the drawing.
                    acBlkTblRec.AppendEntity(main_curve)
                    acTrans.AddNewlyCreatedDBObject(main_curve, True)

                    ' Commit sits inside both checks, so only a successful outline changes the
                    ' drawing.
                    acTrans.Commit()

                End If

            End If
        End Using
    End Sub


End Class
