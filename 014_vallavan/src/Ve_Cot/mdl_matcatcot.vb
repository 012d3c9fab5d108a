' Adds stirrup callouts to a column cross-section whose corner is at (Xo, Yo). Each callout runs a
' leader line from a column of labels 400 left of the section into the bars, with a bar number
' mark and a diameter-and-spacing text. Bar positions come from the section size and bar counts of
' the column's story group. Ties come from the X and Y stirrup lists. Callouts for the perimeter
' stirrup, the Y ties and the X ties stack upward from the bottom or downward from the top, one
' callout spacing apart.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Module mdl_matcatcot

    ''' <summary>
    ''' Only the first type 2 tie in each direction is annotated. All type 1 ties in a direction
    ''' share one callout, which shows the last type 1 label found.
    ''' </summary>
    Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        'Ghi chu cot bat dau ve ban chap thep
        Dim CotXo As Double
        CotXo = Xo + 25
        Dim n As Integer
        n = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim m As Integer
        m = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        'Xac dinh khoang ghi chu
        Dim dx, dy As Double   'khoang cach
        ' Bar pitch: Cx 400 with 4 bars gives (400 - 94) / 3 = 102. Bars are counted from Xo + 25
        ' + 22.
        dx = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (n - 1)
        dy = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (m - 1)

        Dim GocX As Double
        Dim GocY As Double
        Dim YKhac As Double

        Dim FiCot As Integer
        Dim GhiChu As String

        ' Callout spacing is the smallest whole number of pitches above 125: dy 102 gives
        ' Int(1.23) + 1 = 2, so duc = 204.
        Dim tyc As Double = Int(125 / dy) + 1
        Dim duc As Double = tyc * dy

        '*********************
        GocY = Yo + 25 + 22 + dy / 2
        ' The number marks sit 62.5 further left than the line start. CC3 lies 2.5 pitches in from
        ' the first bar, between the third and fourth bars.
        GocX = CotXo - 400
        Dim DX11 As Double = GocX - 62.5
        Dim CC3 As Double = Xo + 25 + 22 + 2.5 * dx
        ' The first callout is the perimeter stirrup, labelled "3", with its main diameter and a
        ' fixed spacing of 100.
        Add_SoThepc(DX11, GocY, "3")
        Add_Linec(GocX, GocY, CotXo, GocY, "LA.KHAC")
        Add_Stickc(CotXo, GocY)

        FiCot = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        GhiChu = "%%c" & FiCot & SYS_Symbol_A & 100
        Add_Text_L_SMTextc_with_Layer(GocX + 15, GocY + 20, GhiChu, "LA.TEXT")

        'Lay vi tri cua that kich thuoc lon
        Dim YKichThuocLon As Double
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            With Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
                If .B_Type = 2 Then
                    GocY = GocY + duc

                    ' Y positions are counted down from the top bar row, so C_Bar_ID_1 = 1 is the
                    ' top row; the leader ends 22 below it.
                    YKichThuocLon = Yo + 25 + 22 + (m - 1) * dy - (.C_Bar_ID_1 - 1) * dy - 22

                    Add_SoThepc(DX11, GocY, .A_Label)
                    Add_Linec(GocX, GocY, CC3 + dx, GocY, "LA.KHAC")
                    Add_Linec(CC3 + dx, GocY, CC3 + dx, YKichThuocLon, "LA.KHAC")
                    Add_Stickc(CC3 + dx, YKichThuocLon)

                    FiCot = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                    GhiChu = "%%c" & FiCot & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                    Add_Text_L_SMTextc_with_Layer(GocX + 15, GocY + 20, GhiChu, "LA.TEXT")
                    Exit For
                End If
            End With
        Next

        'Lap day xuong duoi
        Dim arraY As New ArrayList
        Dim Label As Integer
        ' Every type 1 Y tie gets a tick at CC3, and its Y is kept in arraY in list order.
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            With Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
                If .B_Type = 1 Then
                    YKhac = Yo + 25 + 22 + (m - 1) * dy - (.D_Bar_ID_2 - 1) * dy - 22
                    arraY.Add(YKhac)
                    Add_Stickc(CC3, YKhac)
                    Label = .A_Label
                End If
            End With
        Next
        If arraY.Count > 0 Then
            GocY = GocY + duc
            Add_SoThepc(DX11, GocY, Label)
            Add_Linec(GocX, GocY, CC3, GocY, "LA.KHAC")
            ' With one point the vertical reaches it. Otherwise it runs from the callout to the
            ' far end when the callout lies beyond either end point, or spans the first to last
            ' point when the callout falls between them.
            If arraY.Count = 1 Then
                Add_Linec(CC3, GocY, CC3, arraY(0), "LA.KHAC")
            Else
                If GocY > arraY(0) Then
                    Add_Linec(CC3, GocY, CC3, arraY(arraY.Count - 1), "LA.KHAC")
                Else
                    If GocY < arraY(arraY.Count - 1) Then
                        Add_Linec(CC3, GocY, CC3, arraY(0), "LA.KHAC")
                    Else
                        Add_Linec(CC3, arraY(0), CC3, arraY(arraY.Count - 1), "LA.KHAC")
                    End If
                End If
            End If
            FiCot = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            GhiChu = "%%c" & FiCot & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(GocX + 15, GocY + 20, GhiChu, "LA.TEXT")

        End If

        'Lay vi tri cua that kich thuoc nho
        GocY = Yo + 25 + 22 + (m - 1) * dy - dy / 2
        ' The downward stack starts half a pitch below the top bar row, using the same callout
        ' spacing.
        Dim XKichThuocNho As Double
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            With Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
                ' The first type 2 X tie gets a horizontal leader to 22 right of its bar; the next
                ' callout then moves down by duc.
                If .B_Type = 2 Then
                    XKichThuocNho = Xo + 25 + 22 + (.C_Bar_ID_1 - 1) * dx + 22
                    Add_SoThepc(DX11, GocY, .A_Label)
                    Add_Linec(GocX, GocY, XKichThuocNho, GocY, "LA.KHAC")
                    Add_Stickc(XKichThuocNho, GocY)

                    FiCot = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                    GhiChu = "%%c" & FiCot & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                    Add_Text_L_SMTextc_with_Layer(GocX + 15, GocY + 20, GhiChu, "LA.TEXT")
                    GocY = GocY - duc
                    Exit For
                End If
            End With
        Next

        Dim arraX As New ArrayList
        For i As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            With Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
                If .B_Type = 1 Then
                    ' YKhac is reused here for an X position, 22 left of the tie's first bar.
                    YKhac = Xo + 25 + 22 + (.C_Bar_ID_1 - 1) * dx - 22
                    arraX.Add(YKhac)
                    Add_Stickc(YKhac, GocY)
                    Label = .A_Label
                End If
            End With
        Next
        If arraX.Count > 0 Then
            Add_SoThepc(DX11, GocY, Label)
            ' All type 1 X ticks lie on one horizontal line, which runs to the last X collected.
            Add_Linec(GocX, GocY, arraX(arraX.Count - 1), GocY, "LA.KHAC")
            FiCot = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            GhiChu = "%%c" & FiCot & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(GocX + 15, GocY + 20, GhiChu, "LA.TEXT")
        End If

    End Sub

End Module
End Namespace
