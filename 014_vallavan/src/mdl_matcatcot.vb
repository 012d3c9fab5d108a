''' <summary>
''' Draws the plan section of a type 2 column and annotates its stirrups.
''' Draw_Column_Type2_Section_Ex1 reads the section and bar data for one column and story from
''' Data_Column_Properties_List. It draws the concrete outline and the main stirrup, then calls
''' helper routines for dimensions, bars, stirrup marks and notes.
''' Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1 places the stirrup label rows to the left of the
''' section. It draws label rows first for the main stirrup, then for the Y-direction sub stirrups
''' (stepping up), then for the X-direction sub stirrups (stepping down).
''' </summary>
Module mdl_matcatcot
    ''' <summary>
    ''' Xo, Yo is the section centre; the outline and stirrup are offset by half the dimensions, but
    ''' the two note routines at the end receive the bottom-left corner instead.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ex1(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        With Data_Column_Properties_List(Col_ID, Story_ID)
            With .B_Section
                Dim Ao1 As Double = SYS_Bar_Ao1c
                Dim Ao2 As Double = SYS_Bar_Ao2c
                Call Add_Rectangule(Xo - .A_Cx / 2, Yo - .B_Cy / 2, .A_Cx, .B_Cy, "LA.BT")

                Call Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
                Call Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

                ' The main stirrup is inset by Ao1 + Ao2 on every side, e.g. A_Cx = 400, Ao1 = 25,
                ' Ao2 = 10 gives a 330 wide stirrup starting 35 from the edge.
                Call Draw_Stirrup_Rectangule(Xo - .A_Cx / 2 + Ao1 + Ao2, Yo - .B_Cy / 2 + Ao1 + Ao2, .A_Cx - 2 * Ao1 - 2 * Ao2, .B_Cy - 2 * Ao1 - 2 * Ao2)
                Call Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
                Call Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
                Call Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
                Call Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(Col_ID, Story_ID, Xo - .A_Cx / 2, Yo - .B_Cy / 2)
                Call Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - .A_Cx / 2, Yo - .B_Cy / 2)
            End With
        End With
    End Sub
    ''' <summary>
    ''' Xo, Yo is the bottom-left corner of the section. Bar positions are rebuilt here from the
    ''' cover values and bar counts, so they must match the bar-drawing routines.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        With Data_Column_Properties_List(Col_ID, GStory_ID)
            Dim Xc As Double = Xo + SYS_Bar_Ao1c
            Dim Yc As Double = Yo + SYS_Bar_Ao1c

            Dim nCx As Integer = .C_Bar.E_nCx
            Dim nCy As Integer = .C_Bar.F_nCy

            ' Spacing between adjacent bar centres along one side, e.g. (400 - 50 - 20) / (4 - 1)
            ' = 110 for nCx = 4.
            Dim pCx As Double = (.B_Section.A_Cx - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCx - 1)
            Dim pCy As Double = (.B_Section.B_Cy - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCy - 1)

            ' Label rows are spaced a whole number of bar spacings apart, at the smallest multiple
            ' strictly above 125: pCy = 110 gives Int(1.14) + 1 = 2 and pYy1 = 220, and pCy = 125
            ' gives 250.
            Dim pCy1 As Double = Int(125 / pCy) + 1
            Dim pYy1 As Double = pCy1 * pCy

            Dim Wx, Wy As Double
            Wx = 0
            Wy = 0

            Dim Y1 As Double
            Dim X1 As Double
            Dim X2 As Double

            ' The first label row sits half a spacing above the bottom bar row; leader lines start
            ' 400 left of the cover line and the label number goes 62.5 further left.
            Y1 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + pCy / 2
            X1 = Xc - 400
            X2 = X1 - 62.5
            ' Vertical leaders for sub stirrups run at 2.5 spacings from the first bar column
            ' (type 1) or 3.5 spacings (type 2), so they pass between bar columns.
            Dim X_Stick As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 2.5 * pCx


            Call Add_SoThepc(X2, Y1, "3")
            Call Add_Linec(X1, Y1, Xc, Y1, "LA.KHAC")
            Call Add_Stickc(Xc, Y1)
            Dim A_Fi_Main As Integer = .D_Stirrup.A_Fi_Main
            ' The main stirrup text always uses a fixed 100 after the diameter and SYS_Symbol_A,
            ' unlike the sub stirrup texts, which take F_Sub_A.
            Dim A_Fi_Main_Txt As String = "%%c" & A_Fi_Main & SYS_Symbol_A & "100"
            Call Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, A_Fi_Main_Txt, "LA.TEXT")
            '-------------------------------------------------------------    
            'VẼ ĐAI ->LẤY ĐAI PHỤ
            '-------------------------------------------------------------    
            Dim St_Label As Integer
            Dim Ls_St As ArrayList


            ' Only the first Y-direction stirrup of type 2 gets a label row; Exit For ignores any
            ' later ones.
            For j As Integer = 1 To .D_Stirrup.H_Sub_Ny
                Dim STIRRUP_INFOc As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, j)
                With STIRRUP_INFOc
                    If .B_Type = 2 Then
                        Y1 = Y1 + pYy1
                        ' Bar IDs count rows from the top: ID 1 is the top row at (nCy - 1) * pCy
                        ' above the first bar. With nCy = 4, pCy = 110 and ID 2, the tick is 220
                        ' above it, less Ao2.
                        Dim Y1_Stick As Double = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * pCy - (.C_Bar_ID_1 - 1) * pCy - SYS_Bar_Ao2c

                        Call Add_SoThepc(X2, Y1, .A_Label)
                        Call Add_Linec(X1, Y1, X_Stick + pCx, Y1, "LA.KHAC")
                        Call Add_Linec(X_Stick + pCx, Y1, X_Stick + pCx, Y1_Stick, "LA.KHAC")
                        Call Add_Stickc(X_Stick + pCx, Y1_Stick)

                        Dim BIA_A_Fi_Sub As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                        Dim BIA_A_Fi_Sub_txt As String = "%%c" & BIA_A_Fi_Sub & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                        Call Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, BIA_A_Fi_Sub_txt, "LA.TEXT")
                        Exit For
                    End If
                End With
            Next
            Ls_St = New ArrayList
            ' Every type 1 Y stirrup gets a tick, and all of them share one label row. St_Label
            ' keeps the label of the last one found.
            For j As Integer = 1 To .D_Stirrup.H_Sub_Ny
                Dim STIRRUP_INFOc As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, j)
                With STIRRUP_INFOc
                    If .B_Type = 1 Then
                        Dim Y1_Stick As Double
                        Y1_Stick = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * pCy - (.D_Bar_ID_2 - 1) * pCy - SYS_Bar_Ao2c
                        Ls_St.Add(Y1_Stick)

                        Call Add_Stickc(X_Stick, Y1_Stick)
                        St_Label = .A_Label
                    End If
                End With
            Next
            If Ls_St.Count > 0 Then
                Y1 = Y1 + pYy1
                Call Add_SoThepc(X2, Y1, St_Label)
                Call Add_Linec(X1, Y1, X_Stick, Y1, "LA.KHAC")

                ' The vertical leader covers the label row and the ticks. Ls_St(0) and the last
                ' entry are the ends as collected in loop order, and the leader spans between them
                ' when the row falls inside that range.
                If Ls_St.Count = 1 Then
                    Call Add_Linec(X_Stick, Y1, X_Stick, Ls_St(0), "LA.KHAC")
                Else
                    If Y1 > Ls_St(0) Then
                        Call Add_Linec(X_Stick, Y1, X_Stick, Ls_St(Ls_St.Count - 1), "LA.KHAC")
                    Else
                        If Y1 < Ls_St(Ls_St.Count - 1) Then
                            Call Add_Linec(X_Stick, Y1, X_Stick, Ls_St(0), "LA.KHAC")
                        Else
                            Call Add_Linec(X_Stick, Ls_St(0), X_Stick, Ls_St(Ls_St.Count - 1), "LA.KHAC")

                        End If

                    End If


                End If


                Dim BIA_A_Fi_Sub As Integer = .D_Stirrup.E_Sub_Fi
                Dim BIA_A_Fi_Sub_txt As String = "%%c" & BIA_A_Fi_Sub & SYS_Symbol_A & .D_Stirrup.F_Sub_A
                Call Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, BIA_A_Fi_Sub_txt, "LA.TEXT")
            End If
            '-------------------------------------------------------------    
            'VẼ ĐAI ->LẤY ĐAI NGANG
            '-------------------------------------------------------------    

            Y1 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * pCy - pCy / 2
            For j As Integer = 1 To .D_Stirrup.G_Sub_Nx
                Dim STIRRUP_INFOc As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, j)
                With STIRRUP_INFOc
                    If .B_Type = 2 Then

                        ' A type 2 tick lies Ao2 to the right of its bar column, while a type 1
                        ' tick lies Ao2 to the left of its column.
                        Dim X1_Stick As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (.C_Bar_ID_1 - 1) * pCx + SYS_Bar_Ao2c

                        Call Add_SoThepc(X2, Y1, .A_Label)
                        Call Add_Linec(X1, Y1, X1_Stick, Y1, "LA.KHAC")
                        Call Add_Stickc(X1_Stick, Y1)

                        Dim BIA_A_Fi_Sub As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                        Dim BIA_A_Fi_Sub_txt As String = "%%c" & BIA_A_Fi_Sub & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                        Call Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, BIA_A_Fi_Sub_txt, "LA.TEXT")
                        ' The row steps down only after a type 2 label, so if none exists the type
                        ' 1 label shares the starting row.
                        Y1 = Y1 - pYy1
                        Exit For
                    End If
                End With
            Next
            Dim Ls_StX As New ArrayList
            For j As Integer = 1 To .D_Stirrup.G_Sub_Nx
                Dim STIRRUP_INFOc As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, j)
                With STIRRUP_INFOc
                    If .B_Type = 1 Then
                        Dim X1_Stick As Double
                        X1_Stick = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (.C_Bar_ID_1 - 1) * pCx - SYS_Bar_Ao2c
                        Ls_StX.Add(X1_Stick)
                        Call Add_Stickc(X1_Stick, Y1)
                        St_Label = .A_Label
                    End If
                End With
            Next
            ' All type 1 X ticks lie on the same row Y1, so one horizontal leader runs out to the
            ' last collected tick.
            If Ls_StX.Count > 0 Then
                Call Add_SoThepc(X2, Y1, St_Label)
                Call Add_Linec(X1, Y1, Ls_StX(Ls_StX.Count - 1), Y1, "LA.KHAC")
                Dim BIA_A_Fi_Sub As Integer = .D_Stirrup.E_Sub_Fi
                Dim BIA_A_Fi_Sub_txt As String = "%%c" & BIA_A_Fi_Sub & SYS_Symbol_A & .D_Stirrup.F_Sub_A
                Call Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, BIA_A_Fi_Sub_txt, "LA.TEXT")
            End If
        End With

    End Sub

End Module
