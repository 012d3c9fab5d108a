' Draws the bottom middle bars of a beam cross-section in AutoCAD, together with the leader and
' callout text that annotate them. The section's width and height come from Section_Info. The bar
' count and diameter come from the bottom B_MBar record of Section_Bar_Info. A capacity ID picks
' which interior slots between the two corner positions get a node. A horizontal leader then runs
' from a text anchor left of the section to near the last drawn node, and the bar count, diameter
' and label markers are placed along it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_VAR

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadText = Autodesk.AutoCAD.DatabaseServices.DBText
Imports AcadMText = Autodesk.AutoCAD.DatabaseServices.MText

Partial Module molDraw
    ''' <summary>
    ''' Xo is the horizontal centre of the section and Yo its top edge, since the bottom row is
    ''' found by subtracting the full scaled height. Nothing is drawn when the bar quantity is below
    ''' one. tBarCapa_ID both indexes Bar_Capacity and selects the node pattern below.
    ''' </summary>
    Sub Draw_Section_Bar_M_Bottom(Xo As Decimal, Yo As Decimal, tSection As Section_Info,
                                  tBar As Section_Bar_Info, tBarCapa_ID As Integer)

        ' Bar radius in drawing units, scaled by SYS_Draw_Scale / 25; with a scale of 25 it equals
        ' SYS_Bar_Ao unchanged.
        Dim R_Bar As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25
        ' Cover inset from the section edge to the bar surface: 15 units at scale 25, 30 at scale
        ' 50.
        Dim dDelta As Decimal = 15 * SYS_Draw_Scale / 25
        Dim D0 As Decimal

        Dim tBar_Info As Bar_Info
        Dim i As Integer, dX As Decimal

        ' Section width and height are scaled with SYS_Draw_Scale_factor, while the radius and
        ' cover above use SYS_Draw_Scale / 25, so the two groups scale independently.
        Dim wB As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim hH As Decimal = tSection.B_H * SYS_Draw_Scale_factor

        ' Only the bottom middle bar record is read; the rest of tBar is not used here.
        tBar_Info = tBar.B_Bottom.B_MBar

        ' Left and right bar centres sit cover plus radius inside each side face. Example: Xo = 0,
        ' wB = 300, dDelta = 15, R_Bar = 10 gives XO_N1 = -125 and XO_N2 = 125.
        Dim XO_N1 As Decimal = Xo - wB / 2 + dDelta + R_Bar
        Dim XO_N2 As Decimal = Xo + wB / 2 - dDelta - R_Bar
        ' The bar row centre sits cover plus radius above the bottom face, at Yo - hH.
        Dim YO_N As Decimal = Yo - hH + dDelta + R_Bar
        ' D0 is negative, so YO_N + D0 lies below the bar row by cover, radius and 3.2 text
        ' heights. With dDelta 15, R_Bar 10 and text height 2.5, D0 = -33, and the leader sits 33
        ' units under the bar centres.
        D0 = -dDelta - R_Bar - 3.2 * SYS_D_TextH_SM

        ' The callout text anchor is 7 small-text heights left of the section's left face; the
        ' leader starts here and the labels are stacked further left of it.
        Dim XO_Text As Decimal = Xo - wB / 2 - 7 * SYS_D_TextH_SM
        ' The early exit comes before Bar_Capacity is read, so an empty bar set draws neither
        ' nodes, leader nor text.
        If tBar_Info.C_Quantity < 1 Then
            Exit Sub
        End If

        ' A_Capacity is the number of evenly spaced slots across XO_N1..XO_N2. tDelta is the gap
        ' between neighbours: capacity 5 over a span of 250 gives 62.5.
        Dim tBarCapa As Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        Dim tDelta As Decimal = 0
        ' With a capacity of 0 or 1, tDelta stays 0 and the division is skipped. The leader end
        ' then collapses to XO_N1 - 0.5 * |D0|.
        If tBarCapa.A_Capacity > 1 Then
            tDelta = (XO_N2 - XO_N1) / (tBarCapa.A_Capacity - 1)
        End If
        ' In each case, the last argument of Add_SNode_by_ID_with_Line is a slot count and the one
        ' before it a slot index. Index 1 and the count itself are never listed, so the corner
        ' positions get no node from this routine. The tDelta multiplier in each Add_Line is the
        ' highest listed index minus one. IDs 3 and above 20 match no case, so only the text and
        ' labels below are drawn for them.
        Select Case tBarCapa_ID
            Case 1
                ' Single interior node: slot 2 of 3, the middle of the span when slots are spaced
                ' evenly.
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 3)

                ' The leader runs along YO_N + D0 and stops half of |D0| short of XO_N1 + tDelta.
                ' With the example numbers above (tDelta 125 for 3 slots, D0 -33), it ends at -125
                ' + 125 - 16.5 = -16.5.
                Add_Line(XO_Text, YO_N + D0,
                XO_N1 + tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)

            ' Two interior nodes in a 4-slot row; the leader reaches toward slot 3, the rightmost
            ' of them.
            Case 2
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 4)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 4)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 2 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            ' Only the centre slot 3 of 5 is used, yet the multiplier 2 matches that same slot,
            ' following the highest-index-minus-one rule.
            Case 4
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 5)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 2 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 5
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 5)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 5)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 3 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 6
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 6)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 6)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 4 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 7
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 7)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 7)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 7)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 5 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            ' Nine-slot layout with slots 4 and 6 left empty. Lists from here on skip some
            ' indices, so the node pattern is not a plain run of consecutive slots.
            Case 8
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 9)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 9)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 9)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 9)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 9)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 7 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 9
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 10)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 10)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 10)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 10)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 10)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 10)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 8 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 10
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 8)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 8)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 8)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 8)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 6 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 11
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 11)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 11)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 9 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 12
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 12)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 12)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 10 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 13
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 13)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 13)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 11 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 14
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 14)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 14)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 12 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 15
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 15)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 14, 15)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 13 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 16
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 14, 16)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 15, 16)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 14 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 17
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 7, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 14, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 15, 17)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 16, 17)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 15 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 18
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 14, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 15, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 16, 18)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 17, 18)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 16 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 19
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 14, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 15, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 16, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 17, 19)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 18, 19)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 17 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
            Case 20
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 2, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 3, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 4, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 5, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 6, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 8, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 9, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 10, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 11, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 12, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 13, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 15, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 16, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 17, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 18, 20)
                Add_SNode_by_ID_with_Line(XO_N1, XO_N2, YO_N, D0, 19, 20)
                Add_Line(XO_Text, YO_N + D0,
                    XO_N1 + 18 * tDelta - 0.5 * Math.Abs(D0), YO_N + D0, LA_KHAC)
        End Select
        ' Bar count and diameter are written just above the leader, 0.4 text heights right of its
        ' start. In AutoCAD text, "%%c" renders the diameter symbol, so 4 bars of size 16 read as
        ' 4 followed by the symbol and 16.
        Add_Text_L_SMText(XO_Text + 0.4 * SYS_D_TextH_SM, YO_N + D0 + 0.32 * SYS_D_TextH_SM, CStr(tBar_Info.C_Quantity) & "%%c" & tBar_Info.B_Fi)

        ' Each label marker is placed on the leader's line, working leftward from the text anchor.
        For i = 0 To tBar_Info.A_Label.Count - 1
            Dim vItem = tBar_Info.A_Label.Item(i)
            ' Markers step left by two text heights: with height 2.5, label 0 is 2.5 left of
            ' XO_Text and label 1 is 7.5 left.
            dX = XO_Text - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            Add_SoThep(dX, YO_N + D0, vItem)
        Next
    End Sub

End Module
