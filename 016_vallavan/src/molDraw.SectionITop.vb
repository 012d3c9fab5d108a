' Draws the top row of bar nodes and their call-out for a section drawing, centred horizontally on
' Xo. Module-level settings (SYS_Draw_Scale, SYS_Draw_Scale_factor, SYS_Bar_Ao, SYS_D_TextH_SM)
' scale the section width and a fixed cover into left and right limits and two vertical values,
' and every node call in the routine shares them. The two outer nodes, or a single centre node,
' are placed first. A lookup on the capacity ID and the bar quantity then adds inner nodes by
' index and count. Last, a horizontal leader is drawn past the left face of the section, carrying
' quantity-and-diameter text and one label marker per entry in the bar's label list.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports Autodesk.AutoCAD.Colors

Partial Module molDraw
#Region "-->Section_Bar_Name"
    ''' <summary>
    ''' Takes the drawing origin (Xo, Yo), the section whose A_B width sets the span of the row, the
    ''' bar set whose A_Top.A_IBar entry is drawn, and a capacity ID that chooses which inner node
    ''' positions are added. Nothing is returned; all output is produced through the Add_ helper
    ''' calls, in the order outer nodes, inner nodes, leader, text, label markers.
    ''' </summary>
    Sub Draw_Section_Bar_I_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tBar As molSYS_TYPE.Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        ' Cover is 15 drawing units at a draw scale of 25 and scales linearly with it, so
        ' SYS_Draw_Scale = 50 gives 30 and SYS_Draw_Scale = 25 gives 15.
        Dim Bar_Cover As Decimal = 15 * SYS_Draw_Scale / 25
        ' SYS_Bar_Ao is scaled by the same ratio as the cover, so the two stay in proportion;
        ' cover plus this offset is the inset used on every side below.
        Dim Bar_Ao As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25
        ' Section width is converted with the separate SYS_Draw_Scale_factor rather than the /25
        ' ratio used for cover, e.g. A_B = 300 with a factor of 1 gives B = 300.
        Dim B As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim h As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' Only the A_IBar entry of the top bar group is read; the quantity, the diameter and the
        ' label list used below all come from it.
        Dim tBar_Info As molSYS_TYPE.Bar_Info = tBar.A_Top.A_IBar
        ' Left and right limits of the bar row, each inset from its face by cover plus offset.
        ' Example: Xo = 0, B = 300, cover 15 and offset 10 give Xleft = -125 and Xright = 125.
        Dim Xleft As Decimal = Xo - B / 2 + Bar_Cover + Bar_Ao
        Dim Xright As Decimal = Xo + B / 2 - Bar_Cover - Bar_Ao
        ' Row height, measured down from Yo by the same inset that is used horizontally, so the
        ' row keeps equal clearance from the top and the sides.
        Dim Ytop As Decimal = Yo - Bar_Cover - Bar_Ao
        ' Not a coordinate on its own but a vertical offset that is added back to Ytop below. Ytop
        ' + Ybottom reduces to Yo + 1.2 * SYS_D_TextH_SM, so the leader always sits 1.2 small text
        ' heights above Yo whatever the cover or offset. Example: Yo = 0 and a text height of 2.5
        ' put the leader at y = 3.
        Dim Ybottom As Decimal = Bar_Cover + Bar_Ao + 1.2 * SYS_D_TextH_SM
        ' With more than one bar, index 1 of 2 and index 2 of 2 are passed with Xleft and Xright.
        ' A quantity of 1, 0 or less falls to the single centre node instead, so the inner cases
        ' below only ever add to these two outer calls.
        If tBar_Info.C_Quantity > 1 Then
            Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 1, 2)
            Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 2)
        Else
            ' Single-bar case: one node at Xo, halfway between the faces, using the same row
            ' height and offset as the outer nodes.
            Add_SNode_with_Line(Xo, Ytop, Ybottom)
        End If
        ' Adds inner nodes for the pairing of capacity ID and quantity, each call passing an index
        ' and a count. For every listed pairing, the outer two calls plus these give exactly as
        ' many calls as the quantity, e.g. ID 4 with quantity 5 adds indices 2, 3 and 4 of 5 for
        ' five calls in all. Any pairing not listed, and any ID outside 1 to 20, adds nothing here
        ' and leaves only the outer nodes.
        Select Case tBarCapa_ID
            Case 1
                ' ID 1 handles only a quantity of 3, adding the middle index 2 of 3 for three
                ' nodes in all.
                Select Case tBar_Info.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 3)
                End Select
            ' With four bars, ID 2 adds indices 2 and 3 of 4, filling the row evenly between the
            ' two outer calls.
            Case 2
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 4)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 4)
                End Select
            ' The branch body is identical to ID 2, so IDs 2 and 3 draw the same nodes for four
            ' bars and nothing extra otherwise.
            Case 3
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 4)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 4)
                End Select
            ' ID 4 handles only five bars, adding indices 2 to 4 of 5.
            Case 4
                Select Case tBar_Info.C_Quantity
                    Case 5
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 5)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 5)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 5)
                End Select
            ' ID 5 accepts two quantities that share the count 5. Three bars use only the middle
            ' index 3 of 5, and five bars fill indices 2 to 4.
            Case 5
                Select Case tBar_Info.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 5)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 5)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 5)
                End Select
            ' From ID 6 on, a quantity of 4 picks two inner indices out of the larger count rather
            ' than out of 4, so the spacing differs from IDs 2 and 3.
            Case 6
                Select Case tBar_Info.C_Quantity
                    ' Four bars under ID 6 use the two central indices 3 and 4 of 6.
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 6)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 6)
                    Case 6
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 6)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 6)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 6)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 6)
                End Select
            ' ID 7 with four bars takes indices 3 and 5 of 7, leaving 2, 4 and 6 unused; seven
            ' bars fill 2 to 6.
            Case 7
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 7)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 7)
                    Case 7
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 7)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 7)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 7)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 7)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 7)
                End Select
            ' Under ID 8, both branches pass a count of 9, not 8, and the full branch fires only
            ' when the quantity is 9.
            Case 8
                Select Case tBar_Info.C_Quantity
                    ' Four bars take indices 4 and 6 of 9.
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 9)
                    Case 9
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 9)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 9)
                End Select
            ' ID 9 passes a count of 10 and fires its full branch on ten bars; four bars take
            ' indices 4 and 7 of 10.
            Case 9
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 10)
                    Case 10
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 10)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 10)
                End Select
            ' ID 10 passes a count of 8 and fires its full branch on eight bars.
            Case 10
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 8)
                    ' Eight bars fill indices 2 to 7 of 8; four bars take 3 and 6 of 8 above.
                    Case 8
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 8)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 8)
                End Select
            ' From ID 11 through 20, the count passed equals the ID, and the full branch fires
            ' only when the quantity equals the ID, filling every index from 2 to ID - 1.
            Case 11
                Select Case tBar_Info.C_Quantity
                    ' Four bars under ID 11 take indices 4 and 8 of 11.
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 11)
                    Case 11
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 11)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 11)
                End Select
            ' ID 12: four bars take indices 5 and 8 of 12, and twelve bars fill 2 to 11.
            Case 12
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 12)
                    Case 12
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 12)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 12)
                End Select
            Case 13
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 13)
                    Case 13
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 13)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 13)
                End Select
            ' ID 14: four bars take indices 5 and 10 of 14.
            Case 14
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 14)
                    Case 14
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 14)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 14)
                End Select
            Case 15
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 15)
                    Case 15
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 15)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 15)
                End Select
            ' ID 16: four bars take indices 6 and 11 of 16.
            Case 16
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 16)
                    Case 16
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 16)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 15, 16)
                End Select
            Case 17
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 17)
                    Case 17
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 15, 17)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 16, 17)
                End Select
            ' ID 18: four bars take indices 7 and 12 of 18.
            Case 18
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 18)
                    Case 18
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 15, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 16, 18)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 17, 18)
                End Select
            Case 19
                Select Case tBar_Info.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 19)
                    Case 19
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 15, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 16, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 17, 19)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 18, 19)
                End Select
            ' This is the last listed ID; any larger ID adds no inner nodes.
            Case 20
                Select Case tBar_Info.C_Quantity
                    ' Four bars take indices 7 and 14 of 20.
                    Case 4
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 20)
                    ' Twenty bars fill indices 2 to 19, giving twenty calls with the two outer
                    ' ones.
                    Case 20
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 2, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 3, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 4, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 5, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 6, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 7, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 8, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 9, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 10, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 11, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 12, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 13, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 14, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 15, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 16, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 17, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 18, 20)
                        Add_SNode_by_ID_with_Line(Xleft, Xright, Ytop, Ybottom, 19, 20)
                End Select
        End Select
        ' Start of the leader, 7 small text heights left of the section's left face. Example: Xo =
        ' 0, B = 300 and a text height of 2.5 give Xbar = -167.5.
        Dim Xbar As Decimal = Xo - B / 2 - 7 * SYS_D_TextH_SM
        ' With several bars, the leader runs at height Ytop + Ybottom from Xbar toward the row and
        ' stops half of Ybottom short of Xright. Example: Xright = 125 and Ybottom = 28 end it at
        ' x = 111.
        If tBar_Info.C_Quantity > 1 Then
            Add_Line(Xbar, Ytop + Ybottom, Xright - 0.5 * Ybottom, Ytop + Ybottom, LA_KHAC)
        Else
            ' A single bar has no right-hand limit node, so the leader stops half of Ybottom short
            ' of the centre Xo instead.
            Add_Line(Xbar, Ytop + Ybottom, Xo - 0.5 * Ybottom, Ytop + Ybottom, LA_KHAC)
        End If
        ' The text starts 0.4 text heights right of the leader start and sits 0.32 text heights
        ' above the leader. %%c is the AutoCAD control code for the diameter symbol, so quantity 4
        ' and B_Fi 20 give the string 4%%c20, shown as 4⌀20.
        Add_Text_L_SMText(Xbar + 0.4 * SYS_D_TextH_SM, Ytop + Ybottom + 0.32 * SYS_D_TextH_SM, CStr(tBar_Info.C_Quantity) & "%%c" & CStr(tBar_Info.B_Fi))
        ' One marker is drawn per entry in A_Label; an empty list skips the loop, since the upper
        ' bound Count - 1 is then -1.
        For i As Integer = 0 To tBar_Info.A_Label.Count - 1
            ' Markers run leftward from the leader start: the first sits one text height left of
            ' Xbar and each next one sits two text heights further. Example: Xbar = -167.5 and a
            ' text height of 2.5 give -170, -175 and -180.
            Dim x_Bar As Decimal = Xbar - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            ' Every marker is placed at the leader's height Ytop + Ybottom, so the markers line up
            ' with the line and the text.
            Add_SoThep(x_Bar, Ytop + Ybottom, tBar_Info.A_Label(i))
        Next
    End Sub

#End Region

End Module
