Imports System.Math

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Imports sxCAD.molUTIL

Partial Module molDraw

    Public Sub Draw_SB_Main_Top_Bar(Xo As Decimal, Yo As Decimal)
        '_____Thong tin Tiet dien
        Dim CSect_W As Decimal = Beam_Section_Total_Info.C_Section.A_B * SYS_Draw_Scale_factor
        Dim CSect_H As Decimal = Beam_Section_Total_Info.C_Section.B_H * SYS_Draw_Scale_factor

        '_____Thong tin Thep chu
        Dim BarMain As Bar_Main_Info = Beam_Section_Total_Info.E_Bar_Main_Top
        Dim BarCap_ID As Integer = Beam_Section_Total_Info.Q_BarCapacity_ID
        Dim BarCap As Bar_Capacity_Info = Bar_Capacity(BarCap_ID)

        ' The centre of the outer bars is inset from each side face by SYS_Bar_Ao1 + SYS_Bar_Ao2.
        ' Only the section width is scaled, not these offsets.
        Dim B1 As Decimal = Xo - CSect_W / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Dim B2 As Decimal = Xo + CSect_W / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2

        ' Yo is the top face. The bar row lies the same cover distance below it as the side inset.
        Dim yTB As Decimal = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2

        ' This stays 0 when BarCap_ID is 0. That is harmless only because the Select below has no
        ' Case 0.
        Dim space_BarM As Decimal
        ' Ldim is the rise of every leader, so yTB + Ldim equals Yo + 1.2 * SYS_D_TextH_SM. The
        ' dimension line therefore always sits 1.2 text heights above the top face, whatever the
        ' cover.
        Dim Ldim As Decimal = SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM

        ' ID 0 means no top bars. Only a marker and a leader are drawn, at the section centre Xo.
        If BarCap_ID = 0 Then
            '_____Khong co thep
            Add_SNode(Xo, yTB)
            ' All leaders slope up and to the left by the same offsets so that they meet the
            ' shared dimension line.
            Add_Line(Xo, yTB, Xo - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
        Else
            '_____ Phu luoi thep
            Add_SNode(B1, yTB)
            Add_SNode(B2, yTB)

            '_____Ve Leader thong tin bo tri thep
            Add_Line(B1, yTB, B1 - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
            Add_Line(B2, yTB, B2 - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")

            ' Bars sit on an equally spaced grid of A_Capacity slots from B1 (slot 0) to B2 (slot
            ' A_Capacity - 1). For example, B2 - B1 = 300 with A_Capacity = 4 gives a spacing of
            ' 100 and slots at B1, B1+100, B1+200 and B2. An A_Capacity of 1 divides by zero and
            ' throws.
            space_BarM = (B2 - B1) / (BarCap.A_Capacity - 1)
        End If

        '_____Bo tri thep
        Select Case BarCap_ID
            ' The end bars at B1 and B2 are already drawn, so each case places only interior
            ' slots. A quantity not listed for its layout type gets the two end bars alone.
            Case 1
                ' This fills every interior slot in turn, so C_Quantity must equal A_Capacity to
                ' reach B2 evenly. A quantity of 2 runs the loop zero times.
                For N As Integer = 1 To BarMain.C_Quantity - 2
                    Add_SNode(B1 + N * space_BarM, yTB)
                    Add_Line(B1 + N * space_BarM, yTB, B1 + N * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                Next

            Case 2, 3
                If BarMain.C_Quantity = 4 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
            ' Which slots are filled depends on C_Quantity. Three bars use slot 2, four use slots
            ' 1 and 3, and five use slots 1 to 3.
            Case 4, 5
                If BarMain.C_Quantity = 3 Then
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
                If BarMain.C_Quantity = 4 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
                If BarMain.C_Quantity = 5 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If

            Case 6
                If BarMain.C_Quantity = 4 Then
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
                If BarMain.C_Quantity = 6 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 4 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 4 * space_BarM, yTB, B1 + 4 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If

            Case 7
                If BarMain.C_Quantity = 4 Then
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 4 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 4 * space_BarM, yTB, B1 + 4 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
                If BarMain.C_Quantity = 7 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 4 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 4 * space_BarM, yTB, B1 + 4 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 5 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 5 * space_BarM, yTB, B1 + 5 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If

            Case 8
                If BarMain.C_Quantity = 4 Then
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 5 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 5 * space_BarM, yTB, B1 + 5 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If
                If BarMain.C_Quantity = 9 Then
                    Add_SNode(B1 + space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + space_BarM, yTB, B1 + space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 2 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 2 * space_BarM, yTB, B1 + 2 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 3 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 3 * space_BarM, yTB, B1 + 3 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 4 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 4 * space_BarM, yTB, B1 + 4 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 5 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 5 * space_BarM, yTB, B1 + 5 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 6 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 6 * space_BarM, yTB, B1 + 6 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                    Add_SNode(B1 + 7 * space_BarM, yTB)
                    '_____Ve Leader thong tin bo tri thep
                    Add_Line(B1 + 7 * space_BarM, yTB, B1 + 7 * space_BarM - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")
                End If

        End Select

        '_____Ve duong bo tri thep
        Dim L_DimBar As Decimal = Xo - CSect_W / 2 - 7 * SYS_D_TextH_SM

        ' Every leader ends 0.5 * Ldim left of its bar, so this line stops exactly at the end of
        ' the rightmost leader at B2. It starts 7 text heights left of the section face, which
        ' leaves room for the count and diameter text and for the bar mark placed one text height
        ' further left. In that text, "%%c" is the AutoCAD control code for the diameter symbol.
        Add_Line(L_DimBar, yTB + Ldim, B2 - 0.5 * Ldim, yTB + Ldim, "LA.KHAC")


        '_____Ghi chu thong tin thep
        Add_Text_L_SMText(L_DimBar + 0.4 * SYS_D_TextH_SM, yTB + Ldim + 0.32 * SYS_D_TextH_SM, BarMain.C_Quantity & "%%c" & BarMain.B_Fi)

        '_____Ky ma tai vi tri dau
        Add_SoThep((L_DimBar - SYS_D_TextH_SM), (yTB + Ldim), BarMain.A_Label)
    End Sub

End Module
