' Draws the bottom main reinforcement of a beam cross-section: a node at each bar position along
' the lower cover line, a slanting leader from each node down to one shared horizontal shelf, and
' the count-and-diameter text plus a bar label at the shelf's left end. All inputs come from
' module-level state (Beam_Section_Total_Info, Bar_Capacity and the SYS_ scale, cover and
' text-height settings), so that state must be filled before the call. Bar positions are evenly
' spaced slots between the two inner cover lines, and the layout ID together with the bar quantity
' decides which slots get a bar.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Runtime

Partial Module molDraw
#Region "BEAM_Reinforced_2020------------------6_____________"

    ''' <summary>
    ''' Xo is the horizontal centre of the section and Yo its top edge, since the bottom face is
    ''' taken as Yo - H.
    ''' </summary>
    Public Sub Draw_SB_Main_Bottom_Bar(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim B As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor
        Dim MBar_ID As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim BarCap As Bar_Capacity_Info = Bar_Capacity(MBar_ID)
        Dim MBar As Bar_Main_Info = Beam_Section_Total_Info.F_Bar_Main_Bottom

        ' X1 and X2 are the outermost bar slots, inset from each side face by both cover terms,
        ' and Y1 is inset the same amount above the bottom face; e.g. B = 300 with covers 25 and
        ' 10 gives X1 = Xo - 115 and X2 = Xo + 115.
        Dim X1 As Decimal = Xo - B / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim X2 As Decimal = Xo + B / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Dim Y1 As Decimal = Yo - H + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim dX As Decimal
        ' Each leader drops by LineH and slants left by half of that, so its foot lands 1.2 small
        ' text heights below the bottom face, where the shelf is drawn.
        Dim LineH As Decimal = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM
        ' The shelf starts seven small text heights left of the left face, leaving room for the
        ' label and the bar text.
        Dim Xo_Tip As Decimal = Xo - B / 2 - 7 * SYS_D_TextH_SM
        'Bar_Main_Bottom!
        If MBar_ID = 0 Then
            ' Layout 0 draws a single bar at the centre and leaves dX unset, so no case below uses
            ' it.
            Add_SNode(Xo, Y1)
            Add_Line(Xo, Y1, Xo - 0.5 * LineH, Y1 - LineH, LA_KHAC)
        Else
            Add_SNode(X1, Y1)
            Add_Line(X1, Y1, X1 - 0.5 * LineH, Y1 - LineH, LA_KHAC)

            Add_SNode(X2, Y1)
            Add_Line(X2, Y1, X2 - 0.5 * LineH, Y1 - LineH, LA_KHAC)
            ' Slot k sits at X1 + k * dX, making X2 slot capacity - 1; e.g. capacity 4 with X2 -
            ' X1 = 230 gives dX of about 76.67.
            dX = (X2 - X1) / (BarCap.A_Capacity - 1)
        End If
        ' The two corner bars are already drawn, so each case adds only interior slots; a quantity
        ' not matched by its case leaves just the corners.
        Select Case MBar_ID
            Case 1
                ' Fills slots 1 to quantity - 2 in a row, e.g. quantity 5 adds slots 1, 2 and 3,
                ' giving five bars with the corners.
                For i = 1 To MBar.C_Quantity - 2
                    Add_SNode(X1 + i * dX, Y1)
                    Add_Line(X1 + i * dX, Y1, X1 + i * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                Next
            Case 2, 3
                If MBar.C_Quantity = 4 Then
                    Add_SNode(X1 + dX, Y1)
                    Add_Line(X1 + dX, Y1, X1 + dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
            Case 4, 5
                If MBar.C_Quantity = 5 Then
                    Add_SNode(X1 + dX, Y1)
                    Add_Line(X1 + dX, Y1, X1 + dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
            Case 6
                ' With four bars only slots 2 and 3 join the corners; with six, slots 1 to 4 are
                ' filled.
                If MBar.C_Quantity = 4 Then
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
                If MBar.C_Quantity = 6 Then
                    Add_SNode(X1 + 1 * dX, Y1)
                    Add_Line(X1 + 1 * dX, Y1, X1 + 1 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 4 * dX, Y1)
                    Add_Line(X1 + 4 * dX, Y1, X1 + 4 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
            Case 7
                ' Four bars use slots 2 and 4, leaving gaps between them rather than packing them
                ' together.
                If MBar.C_Quantity = 4 Then
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 4 * dX, Y1)
                    Add_Line(X1 + 4 * dX, Y1, X1 + 4 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
                If MBar.C_Quantity = 7 Then
                    Add_SNode(X1 + 1 * dX, Y1)
                    Add_Line(X1 + 1 * dX, Y1, X1 + 1 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 4 * dX, Y1)
                    Add_Line(X1 + 4 * dX, Y1, X1 + 4 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 5 * dX, Y1)
                    Add_Line(X1 + 5 * dX, Y1, X1 + 5 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
            Case 8
                If MBar.C_Quantity = 4 Then
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 5 * dX, Y1)
                    Add_Line(X1 + 5 * dX, Y1, X1 + 5 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
                ' Nine bars fill slots 1 to 7 plus the corners, while four bars above use slots 3
                ' and 5.
                If MBar.C_Quantity = 9 Then
                    Add_SNode(X1 + 1 * dX, Y1)
                    Add_Line(X1 + 1 * dX, Y1, X1 + 1 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 2 * dX, Y1)
                    Add_Line(X1 + 2 * dX, Y1, X1 + 2 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 3 * dX, Y1)
                    Add_Line(X1 + 3 * dX, Y1, X1 + 3 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 4 * dX, Y1)
                    Add_Line(X1 + 4 * dX, Y1, X1 + 4 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 5 * dX, Y1)
                    Add_Line(X1 + 5 * dX, Y1, X1 + 5 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 6 * dX, Y1)
                    Add_Line(X1 + 6 * dX, Y1, X1 + 6 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                    Add_SNode(X1 + 7 * dX, Y1)
                    Add_Line(X1 + 7 * dX, Y1, X1 + 7 * dX - 0.5 * LineH, Y1 - LineH, LA_KHAC)
                End If
        End Select
        ' The shelf ends at the foot of the rightmost leader, so it passes under every leader foot
        ' drawn above; layout 0's only leader is the centre one.
        Add_Line(Xo_Tip, Y1 - LineH, If(MBar_ID = 0, Xo, X2) - 0.5 * LineH, Y1 - LineH, LA_KHAC)
        ' "%%c" is the AutoCAD control code for the diameter sign, so the text reads as quantity,
        ' diameter sign, bar size, set 0.4 text heights right of the shelf start and 0.32 above
        ' it.
        Add_Text_L_SMText(Xo_Tip + 0.4 * SYS_D_TextH_SM, Y1 - LineH + 0.32 * SYS_D_TextH_SM, MBar.C_Quantity & "%%c" & MBar.B_Fi)
        ' The bar label goes one text height left of the shelf start, on the shelf line.
        Add_SoThep(Xo_Tip - SYS_D_TextH_SM, Y1 - LineH,
                   MBar.A_Label)
    End Sub

#End Region
End Module
