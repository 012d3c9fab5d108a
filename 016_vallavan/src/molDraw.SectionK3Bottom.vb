' Draws the bottom layer of bar symbols for one beam cross-section, then a leader line and callout
' text for that layer. Draw_Section_Bar_K3_Bottom first works out two outer bar positions and a
' row height from the section size, the draw scales and MD_N. It then places either an outer pair
' or a single centre bar, and uses tBarCapa_ID together with the bar count to choose which extra
' slots to fill. Every node call shares the same span X0a to X0b, row Y0 and radius R, so only the
' slot index and slot total change between calls. The callout starts left of the section at X1 and
' shows the count, a diameter sign and the bar size, with any bar labels stacked further to the
' left.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Doc = Autodesk.AutoCAD.ApplicationServices.DocumentExtension
Imports DBSYS = Autodesk.AutoCAD.DatabaseServices
Imports Geo3D = Autodesk.AutoCAD.Geometry
Imports Edt = Autodesk.AutoCAD.EditorInput
Imports Tra = Autodesk.AutoCAD.Colors
Imports sxGRF = Autodesk.AutoCAD.GraphicsInterface
Imports sxGEO = Autodesk.AutoCAD.Geometry

Partial Module molDraw

#Region "Draw_Section_Bar_K3_Bottom"
    ''' <summary>
    ''' Reads only tBar.B_Bottom.D_K3Bar and the A_B and B_H sizes of tSection. The sizes are scaled
    ''' by SYS_Draw_Scale_factor, while the cover offsets use SYS_Draw_Scale / 25. Xo is the
    ''' horizontal centre of the section, since both faces are found at Xo ± W1/2. Yo is its top
    ''' edge, because the bottom face is reached by subtracting the full height H1. Nothing is
    ''' returned; all output goes through the Add_ helpers.
    ''' </summary>
    Public Sub Draw_Section_Bar_K3_Bottom(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        ' dR is a fixed 15 and dR0 is SYS_Bar_Ao, both converted with the same Scale/25 ratio.
        ' With SYS_Draw_Scale = 25 they stay 15 and SYS_Bar_Ao; with 50 both double.
        Dim dR As Decimal = 15 * SYS_Draw_Scale / 25
        Dim dR0 As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25
        Dim W1 As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim H1 As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' TB is the only bar record read here. Its C_Quantity drives every branch below, and its
        ' B_Fi and A_Label feed the callout.
        Dim TB As Bar_Info = tBar.B_Bottom.D_K3Bar

        ' X0a and X0b are pulled in from the left and right faces by dR + dR0. Worked example: Xo
        ' = 0, W1 = 300, dR = 15, dR0 = 25 gives X0a = -150 + 40 = -110 and X0b = 110. If W1 is
        ' smaller than 2 * (dR + dR0), the two values cross and X0a ends up right of X0b.
        Dim X0a As Decimal = Xo - W1 / 2 + dR + dR0
        Dim X0b As Decimal = Xo + W1 / 2 - dR - dR0
        ' The row height is the bottom face Yo - H1 raised by the same dR + dR0 cover plus 2 *
        ' MD_N. R = MD_N is the radius handed to every node call, and the leader below runs at Y0
        ' + R, one radius above this row height.
        Dim Y0 As Decimal = Yo - H1 + dR + dR0 + 2 * MD_N
        Dim R As Decimal = MD_N
        ' X1 is the left end of the leader and the anchor for the callout text and labels. It lies
        ' 7 small-text heights outside the left face of the section.
        Dim X1 As Decimal = Xo - W1 / 2 - 7 * SYS_D_TextH_SM

        ' A zero or negative count draws nothing at all, not even the leader or the text.
        If TB.C_Quantity < 1 Then Return
        ' With two or more bars, the outer pair is drawn as slots 1 and 2 of 2 on the X0a..X0b
        ' span. Every case below adds only slots numbered from 2 up to one less than its total, so
        ' the number drawn is 2 plus the extra calls made there.
        If TB.C_Quantity > 1 Then
            Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 1, 2)
            Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 2)
        Else
            ' A single bar is drawn once at the section centre Xo instead of on the span.
            Add_SNode_with_Line(Xo, Y0, R)
        End If

        ' tBarCapa_ID picks the slot total, and the bar count picks which inner slots of that
        ' total to fill. A count that matches no inner Case, or an ID outside 1 to 20, adds
        ' nothing here, so only the outer pair or single centre bar from above is drawn. In the
        ' full-row branches the count equals the slot total n and slots 2 to n-1 are filled,
        ' giving 2 + (n - 2) = n bars.
        Select Case tBarCapa_ID

            ' ID 1 with 3 bars adds slot 2 of 3, giving three bars; any other count with ID 1
            ' keeps just the outer pair.
            Case 1
                Select Case TB.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 3) 'tam1
                End Select
            ' IDs 2 and 3 share one branch: 4 bars fill slots 2 and 3 of 4, so all four slots are
            ' used.
            Case 2, 3
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 4) 'tam1
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 4) 'tam1
                End Select
            ' ID 4 uses a 5-slot total for both counts. Four bars fill slots 2 and 4, leaving slot
            ' 3 empty, while five bars fill slots 2, 3 and 4.
            Case 4
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 5) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 5) 'tam1
                    Case 5
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 5) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 5)
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 5) 'tam1
                End Select
            ' ID 5 also works on 5 slots, but with 3 bars it fills slot 3 of 5 rather than slot 2
            ' of 3 as ID 1 does.
            Case 5
                Select Case TB.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 5) 'tam1
                    Case 5
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 5) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 5) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 5) 'tam1
                End Select
            ' From ID 6 on, a count of 4 adds two chosen inner slots and leaves the others empty.
            ' A count equal to the slot total fills every inner slot. For example, ID 6 with 4
            ' bars fills slots 2 and 5 of 6, and with 6 bars fills slots 2 to 5.
            Case 6
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 6) 'tam1
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 6) 'tam1
                    Case 6
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 6) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 6) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 6) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 6) 'tam1
                End Select
            Case 7
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 7) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 7) 'tam1
                    Case 7
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 7) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 7) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 7) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 7) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 7) 'tam1
                End Select
            ' IDs 8, 9 and 10 do not use their own number as the slot total: ID 8 uses 9 slots, ID
            ' 9 uses 10, and ID 10 uses 8. The full-row branch is reached only when the count
            ' equals that total (9, 10 and 8 respectively).
            Case 8
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 9) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 9) 'tam1
                    Case 9
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 9) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 9) 'tam1
                End Select
            Case 9
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 10) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 10) 'tam1
                    Case 10
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 10) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 10) 'tam1
                End Select
            ' ID 10 with 4 bars fills slots 3 and 6 of 8; with 8 bars it fills slots 2 to 7 of 8.
            Case 10
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 8) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 8) 'tam1
                    Case 8
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 8) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 8) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 8) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 8) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 8) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 8) 'tam1
                End Select
            ' From ID 11 to 20 the slot total equals the ID again, and the full-row count must
            ' match it. Any count other than 4 or the ID keeps only the outer pair.
            Case 11
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 11) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 11) 'tam1
                    Case 11
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 11) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 11) 'tam1
                End Select
            Case 12
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 12) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 12) 'tam1
                    Case 12
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 12) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 12) 'tam1
                End Select
            Case 13
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 13) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 13) 'tam1
                    Case 13
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 13) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 13) 'tam1
                End Select
            Case 14
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 14) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 14) 'tam1
                    Case 14
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 14) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 14) 'tam1
                End Select
            Case 15
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 15) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 15) 'tam1
                    Case 15
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 15) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 15) 'tam1
                End Select
            Case 16
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 16) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 16) 'tam1
                    Case 16
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 16) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 15, 16) 'tam1
                End Select
            Case 17
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 17) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 17) 'tam1
                    Case 17
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 15, 17) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 16, 17) 'tam1
                End Select
            Case 18
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 18) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 18) 'tam1
                    Case 18
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 15, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 16, 18) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 17, 18) 'tam1
                End Select
            Case 19
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 19) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 19) 'tam1
                    Case 19
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 15, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 16, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 17, 19) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 18, 19) 'tam1
                End Select
            Case 20
                Select Case TB.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 20) 'tam1 
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 20) 'tam1
                    Case 20
                        Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 2, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 3, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 4, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 5, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 6, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 7, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 8, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 9, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 10, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 11, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 12, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 13, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 14, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 15, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 16, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 17, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 18, 20) : Add_SNode_by_ID_with_Line(X0a, X0b, Y0, R, 19, 20) 'tam1
                End Select
        End Select
        ' The leader runs right along Y0 + R from X1. With several bars it stops half a radius
        ' short of X0b; with a single bar it stops half a radius short of the centre Xo.
        If TB.C_Quantity > 1 Then
            Add_Line(X1, Y0 + R, X0b - 0.5 * R, Y0 + R, LA_KHAC)
        Else
            Add_Line(X1, Y0 + R, Xo - 0.5 * R, Y0 + R, LA_KHAC)
        End If
        ' The text sits just above the leader, shifted right by 0.4 and up by 0.32 small-text
        ' heights. %%c is the AutoCAD control code for the diameter sign, so a count of 4 with
        ' B_Fi = 20 shows as 4Ø20.
        Add_Text_L_SMText(X1 + 0.4 * SYS_D_TextH_SM, Y0 + R + 0.32 * SYS_D_TextH_SM, TB.C_Quantity & "%%c" & TB.B_Fi)

        ' Labels stack leftwards from X1, one small-text height out for the first and two more for
        ' each after it. With SYS_D_TextH_SM = 2.5, label 0 sits at X1 - 2.5, label 1 at X1 - 7.5
        ' and label 2 at X1 - 12.5. All labels share the leader height Y0 + R. An empty A_Label
        ' list skips the loop entirely.
        For i = 0 To TB.A_Label.Count - 1
            Dim X2 = X1 - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
            Add_SoThep(X2, Y0 + R, TB.A_Label(i))
        Next

    End Sub
#End Region

End Module
