' Draws the extra top bars of a beam cross-section as leader ticks below the top face, then one
' horizontal leader line carrying the bar count, diameter and label. Bar positions come from a
' capacity layout picked by Q_BarCapacity_ID: the two end slots are fixed, and a Select Case picks
' which inner slots to fill for each supported quantity. Nothing is drawn unless End_Section is
' True and at least one bar is specified.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.String
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module molDraw
    ''' <summary>
    ''' Xo is the section's horizontal centre and Yo its top face, in drawing units; every output
    ''' goes through Add_SNode, Add_Line, Add_Text_L_SMText and Add_SoThep.
    ''' </summary>
    Public Sub Draw_SB_Add_Top_K_Bar(Xo As Decimal, Yo As Decimal, End_Section As Boolean)
        Dim B_Column = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H_Beam = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim Q_Capacity = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim Bar_Capacity_Info = Bar_Capacity(Q_Capacity)
        Dim Thep_Goi_Y As Bar_Main_Info = Beam_Section_Total_Info.H_Bar_Add_Top_K
        ' Xvdau and Xvcuoi are the left and right end slots, inset from each column face by both
        ' cover values SYS_Bar_Ao1 and SYS_Bar_Ao2.
        Dim Xvdau = Xo - B_Column / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2, Xvcuoi = Xo + B_Column / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Yv lies a further MD_N below the covers, and B reuses MD_N as the height of each tick,
        ' so every tick ends on the leader line at Yv - B.
        Dim Yv As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2 - MD_N, Spacing As Decimal = 0
        Dim B As Decimal = MD_N
        ' The text column starts seven small-text heights left of the section face.
        Dim Text_Pos As Decimal = Xo - B_Column / 2 - 7 * SYS_D_TextH_SM
        ' The capacity lookup and the positions above are computed first, but nothing is drawn
        ' unless both conditions hold.
        If Not (Thep_Goi_Y.C_Quantity >= 1 And End_Section = True) Then Exit Sub

        ' Capacity ID 0 means a single bar at the centre Xo, and Spacing stays 0; any other ID
        ' always draws both end bars first.
        If Q_Capacity = 0 Then
            Add_SNode(Xo, Yv)
            Add_Line(Xo, Yv, Xo - 0.5 * B, Yv - B, LA_KHAC())
        Else
            Add_SNode(Xvdau, Yv)
            Add_Line(Xvdau, Yv, Xvdau - 0.5 * B, Yv - B, LA_KHAC())
            Add_SNode(Xvcuoi, Yv)
            Add_Line(Xvcuoi, Yv, Xvcuoi - 0.5 * B, Yv - B, LA_KHAC())
            ' Capacity A_Capacity gives A_Capacity - 1 equal gaps; for example, end slots at 0 and
            ' 300 with a capacity of 4 give Spacing = 100, so the slots are at 0, 100, 200 and
            ' 300.
            Spacing = (Xvcuoi - Xvdau) / (Bar_Capacity_Info.A_Capacity - 1)
        End If

        ' Each case fills inner slots by index i, at Xvdau + i * Spacing. A quantity not listed
        ' under its case leaves only the two end bars drawn.
        Select Case Q_Capacity
            Case 1
                ' Capacity 1 fills consecutive slots; for example, a quantity of 5 draws slots 1
                ' to 3, which with the two end bars makes 5.
                For i = 1 To Thep_Goi_Y.C_Quantity - 2 Step 1
                    Add_SNode(Xvdau + i * Spacing, Yv)
                    Add_Line(Xvdau + i * Spacing, Yv, Xvdau + i * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                Next
            Case 2, 3
                ' For capacity IDs 2 and 3, only a quantity of 4 adds inner bars, at slots 1 and
                ' 2.
                If Thep_Goi_Y.C_Quantity = 4 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

            Case 4, 5
                ' A quantity of 3 adds one bar at slot 2. A quantity of 4 adds slots 1 and 3, and
                ' a quantity of 5 adds slots 1 to 3.
                If Thep_Goi_Y.C_Quantity = 3 Then
                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If
                If Thep_Goi_Y.C_Quantity = 4 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If
                If Thep_Goi_Y.C_Quantity = 5 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

            Case 6
                ' For capacity ID 6, a quantity of 4 adds the two slots 2 and 3, and a quantity of
                ' 6 adds slots 1 to 4.
                If Thep_Goi_Y.C_Quantity = 4 Then
                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

                If Thep_Goi_Y.C_Quantity = 6 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 4 * Spacing, Yv)
                    Add_Line(Xvdau + 4 * Spacing, Yv, Xvdau + 4 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

            Case 7
                ' For capacity ID 7, a quantity of 4 adds slots 2 and 4, and a quantity of 7 adds
                ' slots 1 to 5.
                If Thep_Goi_Y.C_Quantity = 4 Then
                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 4 * Spacing, Yv)
                    Add_Line(Xvdau + 4 * Spacing, Yv, Xvdau + 4 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

                If Thep_Goi_Y.C_Quantity = 7 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 4 * Spacing, Yv)
                    Add_Line(Xvdau + 4 * Spacing, Yv, Xvdau + 4 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 5 * Spacing, Yv)
                    Add_Line(Xvdau + 5 * Spacing, Yv, Xvdau + 5 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

            Case 8
                ' For capacity ID 8, a quantity of 4 adds slots 3 and 5, and a quantity of 9 adds
                ' slots 1 to 7.
                If Thep_Goi_Y.C_Quantity = 4 Then
                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 5 * Spacing, Yv)
                    Add_Line(Xvdau + 5 * Spacing, Yv, Xvdau + 5 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

                If Thep_Goi_Y.C_Quantity = 9 Then
                    Add_SNode(Xvdau + Spacing, Yv)
                    Add_Line(Xvdau + Spacing, Yv, Xvdau + Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 2 * Spacing, Yv)
                    Add_Line(Xvdau + 2 * Spacing, Yv, Xvdau + 2 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 3 * Spacing, Yv)
                    Add_Line(Xvdau + 3 * Spacing, Yv, Xvdau + 3 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 4 * Spacing, Yv)
                    Add_Line(Xvdau + 4 * Spacing, Yv, Xvdau + 4 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 5 * Spacing, Yv)
                    Add_Line(Xvdau + 5 * Spacing, Yv, Xvdau + 5 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 6 * Spacing, Yv)
                    Add_Line(Xvdau + 6 * Spacing, Yv, Xvdau + 6 * Spacing - 0.5 * B, Yv - B, LA_KHAC())

                    Add_SNode(Xvdau + 7 * Spacing, Yv)
                    Add_Line(Xvdau + 7 * Spacing, Yv, Xvdau + 7 * Spacing - 0.5 * B, Yv - B, LA_KHAC())
                End If

        End Select
        ' The leader runs from the text column to the lower end of the rightmost tick, which is
        ' the lower end of Xo's tick when capacity ID 0 is used. This makes all ticks meet it.
        Add_Line(Text_Pos, Yv - B, If(Q_Capacity = 0, Xo, Xvcuoi) - 0.5 * B, Yv - B, LA_KHAC())
        ' %%c is the AutoCAD control code for the diameter symbol, so this reads as the count, the
        ' diameter sign and B_Fi, set just above the leader.
        Add_Text_L_SMText(Text_Pos + 0.4 * SYS_D_TextH_SM, Yv - B + 0.32 * SYS_D_TextH_SM, Thep_Goi_Y.C_Quantity & "%%c" & Thep_Goi_Y.B_Fi)
        ' The bar label is placed one text height left of the leader's start, on the leader line
        ' itself.
        Add_SoThep(Text_Pos - SYS_D_TextH_SM, Yv - B, Thep_Goi_Y.A_Label)
    End Sub

End Module
