' Builds slab support details in three ways. It draws support-zone bar lines in cyan onto a
' preview bitmap, using the shared span and support lists. It adds label text and a title block to
' model space in the active AutoCAD drawing. It also computes schedule rows: bar length, total
' length and weight. The Add_TK_TypeN_Ex routines run each length through Hieu_Chinh_Chieu_Dai
' before totals and weight are worked out, then pass the row to molThongKe2.Add_TK_Ex. Each
' AutoCAD writer locks the document, opens its own transaction and commits before returning.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Math
Partial Module mdlVeSan

    ''' <summary>
    ''' Walks every support, 0 to Data_Section_Span_Num. Support 0 is the left end and takes its
    ''' data from span 1. The last support takes its data from the last span. An inner support i
    ''' sits between span i on its left and span i+1 on its right. Heights come from the spans, pass
    ''' through GRAPHIC_Doi_Toa_Do_X/Y and go to GRAPHIC_Add_Line_SAN. Data_Section_Span_List must
    ''' therefore hold entries 1 to Data_Section_Span_Num, and Data_Section_Support_List must hold
    ''' entries 0 to Data_Section_Span_Num.
    ''' </summary>
    Public Sub GRAPHIC_Draw_Support_Bar_Ex(ByRef bm As Bitmap)
        Dim i As Integer
        Dim x1 As Decimal
        Dim x2 As Decimal
        Dim y1 As Decimal
        Dim y2 As Decimal
        Dim y5 As Decimal
        Dim y6 As Decimal
        Dim y7 As Decimal
        Dim y8 As Decimal
        Dim R As Decimal
        Dim m_A_Y2 As Decimal
        Dim m_Height As Decimal

        Dim maxHThanh As Decimal
        ''Ton tai Dan Cai
        maxHThanh = Data_Section_Span_List(1).A_GEO.B_Dy - Data_Section_Span_List(1).A_GEO.A_Thick
        For i = 2 To Data_Section_Span_Num
            If maxHThanh > Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick Then maxHThanh = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick
        Next
        ''Ton tai Dan Cai

        For i = 0 To Data_Section_Span_Num
            ' x1 and x2 bound the support along the run. Every line drawn for this support starts
            ' or ends at one of them.
            x1 = Return_Section_Support_Left(i)
            x2 = Return_Section_Support_Right(i)
            ' Which heights get filled depends on the support. Support 0 fills only the right-hand
            ' set (m_Height, m_A_Y2, y5, y6). The last support fills only the left-hand set (y1,
            ' y2, y7, y8). An inner support fills both. Each branch below reads only the set that
            ' its own case filled.
            Select Case i
                Case 0
                    m_Height = Data_Section_Span_List(i + 1).A_GEO.B_Dy
                    m_A_Y2 = Data_Section_Span_List(i + 1).A_GEO.B_Dy - Data_Section_Span_List(i + 1).A_GEO.A_Thick
                    y1 = R
                    y2 = R
                    R = m_Height
                    If (Data_Section_Span_List(1).B_Bar_Bottom.A_Type = 2) Then
                        ' Worked numbers: B_Dy = 150, A_Thick = 120, Ao1 = 15, Ao2 = 10. That
                        ' gives m_A_Y2 = 30 and y5 = 150 − 15 = 135. y6 is 45 when the bottom bar
                        ' type is 2, and 55 otherwise because Ao2 is added.
                        y6 = m_A_Y2 + SYS_GRAPHIC_Ao1
                    Else
                        y6 = m_A_Y2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If
                    y5 = m_Height - SYS_GRAPHIC_Ao1
                Case Data_Section_Span_Num
                    y1 = Data_Section_Span_List(i).A_GEO.B_Dy
                    y2 = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick
                    m_Height = y1
                    m_A_Y2 = y1
                    R = y1
                    If (Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.A_Type = 2) Then
                        y8 = y2 + SYS_GRAPHIC_Ao1
                    Else
                        y8 = y2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If
                    y7 = y1 - SYS_GRAPHIC_Ao1
                ' An inner support mixes two spans. y1, y2, y7 and y8 describe the left span i.
                ' m_Height, m_A_Y2, y5 and y6 describe the right span i+1, so the two spans may
                ' differ in depth.
                Case Else
                    y1 = Data_Section_Span_List(i).A_GEO.B_Dy
                    y2 = Data_Section_Span_List(i).A_GEO.B_Dy - Data_Section_Span_List(i).A_GEO.A_Thick
                    m_Height = Data_Section_Span_List(i + 1).A_GEO.B_Dy
                    m_A_Y2 = Data_Section_Span_List(i + 1).A_GEO.B_Dy - Data_Section_Span_List(i + 1).A_GEO.A_Thick
                    R = Math.Max(y1, m_Height)
                    If (Data_Section_Span_List(i).B_Bar_Bottom.A_Type = 2) Then
                        y8 = y2 + SYS_GRAPHIC_Ao1
                    Else
                        y8 = y2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If
                    If (Data_Section_Span_List(i + 1).B_Bar_Bottom.A_Type = 2) Then
                        y6 = m_A_Y2 + SYS_GRAPHIC_Ao1
                    Else
                        y6 = m_A_Y2 + SYS_GRAPHIC_Ao1 + SYS_GRAPHIC_Ao2
                    End If
                    y7 = y1 - SYS_GRAPHIC_Ao1   'SYS_GRAPHIC_Ao1 = Lop 1 ***
                    y5 = m_Height - SYS_GRAPHIC_Ao1 ' SYS_GRAPHIC_Ao2 = Lop 2 ***
            End Select
            ' All coordinates are converted once here, before any offsets are applied. The m_dim
            ' offsets below are therefore scaled in the same way, by
            ' SYS_GRAPHIC_Draw_Scale_SAN_SAN.
            x1 = GRAPHIC_Doi_Toa_Do_X(x1)
            x2 = GRAPHIC_Doi_Toa_Do_X(x2)
            y1 = GRAPHIC_Doi_Toa_Do_Y(y1)
            y2 = GRAPHIC_Doi_Toa_Do_Y(y2)
            y7 = GRAPHIC_Doi_Toa_Do_Y(y7)
            y8 = GRAPHIC_Doi_Toa_Do_Y(y8)
            m_Height = GRAPHIC_Doi_Toa_Do_Y(m_Height)
            m_A_Y2 = GRAPHIC_Doi_Toa_Do_Y(m_A_Y2)
            y5 = GRAPHIC_Doi_Toa_Do_Y(y5)
            y6 = GRAPHIC_Doi_Toa_Do_Y(y6)
            Dim m_dim_1 As Decimal
            Dim m_dim_2 As Decimal

            ' The Ao1 and Ao2 distances are turned into drawing units, so hook sizes follow the
            ' preview scale.
            m_dim_1 = SYS_GRAPHIC_Ao1 * SYS_GRAPHIC_Draw_Scale_SAN_SAN
            m_dim_2 = SYS_GRAPHIC_Ao2 * SYS_GRAPHIC_Draw_Scale_SAN_SAN

            If (i = 0) Then
                ' Bottom bar type 1 draws nothing at this support.
                If (Data_Section_Span_List(1).B_Bar_Bottom.A_Type <> 1) Then
                    ' The end shape depends on B_Fi. Below 10, the end is a two-segment bend: it
                    ' runs m_dim_1 vertically, then 2·m_dim_1 horizontally. From 10 up, it is a
                    ' single slanted stub, m_dim_1 long and m_dim_1/2 high. Example with x1 = 100,
                    ' m_dim_1 = 10, m_dim_2 = 5: the bend starts at 115 and its foot ends at 135.
                    If (Data_Section_Span_List(1).B_Bar_Bottom.B_BAR.B_Fi < 10) Then
                        ' When B_Kieu_Goi_Doc_Lap is True at an end support, the horizontal run is
                        ' left out and only the end shape is drawn.
                        If (Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False) Then
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x2, y6, Pens.Cyan)
                        End If
                        GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x1 + m_dim_1 + m_dim_2, y6 - m_dim_1, Pens.Cyan)
                        GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6 - m_dim_1, x1 + 3 * m_dim_1 + m_dim_2, y6 - m_dim_1, Pens.Cyan)
                    Else
                        If (Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False) Then
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x2, y6, Pens.Cyan)
                        End If
                        GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x1 + 2 * m_dim_1 + m_dim_2, y6 - 1 / 2 * m_dim_1, Pens.Cyan)
                    End If
                End If
            ElseIf (i = Data_Section_Span_Num) Then
                ' This mirrors the support 0 case at the right edge. Everything is measured back
                ' from x2, and the last span's bottom bar at y8 is used.
                If (Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.A_Type <> 1) Then
                    If (Data_Section_Span_List(Data_Section_Span_Num).B_Bar_Bottom.B_BAR.B_Fi < 10) Then
                        If (Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False) Then
                            GRAPHIC_Add_Line_SAN(bm, x1, y8, x2 - m_dim_1 - m_dim_2, y8, Pens.Cyan)  'chan thep
                        End If
                        GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8, x2 - m_dim_1 - m_dim_2, y8 - m_dim_1, Pens.Cyan)
                        GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8 - m_dim_1, x2 - 3 * m_dim_1 - m_dim_2, y8 - m_dim_1, Pens.Cyan)
                    Else
                        If (Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False) Then
                            GRAPHIC_Add_Line_SAN(bm, x1, y8, x2 - m_dim_1 - m_dim_2, y8, Pens.Cyan)  'chan thep
                        End If
                        GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8, x2 - 2 * m_dim_1 - m_dim_2, y8 - 1 / 2 * m_dim_1, Pens.Cyan)
                    End If
                End If
            Else
                ' When D_Thep_Duoi_Lien_Tuc is set, one line joins the left span's bottom level
                ' (y8) to the right span's bottom level (y6), and no end shapes are drawn.
                If (Data_Section_Support_List(i).D_Thep_Duoi_Lien_Tuc) Then
                    GRAPHIC_Add_Line_SAN(bm, x1, y8, x2, y6, Pens.Cyan)
                Else
                    ' Otherwise each span gets its own bar. The left span's bar stops m_dim_1 +
                    ' m_dim_2 short of x2. The right span's bar starts that far past x1. The two
                    ' bars therefore overlap across the support, each ending in the shape chosen
                    ' by its own B_Fi.
                    If (Data_Section_Span_List(i).B_Bar_Bottom.A_Type <> 1) Then
                        If (Data_Section_Span_List(i).B_Bar_Bottom.B_BAR.B_Fi < 10) Then
                            GRAPHIC_Add_Line_SAN(bm, x1, y8, x2 - m_dim_1 - m_dim_2, y8, Pens.Cyan)  'chan thep
                            GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8, x2 - m_dim_1 - m_dim_2, y8 - m_dim_1, Pens.Cyan)
                            GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8 - m_dim_1, x2 - 3 * m_dim_1 - m_dim_2, y8 - m_dim_1, Pens.Cyan)
                        Else
                            GRAPHIC_Add_Line_SAN(bm, x1, y8, x2 - m_dim_1 - m_dim_2, y8, Pens.Cyan)  'chan thep
                            GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1 - m_dim_2, y8, x2 - 2 * m_dim_1 - m_dim_2, y8 - 1 / 2 * m_dim_1, Pens.Cyan)
                        End If
                    End If
                    If (Data_Section_Span_List(i + 1).B_Bar_Bottom.A_Type <> 1) Then
                        If (Data_Section_Span_List(i + 1).B_Bar_Bottom.B_BAR.B_Fi < 10) Then
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x2, y6, Pens.Cyan)
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x1 + m_dim_1 + m_dim_2, y6 - m_dim_1, Pens.Cyan)
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6 - m_dim_1, x1 + 3 * m_dim_1 + m_dim_2, y6 - m_dim_1, Pens.Cyan)
                        Else
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x2, y6, Pens.Cyan)
                            GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1 + m_dim_2, y6, x1 + 2 * m_dim_1 + m_dim_2, y6 - 1 / 2 * m_dim_1, Pens.Cyan)
                        End If
                    End If
                End If
            End If
            've thep tren
            If (i = 0) Then
                ' On the left end, a top bar is drawn only for C_Bar_Top.A_Type 2, 3 or 5. The
                ' right end uses 2, 4 or 5 instead, so types 3 and 4 appear at one side only.
                If (Data_Section_Span_List(1).C_Bar_Top.A_Type = 2) Or (Data_Section_Span_List(1).C_Bar_Top.A_Type = 3) Or (Data_Section_Span_List(1).C_Bar_Top.A_Type = 5) Then
                    If (Data_Section_Support_List(0).B_Kieu_Goi_Doc_Lap = False) Then GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1, y5, x2, y5, Pens.Cyan)
                    ' The leg runs from y5 (Ao1 below B_Dy) to m_A_Y2 (the B_Dy − A_Thick level),
                    ' at a distance m_dim_1 in from x1.
                    GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1, y5, x1 + m_dim_1, m_A_Y2, Pens.Cyan)
                End If
            ElseIf (i = Data_Section_Span_Num) Then
                If (Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 2) Or (Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 4) Or (Data_Section_Span_List(Data_Section_Span_Num).C_Bar_Top.A_Type = 5) Then
                    ' The horizontal run is left out when B_Kieu_Goi_Doc_Lap is True. The leg is
                    ' always drawn.
                    If (Data_Section_Support_List(Data_Section_Span_Num).B_Kieu_Goi_Doc_Lap = False) Then GRAPHIC_Add_Line_SAN(bm, x1, y7, x2 - m_dim_1, y7, Pens.Cyan)
                    GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1, y7, x2 - m_dim_1, y2, Pens.Cyan)
                End If
            Else
                ' When E_Thep_Tren_Lien_Tuc is set, one line joins the left span's top bar level
                ' (y7) to the right span's (y5).
                If (Data_Section_Support_List(i).E_Thep_Tren_Lien_Tuc) Then
                    GRAPHIC_Add_Line_SAN(bm, x1, y7, x2, y5, Pens.Cyan)
                Else
                    ' Without a continuous top bar, span i ends with a leg at x2 − m_dim_1, and
                    ' span i+1 begins with a leg at x1 + m_dim_1. The same type tests as at the
                    ' ends decide whether each leg is drawn.
                    If (Data_Section_Span_List(i).C_Bar_Top.A_Type = 2) Or (Data_Section_Span_List(i).C_Bar_Top.A_Type = 4) Or (Data_Section_Span_List(i).C_Bar_Top.A_Type = 5) Then
                        GRAPHIC_Add_Line_SAN(bm, x1, y7, x2 - m_dim_1, y7, Pens.Cyan)
                        GRAPHIC_Add_Line_SAN(bm, x2 - m_dim_1, y7, x2 - m_dim_1, y2, Pens.Cyan)
                    End If
                    If (Data_Section_Span_List(i + 1).C_Bar_Top.A_Type = 2) Or (Data_Section_Span_List(i + 1).C_Bar_Top.A_Type = 3) Or (Data_Section_Span_List(i + 1).C_Bar_Top.A_Type = 5) Then
                        GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1, y5, x2, y5, Pens.Cyan)
                        GRAPHIC_Add_Line_SAN(bm, x1 + m_dim_1, y5, x1 + m_dim_1, m_A_Y2, Pens.Cyan)
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Writes two vertical labels, turned 90°, into model space at height Y. The first, height 35,
    ''' is centred at Xo + 70 on layer SYS_L_VTS_TEXT_TCK. The second, height 25, reads "(SL: n)"
    ''' from CK_Num and is centred at Xo + 120 on layer SYS_L_VTS_TEXT_SLCK.
    ''' </summary>
    Public Sub Add_CK_Name(CK_Name, CK_Num, Xo, Y)
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        With acDoc
            ' The document lock lets the database be changed from outside a command context. The
            ' transaction must be committed, or both texts are discarded when it is disposed.
            Using .LockDocument
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim st As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                    Dim txtTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                    '------------------------------------------------------------------

                    Dim txDBText As New DBText()
                    'Set every AutoCAD  entity property by own setting
                    txDBText.SetDatabaseDefaults()
                    ' With TextCenter alignment, the AlignmentPoint set below decides where the
                    ' text lands.
                    txDBText.Position = New Point3d(0, 0, 0)
                    txDBText.Rotation = Math.PI / 2

                    txDBText.Height = 35
                    txDBText.TextString = "(SÀN S1)"
                    txDBText.HorizontalMode = TextHorizontalMode.TextCenter
                    txDBText.AlignmentPoint = New Point3d(Xo + 70, Y, 0)
                    txDBText.Layer = SYS_L_VTS_TEXT_TCK
                    ' Looking up "STEXT" in the text style table throws if that style does not
                    ' exist in the drawing.
                    Call SET_TEXT_STYLE_SAN(txDBText, st("STEXT"))
                    txDBText.WidthFactor = 0.7
                    acBlkTblRec.AppendEntity(txDBText)
                    acTrans.AddNewlyCreatedDBObject(txDBText, True)

                    '------------------------------------------------------------------

                    Dim txDBText2 As New DBText()
                    'Set every AutoCAD  entity property by own setting
                    txDBText2.SetDatabaseDefaults()
                    txDBText2.Position = New Point3d(0, 0, 0)
                    txDBText2.Rotation = Math.PI / 2

                    txDBText2.Height = 25
                    txDBText2.TextString = "(SL: " & CK_Num & ")"
                    txDBText2.HorizontalMode = TextHorizontalMode.TextCenter
                    txDBText2.AlignmentPoint = New Point3d(Xo + 120, Y, 0)
                    txDBText2.Layer = SYS_L_VTS_TEXT_SLCK
                    Call SET_TEXT_STYLE_SAN(txDBText2, st("STEXT"))
                    txDBText2.WidthFactor = 0.7
                    txDBText2.ColorIndex = 7
                    acBlkTblRec.AppendEntity(txDBText2)
                    acTrans.AddNewlyCreatedDBObject(txDBText2, True)
                    ' Both texts are committed together, so either both appear or neither does.
                    acTrans.Commit()
                End Using
            End Using
        End With
    End Sub
    ''' <summary>
    ''' Lengths up to 11700, or any length with tD under 10, come back unchanged. Longer lengths
    ''' gain one extra piece of SYS_SLAB_Chieu_dai_noi_chong·tD for each step counted below.
    ''' </summary>
    Public Function Hieu_Chinh_Chieu_Dai(tL As Double, tD As Double)
        If (tL <= 11700 Or tD < 10) Then
            Hieu_Chinh_Chieu_Dai = tL
            Exit Function
        Else
            Dim temp_value As Double
            temp_value = SYS_SLAB_Chieu_dai_noi_chong * tD
            Dim StepNum As Double
            Dim stepLen As Double
            ' Worked numbers, taking SYS_SLAB_Chieu_dai_noi_chong = 40, tD = 12 and tL = 25000.
            ' temp_value = 480. StepNum = Int(24519 / 11220) = 2. The result is 25000 + 960 =
            ' 25960. Subtracting 1 keeps a length that lands exactly on a step boundary from
            ' gaining an extra step.
            StepNum = Int((tL - temp_value - 1) / (11700 - temp_value))
            stepLen = temp_value * StepNum
            Hieu_Chinh_Chieu_Dai = tL + stepLen
        End If
    End Function
    ''' <summary>
    ''' Maps a bar diameter to a fixed value, with no gaps: up to 6 gives 50; 7–8 gives 60; 9–10
    ''' gives 80; 11 and above gives 100.
    ''' </summary>
    Public Function Get_M_SAN(ByVal DK As Integer) As Integer
        If (DK <= 6) Then Get_M_SAN = 50
        If (DK = 8 Or DK = 7) Then Get_M_SAN = 60
        If (DK = 10 Or DK = 9) Then Get_M_SAN = 80
        If (DK >= 11) Then Get_M_SAN = 100
    End Function
    ''' <summary>
    ''' Scales with the square of Fi: Fi = 10 gives 0.6165376 and Fi = 20 gives 2.4661504. The same
    ''' factor is written inline in each Add_TK_TypeN_Ex.
    ''' </summary>
    Public Function Fi_To_Mass(ByVal Fi) As Double
        Fi_To_Mass = Fi ^ 2 * 0.006165376
    End Function
    ''' <summary>
    ''' Inserts the block definition "TIEUDE.BTKD" into model space at insPoint, on layer
    ''' SYS_L_VTS_TEXT_TK. The block table lookup throws if that block is not defined in the
    ''' drawing. A BlockReference created this way gets no attribute references.
    ''' </summary>
    Public Sub Insert_TK_Title(ByVal insPoint As Point3d)
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        With acDoc
            Using .LockDocument
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim acBlkTblId As ObjectId
                    acBlkTblId = acBlkTbl("TIEUDE.BTKD")

                    '--------------------Insert Block-------------------

                    Dim acBlkRef As BlockReference
                    acBlkRef = New BlockReference(insPoint, acBlkTblId)
                    acBlkRef.Layer = SYS_L_VTS_TEXT_TK
                    acBlkTblRec.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acTrans.Commit()
                End Using
            End Using
        End With
    End Sub
    ''' <summary>
    ''' Builds one schedule row with 1 as its shape argument. The bar length is L2 itself, after
    ''' adjustment.
    ''' </summary>
    Public Sub Add_TK_Type1_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim m_SL As Integer
        ' The total count is the per-item count times the number of items. For example, SL1 = 5
        ' and CK_Num = 4 give 20.
        m_SL = SL1 * CK_Num
        ' These are never assigned, so each is passed to Add_TK_Ex as 0.
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim L8 As Integer
        Dim L9 As Integer
        Dim L10 As Integer
        Dim L11 As Integer
        Dim m_Len As Integer
        m_Len = L2
        ' The adjusted length is stored in an Integer, so any fraction is rounded when it is
        ' assigned.
        m_Len = Hieu_Chinh_Chieu_Dai(m_Len, DK)
        Dim m_m_Bar As Double
        ' Worked numbers: L2 = 3000, DK = 10 and m_SL = 20. The length stays 3000, so m_m_Bar = 60
        ' and M_Weight = 100 · 0.006165376 · 60 ≈ 36.99.
        m_m_Bar = m_Len * m_SL / 1000
        Dim M_Weight As Double
        M_Weight = DK ^ 2 * 0.006165376 * m_m_Bar
        Call molThongKe2.Add_TK_Ex(X, Y, 1, SH, L1, L2, L3, L4, L5, L6, L7, L8, L9, L10, L11, DK, m_Len, SL1, m_SL, m_m_Bar, M_Weight)
    End Sub
    ''' <summary>
    ''' Same steps as type 1, except the length is L2 plus twice M before adjustment. M is passed in
    ''' the slot where type 1 passes L7, and the shape argument is 2.
    ''' </summary>
    Public Sub Add_TK_Type2_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim m_SL As Integer
        m_SL = SL1 * CK_Num
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim L8 As Integer
        Dim L9 As Integer
        Dim L10 As Integer
        Dim m_Len As Integer
        ' Example: L2 = 3000 and M = 80 give 3160, which then goes through Hieu_Chinh_Chieu_Dai.
        m_Len = L2 + 2 * M
        m_Len = Hieu_Chinh_Chieu_Dai(m_Len, DK)
        Dim m_m_Bar As Double
        m_m_Bar = m_Len * m_SL / 1000
        Dim M_Weight As Double
        M_Weight = DK ^ 2 * 0.006165376 * m_m_Bar
        Call molThongKe2.Add_TK_Ex(X, Y, 2, SH, L1, L2, L3, L4, L5, L6, M, L7, L8, L9, L10, DK, m_Len, SL1, m_SL, m_m_Bar, M_Weight)
    End Sub
    ''' <summary>
    ''' Identical to Add_TK_Type2_Ex except that the shape argument passed to Add_TK_Ex is 3.
    ''' </summary>
    Public Sub Add_TK_Type3_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim m_SL As Integer
        m_SL = SL1 * CK_Num
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim L8 As Integer
        Dim L9 As Integer
        Dim L10 As Integer
        Dim m_Len As Integer
        m_Len = L2 + 2 * M
        m_Len = Hieu_Chinh_Chieu_Dai(m_Len, DK)
        Dim m_m_Bar As Double
        m_m_Bar = m_Len * m_SL / 1000
        Dim M_Weight As Double
        M_Weight = DK ^ 2 * 0.006165376 * m_m_Bar
        Call molThongKe2.Add_TK_Ex(X, Y, 3, SH, L1, L2, L3, L4, L5, L6, M, L7, L8, L9, L10, DK, m_Len, SL1, m_SL, m_m_Bar, M_Weight)
    End Sub
    ''' <summary>
    ''' Identical to Add_TK_Type2_Ex except that the shape argument passed to Add_TK_Ex is 4.
    ''' </summary>
    Public Sub Add_TK_Type4_Ex(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim m_SL As Integer
        m_SL = SL1 * CK_Num
        Dim L1 As Integer
        Dim L3 As Integer
        Dim L4 As Integer
        Dim L5 As Integer
        Dim L6 As Integer
        Dim L7 As Integer
        Dim L8 As Integer
        Dim L9 As Integer
        Dim L10 As Integer
        Dim m_Len As Integer
        m_Len = L2 + 2 * M
        m_Len = Hieu_Chinh_Chieu_Dai(m_Len, DK)
        Dim m_m_Bar As Double
        m_m_Bar = m_Len * m_SL / 1000
        Dim M_Weight As Double
        M_Weight = DK ^ 2 * 0.006165376 * m_m_Bar
        Call molThongKe2.Add_TK_Ex(X, Y, 4, SH, L1, L2, L3, L4, L5, L6, M, L7, L8, L9, L10, DK, m_Len, SL1, m_SL, m_m_Bar, M_Weight)
    End Sub

End Module
