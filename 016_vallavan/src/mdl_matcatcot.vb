' Draws the cross-section of one column at one story, together with its leader notes for the
' closed and additional stirrups. Draw_Column_Type2_Section_Ex1 takes the section centre and draws
' the outline, the closed stirrup and the extra stirrups. It then passes the lower-left corner to
' the note routine. That routine derives the bar spacing from the section size, bar counts, cover
' and SYS_Bar_Ao2c. It then stacks one leader per stirrup group upward in fixed steps, with each
' group's label number on the far left.
Imports System.Runtime.InteropServices
Imports sxcad.math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.mdl5

Module mdl_matcatcot
    ''' <summary>
    ''' Xo and Yo are the section centre. Every routine except the two note routines gets the
    ''' centre; those two get the lower-left corner (Xo - Cx/2, Yo - Cy/2).
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ex1(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim D_Data_Column_down As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim C_Column_Section As COLUMN_SECTION_INFO = D_Data_Column_down.B_Section
        Dim D_Column_Bar As COLUMN_BAR_INFO = D_Data_Column_down.C_Bar
        Dim db As Double = bv_thep()
        Dim dc As Double = SYS_Bar_Ao2c
        '---ve bien cot
        Call Add_Rectangule(Xo - C_Column_Section.A_Cx / 2, Yo - C_Column_Section.B_Cy / 2, C_Column_Section.A_Cx, C_Column_Section.B_Cy, LA_BT)
        '=====ve cac ghi chu ten cot-kich thuoc va ve goc toa do
        Call Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        Call Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)
        '========Ve dai kin hinh rectangle
        Call Draw_Stirrup_Rectangule((Xo - C_Column_Section.A_Cx / 2) + db + dc, (Yo - C_Column_Section.B_Cy / 2) + db + dc, C_Column_Section.A_Cx - 2 * db - 2 * dc, C_Column_Section.B_Cy - 2 * db - 2 * dc)
        Call Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        '========Ve dai kin tang cuong type 2
        Call Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        '-----------
        Call Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        '---------------
        '=======ve cac danh thep
        Call Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(Col_ID, Story_ID, Xo - C_Column_Section.A_Cx / 2, Yo - C_Column_Section.B_Cy / 2)
        '-----------------------------
        Call Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - C_Column_Section.A_Cx / 2, Yo - C_Column_Section.B_Cy / 2)
    End Sub
    ''' <summary>
    ''' Xo and Yo are the section's lower-left corner. dd and de are the spacings between adjacent
    ''' bar positions along x and y. They need nCx and nCy of at least 2 to be finite.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim dd As Double
        Dim de As Double
        Dim title1stick As Double = Xo + bv_thep()
        Dim nCx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nCy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        '-----
        dd = ((Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - (2 * bv_thep()) - (2 * SYS_Bar_Ao2c)) / (nCx - 1))
        de = ((Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - (2 * bv_thep()) - (2 * SYS_Bar_Ao2c)) / (nCy - 1))
        Dim sl As Double
        Dim DYTPS1 As Double = 0
        ' DYTPS1 is the smallest multiple of de that is strictly greater than 125, and it is the
        ' vertical step between stacked leaders. With de = 106.67, Int(1.17) + 1 = 2, so the step
        ' is 213.33. With de = 125 the result is 250.
        sl = Int(125 / de) + 1
        DYTPS1 = sl * de
        '--
        Dim DY2 As Double = 0
        Dim Stick1stx, Stick1sty, Stick2stx, Stick2sty, Stick3stx, Stick3sty As Double
        ' Leaders start 400 left of the cover line, and the label number sits one small text
        ' height further left.
        Stick1stx = title1stick + (-400)
        Stick2stx = Stick1stx + (-SYS_D_TextH_SMc)
        ' Anchor for the closed stirrup leader: 2.5 spacings right of the first bar column,
        ' halfway between the first two bar rows.
        Stick3stx = Xo + bv_thep() + SYS_Bar_Ao2c + 2.5 * dd
        Stick3sty = Yo + bv_thep() + SYS_Bar_Ao2c + de / 2
        ' The closed stirrup always gets label "3" and a fixed spacing of 100 in its note. %%c is
        ' the AutoCAD diameter symbol code.
        Add_SoThepc(Stick2stx, Stick3sty, "3")
        Add_Linec(Stick1stx, Stick3sty, title1stick, Stick3sty, LA_KHAC)  '7-nhanh phu
        Add_Stickc(title1stick, Stick3sty)
        '---text no bar
        Dim ff As Integer, fff As String
        ff = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        fff = "%%c" & ff & SYS_Symbol_A & "100"
        Add_Text_L_SMTextc_with_Layer(Stick1stx + 15, Stick3sty + 20, fff, LA_TEXT)
        '    '-----
        Dim x As Integer
        Dim f, ff_sub, aa_sub As Integer
        Dim stty As Double
        Dim staru As List(Of Double) = New List(Of Double)
        Dim cs As Integer = 0
        Dim thd_sub As Double
        '---------
        '-----xay ngang
        ff_sub = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
        aa_sub = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
        stty = Yo + 100
        ' Type 2 X stirrups sit 15 to the right of their bar column: cover + 15 + (bar id - 1)*dd
        ' + 15. Only the first nonzero label is kept.
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim CTI As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CTI.B_Type = 2 Then '----tang cuong
                thd_sub = Xo + bv_thep() + SYS_Bar_Ao2c + (CTI.C_Bar_ID_1 - 1) * dd + SYS_Bar_Ao2c
                staru.Add(thd_sub)
                If cs = 0 Then
                    cs = CTI.A_Label
                End If
            End If
        Next
        ' One horizontal leader at Yo + 100 runs to the rightmost position, with a tick at each
        ' stirrup.
        If staru.Count > 0 Then
            Add_SoThepc(Stick2stx, stty, cs)
            Add_Linec(Stick1stx, stty, staru.Max, stty, LA_KHAC)  '7-nhanh phu
            For Each a In staru
                Add_Stickc(a, stty)
            Next
            fff = "%%c" & ff_sub & SYS_Symbol_A & aa_sub
            Add_Text_L_SMTextc_with_Layer(Stick1stx + 15, stty + 20, fff, LA_TEXT)
        End If
        '---------
        '-----xay doc
        Dim sttu1, stty1 As Double
        Dim staru1 As List(Of Double) = New List(Of Double)
        Dim cs1 As Integer = 0
        Dim thd_sub_y As Double
        sttu1 = Xo + 100
        stty1 = Yo - 100
        ' Y positions count down from the top bar row: bar id 1 is the top row, and each id lowers
        ' the position by de, then 15 more. Example: nCy = 4, id 2 gives top row - de - 15.
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim CTI1 As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CTI1.B_Type = 2 Then '----tang cuong
                thd_sub_y = Yo + bv_thep() + SYS_Bar_Ao2c + ((nCy - 1) * de) - (CTI1.C_Bar_ID_1 - 1) * de - SYS_Bar_Ao2c
                staru1.Add(thd_sub_y)
                If cs1 = 0 Then
                    cs1 = CTI1.A_Label
                End If
            End If
        Next
        ' This leader runs left to right at Yo - 100 as far as Xo + 100, then up to the highest
        ' stirrup position.
        If staru1.Count > 0 Then
            Add_SoThepc(Stick2stx, stty1, cs1)
            Add_Linec(Stick1stx, stty1, sttu1, stty1, LA_KHAC)  '7-nhanh phu
            Add_Linec(sttu1, stty1, sttu1, staru1.Max, LA_KHAC)
            For Each a In staru1
                Add_Stickc(sttu1, a)
            Next
            fff = "%%c" & ff_sub & SYS_Symbol_A & aa_sub
            Add_Text_L_SMTextc_with_Layer(Stick1stx + 15, stty1 + 20, fff, LA_TEXT)
        End If
        '------
        '-----
        Dim x2 As Integer
        Dim staru22 As ArrayList = New ArrayList
        ' Type 1 Y stirrups use D_Bar_ID_2 and are ticked on the closed stirrup's vertical line.
        ' x2 keeps the label of the last match.
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim CTI2 As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CTI2.B_Type = 1 Then '----tren
                thd_sub_y = Yo + bv_thep() + SYS_Bar_Ao2c + ((nCy - 1) * de) - (CTI2.D_Bar_ID_2 - 1) * de - SYS_Bar_Ao2c
                staru22.Add(thd_sub_y)
                Add_Stickc(Stick3stx, thd_sub_y)
                x2 = CTI2.A_Label
            End If
        Next
        If staru22.Count > 0 Then
            ' Raised one step above the closed stirrup label. The comparisons read Double values
            ' back out of an ArrayList as Object, which relies on late binding.
            Stick3sty = Stick3sty + DYTPS1
            Add_SoThepc(Stick2stx, Stick3sty, x2)
            Add_Linec(Stick1stx, Stick3sty, Stick3stx, Stick3sty, LA_KHAC)  '7-nhanh phu
            ' Vertical connector: a single entry is joined directly. If the label lies above the
            ' first entry, the line runs to the last one; if it lies below the last entry, the
            ' line runs to the first. Otherwise the line spans first to last, in loop order.
            If staru22.Count = 1 Then
                Add_Linec(Stick3stx, Stick3sty, Stick3stx, staru22(0), LA_KHAC)
            Else
                If Stick3sty > staru22(0) Then
                    Add_Linec(Stick3stx, Stick3sty, Stick3stx, staru22(staru22.Count - 1), LA_KHAC)
                Else
                    If Stick3sty < staru22(staru22.Count - 1) Then
                        Add_Linec(Stick3stx, Stick3sty, Stick3stx, staru22(0), LA_KHAC)
                    Else
                        Add_Linec(Stick3stx, staru22(0), Stick3stx, staru22(staru22.Count - 1), LA_KHAC)
                    End If
                End If
            End If
            ff = ff_sub
            fff = "%%c" & ff & SYS_Symbol_A & aa_sub
            Add_Text_L_SMTextc_with_Layer(Stick1stx + 15, Stick3sty + 20, fff, LA_TEXT)
        End If
        '---------------------
        '------- duoi
        Dim x3 As Integer
        Dim staru222 As ArrayList = New ArrayList
        ' Type 1 X stirrups sit 15 left of their bar column. Ticks are placed one step above the
        ' current Stick3sty, which already includes the Y block's raise when that block drew
        ' anything. x3 keeps the last label.
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim CTI22 As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CTI22.B_Type = 1 Then
                Dim thd_sub_222 As Double
                thd_sub_222 = Xo + bv_thep() + SYS_Bar_Ao2c + (CTI22.C_Bar_ID_1 - 1) * dd - SYS_Bar_Ao2c
                staru222.Add(thd_sub_222)
                Add_Stickc(thd_sub_222, Stick3sty + DYTPS1)
                x3 = CTI22.A_Label
            End If
        Next
        If staru222.Count > 0 Then
            ' Each drawn block raises Stick3sty by one step, so this leader lands exactly on the
            ' ticks placed above. It ends at the last added position, not the rightmost.
            Stick3sty = Stick3sty + DYTPS1
            Add_SoThepc(Stick2stx, Stick3sty, x3)
            Add_Linec(Stick1stx, Stick3sty, staru222.Item(staru222.Count - 1), Stick3sty, LA_KHAC)  '7-nhanh phu
            ff = ff_sub
            fff = "%%c" & ff & SYS_Symbol_A & aa_sub
            Add_Text_L_SMTextc_with_Layer(Stick1stx + 15, Stick3sty + 20, fff, LA_TEXT)
        End If
    End Sub
End Module
