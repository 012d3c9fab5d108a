' Draws the annotation for a beam cross-section into the AutoCAD drawing. It covers the stirrups
' and the top bars. Both routines work in scaled drawing units from a section origin: Xo is the
' horizontal centre of the section and Yo is its top face. Draw_Section_Stirrup places the outer
' stirrup, an optional inner stirrup centred on Xo and sized from tBarCapa_ID, and one or two
' leaders carrying diameter/spacing text and bar marks. Draw_Section_Bar_I_Top places the top bar
' nodes for the same tBarCapa_ID, plus a leader with the bar count and diameter. Both insets use
' SYS_Bar_Ao1 + SYS_Bar_Ao2, and both leaders start at the same Xd, so the labels line up in one
' column left of the section.
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Partial Module molDraw
#Region "DRAWING SECTIONS"


    Public Sub Draw_Section_Stirrup(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tSection_Stirrup As Stirrup_Serial_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim tStirrup_Main As Section_Stirup_Info = tSection_Stirrup.B_Main_Stirrup
        Dim tStirrup_Add As Section_Stirup_Info = tSection_Stirrup.C_Add_Stirrup
        ' Section width and height are converted to drawing units here, and every later offset is
        ' added to these scaled values.
        Dim b As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim h As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' Xd is where each leader starts, 7 small text heights left of the section's left face;
        ' Draw_Section_Bar_I_Top computes the same Xd.
        Dim Xd As Decimal = Xo - b / 2 - 7 * SYS_D_TextH_SM
        Dim Xr As Decimal
        Dim Xl As Decimal
        Dim Yt As Decimal
        Dim Yb As Decimal
        Dim Yd As Decimal
        Dim Xa As Decimal
        Dim Xb As Decimal
        Dim Xc As Decimal
        Dim Xe As Decimal
        Dim tStirrup_Main_Text As String
        Dim isTM_ADD As Boolean = False

        ' Xr is the inner left edge and Xl the inner right edge, each face inset by both cover
        ' offsets; Xa is the inner width and Xb the inner height despite its X prefix. E.g. b =
        ' 300 with Ao1 + Ao2 = 30 gives Xr = Xo - 120, Xl = Xo + 120, Xa = 240.
        Xr = Xo - b / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Xl = Xo + b / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Yt = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Yb = Yo - h + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Xa = Xl - Xr
        Xb = Yt - Yb

        'tinh yo cua line STIRRUP ADD
        Dim nBar_Bot_IS As Integer = Return_Bar_Mid_Typical_Num(h / SYS_Draw_Scale_factor)
        ' Each_Side is floor(n/2) and Mid is n - 2*Each_Side, so Mid is 1 for odd n and 0 for even
        ' n; n = 3 gives 1 and 1. nBarDia_Bot_P1 divides h into n + 1 gaps before Round_10_Lower.
        Dim nBar_Bot_Group_Each_Side As Integer = Int(nBar_Bot_IS / 2)
        Dim nBar_Bot_Group_Mid As Integer = nBar_Bot_IS - 2 * nBar_Bot_Group_Each_Side
        Dim nBarDia_Bot_P1 As Decimal = Round_10_Lower(h / (nBar_Bot_IS + 1))
        Dim Ya As Decimal


        'DRAWING STIRRUP 1
        If nBar_Bot_IS = 0 Then
            If tBar.A_Top.C_KBar.C_Quantity > 0 And tBar.B_Bottom.C_KBar.C_Quantity = 0 Then
                Ya = Yo - h / 2 - (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 - 1.4 * SYS_D_TextH_SM
            ElseIf tBar.A_Top.C_KBar.C_Quantity = 0 And tBar.B_Bottom.C_KBar.C_Quantity > 0 Then
                Ya = Yo - h / 2 + (SYS_Bar_Ao1 + SYS_Bar_Ao2) / 2 + 1.4 * SYS_D_TextH_SM
            Else
                Ya = (Yt + Yb) / 2
            End If
        Else
            ' An odd count of 1 puts the leader 2.8 text heights below mid-height and other odd
            ' counts 3.2 above. Even counts step half a gap down, then 3.2 up. Types 2 and 3 then
            ' add 2 more text heights.
            If nBar_Bot_Group_Mid = 1 Then
                If nBar_Bot_IS = 1 Then
                    Ya = Yo - h / 2 - 2.8 * SYS_D_TextH_SM
                Else
                    Ya = Yo - h / 2 + 3.2 * SYS_D_TextH_SM
                End If
            Else
                Ya = Yo - h / 2 - 0.5 * nBarDia_Bot_P1 + 3.2 * SYS_D_TextH_SM
            End If
            'THEM UNG YEU CAU VE STIRRUP P3 TRUNG
            If tSection_Stirrup.A_Type_ID = 2 Or tSection_Stirrup.A_Type_ID = 3 Then Ya = Ya + 2 * SYS_D_TextH_SM
        End If


        'ADD STIRUP
        If tBar.A_Top.A_IBar.C_Quantity > 1 Then
            ' With more than one top I-bar, the outer stirrup spans from the inner top-left corner
            ' over Xa by Xb. A single top bar gets Add_Stirrup_Sub_C at Xo instead.
            Add_Stirrup_Main(Xr, Yt, Xa, Xb, True)
        Else
            Add_Stirrup_Sub_C(Xo, Yt, Xb, True)
        End If
        ' Xc is the inner stirrup's left x and Xe its width. Every case centres the span on Xo,
        ' since Xc - Xr + Xe/2 = Xa/2; case 8 gives 3/8 + 1/8 = 1/2. Case 5 sets only Xc (= Xo)
        ' and leaves Xe at 0, and values outside 3 to 9 leave both at 0.
        Select Case tBarCapa_ID
            Case 3
                Xc = Xr + Xa / 3
                Xe = Xa / 3
            Case 4
                Xc = Xr + Xa / 4
                Xe = Xa / 2
            Case 5
                Xc = Xr + Xa / 2
            Case 6
                Xc = Xr + 2 * Xa / 5
                Xe = Xa / 5
            Case 7
                Xc = Xr + 2 * Xa / 6
                Xe = 2 * Xa / 6
            Case 8
                Xc = Xr + 3 * Xa / 8
                Xe = 2 * Xa / 8
            Case 9
                Xc = Xr + 3 * Xa / 9
                Xe = 3 * Xa / 9
        End Select
        ' Type 1 always draws an inner Add_Stirrup_Main, and type 2 only for a nonzero
        ' tBarCapa_ID. Type 3 uses Add_Stirrup_Sub_U. Type 4 draws one C at Xo for case 5,
        ' otherwise a pair at Xc and Xc + Xe with opposite flags. Other types draw no inner
        ' stirrup.
        Select Case tSection_Stirrup.A_Type_ID
            Case 1, 2
                If tSection_Stirrup.A_Type_ID = 1 Or tBarCapa_ID <> 0 Then Add_Stirrup_Main(Xc, Yt, Xe, Xb, False)
            Case 3
                If tBarCapa_ID <> 0 Then Add_Stirrup_Sub_U(Xc, Yt, Xe, Xb)
            Case 4
                If tBarCapa_ID = 5 Then
                    Add_Stirrup_Sub_C(Xc, Yt, Xb, True)
                ElseIf tBarCapa_ID <> 0 Then
                    Add_Stirrup_Sub_C(Xc, Yt, Xb, True)
                    Add_Stirrup_Sub_C(Xc + Xe, Yt, Xb, False)
                End If
        End Select
        'TEXT
        If tSection_Stirrup.A_Type_ID = 1 Then
            ' "%%c" is the AutoCAD control code for the diameter symbol, and type 1 adds a leading
            ' "2". The first C_A1 value is rounded in; a second one is appended in parentheses and
            ' sets isTM_ADD, which switches the text to width factor 0.55 so the longer string
            ' stays narrow.
            tStirrup_Main_Text = "2%%c" & tStirrup_Main.B_Fi & SYS_MISC_ASymbol & Round(tStirrup_Main.C_A1(0))
            If tStirrup_Main.C_A1.Count > 1 Then
                tStirrup_Main_Text = tStirrup_Main_Text & " (" & Round(tStirrup_Main.C_A1(1)) & ")"
                isTM_ADD = True
            End If
            ' The type 1 leader reaches the inner stirrup's left leg, with ticks on both the outer
            ' (Xr) and inner (Xc) left legs, each shifted left by Ao2. The bar mark sits one text
            ' height left of Xd.
            Add_Line(Xd, Ya, Xc - SYS_Bar_Ao2, Ya, "LA.KHAC")
            Add_Stick(Xr - SYS_Bar_Ao2, Ya)
            Add_Stick(Xc - SYS_Bar_Ao2, Ya)
            Add_SoThep(Xd - SYS_D_TextH_SM, Ya, tStirrup_Main.A_Label)
            If Not isTM_ADD Then
                Add_Text_L_SMText(Xd + 0.4 * SYS_D_TextH_SM, Ya + 0.32 * SYS_D_TextH_SM, tStirrup_Main_Text)
            Else
                Add_Text_L_SMText_With_WF(Xd + 0.4 * SYS_D_TextH_SM, Ya + 0.32 * SYS_D_TextH_SM, tStirrup_Main_Text, 0.55D)
            End If

        Else
            tStirrup_Main_Text = "%%c" & tStirrup_Main.B_Fi & SYS_MISC_ASymbol & Round(tStirrup_Main.C_A1(0))
            If tStirrup_Main.C_A1.Count > 1 Then
                tStirrup_Main_Text = tStirrup_Main_Text & " (" & Round(tStirrup_Main.C_A1(1)) & ")"
                isTM_ADD = True
            End If
            ' With tBarCapa_ID 0 the leader stops at Xo instead of at the outer left leg.
            If tBarCapa_ID <> 0 Then
                Add_Line(Xd, Ya, Xr - SYS_Bar_Ao2, Ya, "LA.KHAC")
                Add_Stick(Xr - SYS_Bar_Ao2, Ya)
            Else
                Add_Line(Xd, Ya, Xo - SYS_Bar_Ao2, Ya, "LA.KHAC")
                Add_Stick(Xo - SYS_Bar_Ao2, Ya)
            End If
            Add_SoThep(Xd - SYS_D_TextH_SM, Ya, tStirrup_Main.A_Label)
            If Not isTM_ADD Then
                Add_Text_L_SMText(Xd + 0.4 * SYS_D_TextH_SM, Ya + 0.32 * SYS_D_TextH_SM, tStirrup_Main_Text)
            Else
                Add_Text_L_SMText_With_WF(Xd + 0.4 * SYS_D_TextH_SM, Ya + 0.32 * SYS_D_TextH_SM, tStirrup_Main_Text, 0.55D)
            End If
            've can xien  truong hop tBarCapa_ID = 0 k ve can xien
            If tSection_Stirrup.A_Type_ID <> 5 And tBarCapa_ID <> 0 Then
                tStirrup_Main_Text = "%%c" & SYS_STIRRUP_SUB_Fi & SYS_MISC_ASymbol & SYS_STIRRUP_SUB_A
                Select Case tSection_Stirrup.A_Type_ID
                    Case 2, 3
                        Add_Line(Xd, Ya - 2 * SYS_D_TextH_SM, Xc - SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM, "LA.KHAC")
                        Add_Stick(Xc - SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM)
                    Case 4 '2 CAU, XIEN 2 CAU
                        'STIRRUP SUB BO 1 CAU
                        If tBarCapa_ID = 5 Then
                            Add_Line(Xd, Ya - 2 * SYS_D_TextH_SM, Xc - SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM, "LA.KHAC")
                            Add_Stick(Xc - SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM)
                        Else
                            ' For the paired C hooks the text gets a "2" prefix, and the leader
                            ' runs on to the right hook at Xc + Xe + Ao2, with ticks on both
                            ' hooks.
                            tStirrup_Main_Text = "2" & tStirrup_Main_Text
                            Add_Line(Xd, Ya - 2 * SYS_D_TextH_SM, Xc + Xe + SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM, "LA.KHAC")
                            Add_Stick(Xc - SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM)
                            Add_Stick(Xc + Xe + SYS_Bar_Ao2, Ya - 2 * SYS_D_TextH_SM)
                        End If
                End Select
                Add_Text_L_SMText(Xd + 0.4 * SYS_D_TextH_SM, Ya - 2 * SYS_D_TextH_SM + 0.32 * SYS_D_TextH_SM, tStirrup_Main_Text)
                Add_SoThep(Xd - SYS_D_TextH_SM, Ya - 2 * SYS_D_TextH_SM, tStirrup_Add.A_Label)
            End If


        End If

    End Sub

#End Region

#Region "VE MAT BANG THEP"

    ''' <summary>
    ''' Draws the top-layer bar nodes of the section and a leader giving bar count, diameter and
    ''' marks, using the same insets and Xd as Draw_Section_Stirrup.
    ''' </summary>
    Public Sub Draw_Section_Bar_I_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        Dim b As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim h As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        Dim t_Bar As Bar_Info = tBar.A_Top.A_IBar
        Dim Xr As Decimal
        Dim Xl As Decimal
        Dim Yt As Decimal
        Dim Yb As Decimal

        'XAC DINH TOADO
        Xr = Xo - b / 2 + SYS_Bar_Ao1 + SYS_Bar_Ao2
        Xl = Xo + b / 2 - SYS_Bar_Ao1 - SYS_Bar_Ao2
        Yt = Yo - SYS_Bar_Ao1 - SYS_Bar_Ao2
        ' Here Yb is an offset, not a bottom coordinate. Yt + Yb works out to Yo + 1.2 small text
        ' heights, so the leader sits just above the top face.
        Yb = (SYS_Bar_Ao1 + SYS_Bar_Ao2 + 1.2 * SYS_D_TextH_SM)
        ' Two or more bars get nodes 1 and 2 of a division of 2 at the ends; a single bar gets one
        ' node at Xo through Add_SNode_with_Line.
        If t_Bar.C_Quantity > 1 Then
            Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 1, 2)
            Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 2)
        Else
            Add_SNode_with_Line(Xo, Yt, Yb)
        End If

        ' Intermediate nodes are added only when the bar quantity matches a count listed under
        ' that tBarCapa_ID; any other quantity keeps just the end nodes. E.g. case 5 with 3 bars
        ' adds node 3 of 5, and case 9 with 4 bars adds nodes 4 and 7 of 10.
        Select Case tBarCapa_ID
            Case 1
                If t_Bar.C_Quantity = 3 Then
                    Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 3)
                End If
            Case 2, 3
                If t_Bar.C_Quantity = 4 Then
                    Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 4)
                    Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 4)
                End If
            Case 4
                Select Case t_Bar.C_Quantity
                    Case 5
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 5)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 5)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 5)
                End Select
            Case 5
                Select Case t_Bar.C_Quantity
                    Case 3
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 5)
                    Case 5
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 5)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 5)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 5)
                End Select
            Case 6
                Select Case t_Bar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 6)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 6)
                    Case 6
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 6)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 6)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 6)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 5, 6)
                End Select
            Case 7
                Select Case t_Bar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 7)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 5, 7)
                    Case 7
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 7)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 7)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 7)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 5, 7)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 6, 7)
                End Select
            Case 8
                Select Case t_Bar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 6, 9)
                    Case 9
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 5, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 6, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 7, 9)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 8, 9)
                End Select
            Case 9
                Select Case t_Bar.C_Quantity
                    Case 4
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 7, 10)
                    Case 10
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 2, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 3, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 4, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 5, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 6, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 7, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 8, 10)
                        Add_SNode_by_ID_with_Line(Xr, Xl, Yt, Yb, 9, 10)
                End Select
        End Select

        Dim Xd As Decimal = Xo - b / 2 - 7 * SYS_D_TextH_SM
        ' The leader ends half of Yb short of the last bar position, Xl for several bars or Xo for
        ' one.
        If t_Bar.C_Quantity > 1 Then
            Add_Line(Xd, Yb + Yt, Xl - 0.5 * Yb, Yb + Yt, "LA.KHAC")
        Else
            Add_Line(Xd, Yb + Yt, Xo - 0.5 * Yb, Yb + Yt, "LA.KHAC")
        End If
        ' The count and diameter are joined with the diameter symbol, so 3 bars of Fi 20 read
        ' "3%%c20".
        Add_Text_L_SMText(Xd + 0.4 * SYS_D_TextH_SM, Yb + Yt + 0.32 * SYS_D_TextH_SM, CStr(t_Bar.C_Quantity) & "%%c" & CStr(t_Bar.B_Fi))

        Dim nBar_Top As Integer
        Dim Xw As Decimal
        ' Each mark is placed 2 text heights further left, starting one text height left of Xd. An
        ' empty label list gives a 0 To -1 loop that draws nothing.
        nBar_Top = t_Bar.A_Label.Count - 1
        For i As Integer = 0 To nBar_Top
            Xw = Xd - SYS_D_TextH_SM - (i * 2 * SYS_D_TextH_SM)
            Add_SoThep(Xw, Yb + Yt, t_Bar.A_Label.Item(i))
        Next



    End Sub

#End Region
End Module
