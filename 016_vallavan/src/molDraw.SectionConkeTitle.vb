' Draws the CONKE annotations and the title for one cross-section in AutoCAD, using the module's
' global scale, text-height and layer settings. Draw_Section_CONKE works from the section's top
' and bottom edges. For each enabled layer it draws either Add_CONKE_Moc or Add_CONKE across the
' section width. The top and bottom layers also get a leader line with text and a bar label.
' Draw_Section_Name writes an underlined "MC n-n" title below the section, lower still when axis
' labels are enabled.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw

    ''' <summary>
    ''' Xo is the section's horizontal centre, since the edges are taken at Xo ± tB/2. Yo is its
    ''' top, since the bottom is Yo - tH. Nothing is drawn when SYS_CONKE_ENABLE is False.
    ''' </summary>
    Public Sub Draw_Section_CONKE(ByVal Xo As Decimal, _
                                  ByVal Yo As Decimal, _
                                  ByVal tSection_Serial As molSYS_TYPE.Section_Serial_Info, _
                                  ByVal tBarCapa_ID As Integer)
        'Ve moc CONKE cho mat cat

        If SYS_CONKE_ENABLE = False Then Exit Sub

        ' Both offsets grow with SYS_Draw_Scale over 25. At scale 25 Offset_CONKE is 15, and at
        ' scale 50 it is 30.
        Dim Offset_CONKE As Decimal = 15 * SYS_Draw_Scale / 25
        Dim Bar_Horizon_C2C As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25

        Dim tSection As molSYS_TYPE.Section_Info = tSection_Serial.A_Section

        ' Section width and height are converted from model size to drawing units.
        Dim tB As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim tH As Decimal = tSection.B_H * SYS_Draw_Scale_factor
        ' The leader starts 7 small text heights left of the section's left edge.
        Dim Xsub As Decimal = Xo - (tB / 2) - 7 * SYS_D_TextH_SM

        Dim tBar_Capacity As molSYS_TYPE.Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        ' This default also covers any capacity outside 4 to 10. Cases 5, 7 and 9 set the same
        ' value again. Only even capacities move the leader end to the centre Xo. At scale 25 the
        ' odd-capacity end sits at Xo - 12.
        Dim Xsub_ThiCONKE As Decimal = Xo - 0.8 * Offset_CONKE

        Select Case tBar_Capacity.A_Capacity
            Case 4, 6, 8, 10
                Xsub_ThiCONKE = Xo
            Case 5, 7, 9
                Xsub_ThiCONKE = Xo - 0.8 * Offset_CONKE
        End Select

        ' These are the inner top and bottom lines, each inset from the section edge by offset
        ' plus bar spacing. With Yo = 0, tH = 300, scale 25 and SYS_Bar_Ao = 25, Ytrettren is -40
        ' and YtrenDuoi is -260.
        Dim Ytrettren As Decimal = Yo - Offset_CONKE - Bar_Horizon_C2C
        Dim YtrenDuoi As Decimal = Yo - tH + Offset_CONKE + Bar_Horizon_C2C

        Dim CurrentLeaderY As Decimal

        ' CONKEOffset lowers only the Add_CONKE_Moc coordinates, never the Add_CONKE ones.
        Dim CONKEOffset As Decimal = 10 * SYS_Draw_Scale / 25

        With tSection_Serial.C_Bar
            With tSection_Serial.F_CONKE
                ' "%%c" is AutoCAD's text code for the diameter sign. The same string is used for
                ' both top and bottom leaders.
                Dim tCONKE_Text As String = "%%c" & SYS_CONKE_Fi & SYS_MISC_ASymbol & SYS_CONKE_A1

                If .A_Top.B_Status = True Then
                    ' The leader height starts at 3.2 text heights above offset plus bar spacing.
                    ' It rises by 2 text heights for each of MBar and K3Bar with a nonzero
                    ' quantity. With offset 15, spacing 25 and a text height of 2.5, the base is
                    ' 48, or 58 when both groups have bars.
                    CurrentLeaderY = Offset_CONKE + Bar_Horizon_C2C + (3.2 * SYS_D_TextH_SM)

                    If tSection_Serial.C_Bar.A_Top.B_MBar.C_Quantity > 0 Then
                        CurrentLeaderY = CurrentLeaderY + 2 * SYS_D_TextH_SM
                    End If

                    If tSection_Serial.C_Bar.A_Top.D_K3Bar.C_Quantity > 0 Then
                        CurrentLeaderY = CurrentLeaderY + 2 * SYS_D_TextH_SM
                    End If

                    ' The first segment runs horizontally from Xsub. Its end moves left by half
                    ' the leader height. The second segment then slants down to just above the
                    ' inner top line at Xsub_ThiCONKE. A taller leader therefore also gets a
                    ' longer slant.
                    Call Add_Line(Xsub, Ytrettren + CurrentLeaderY, _
                                  Xsub_ThiCONKE - 0.5 * CurrentLeaderY, Ytrettren + CurrentLeaderY, _
                                  LA_KHAC)
                    Call Add_Line(Xsub_ThiCONKE - 0.5 * CurrentLeaderY, Ytrettren + CurrentLeaderY, _
                                  Xsub_ThiCONKE + 0.14 * SYS_D_TextH_SM, Ytrettren - 0.28 * SYS_D_TextH_SM, _
                                  LA_KHAC)
                    Call Add_Text_L_SMText(Xsub + 0.4 * SYS_D_TextH_SM, Ytrettren + CurrentLeaderY + 0.32 * SYS_D_TextH_SM, tCONKE_Text)

                    ' The bar label sits one text height left of where the leader starts.
                    Call Add_SoThep(Xsub - SYS_D_TextH_SM, Ytrettren + CurrentLeaderY, .A_Top.A_Label)

                    ' A diameter of 8 or less selects Add_CONKE_Moc, and larger diameters select
                    ' Add_CONKE. Both span from the inner left line to the inner right line, each
                    ' widened by 0.16 text heights.
                    If SYS_CONKE_Fi <= 8 Then
                        Call Add_CONKE_Moc(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                        Ytrettren - 0.28 * SYS_D_TextH_SM - CONKEOffset, _
                                        Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                        Ytrettren - 0.52 * SYS_D_TextH_SM - CONKEOffset)
                    Else
                        Call Add_CONKE(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                       Ytrettren - 0.28 * SYS_D_TextH_SM, _
                                       Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                       Ytrettren - 0.52 * SYS_D_TextH_SM)
                    End If

                End If

                ' The second top layer gets no leader. Its symbol sits 0.8 text heights below the
                ' first top layer's symbol.
                If .B_Top2.B_Status = True Then
                    If SYS_CONKE_Fi <= 8 Then
                        Call Add_CONKE_Moc(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                        Ytrettren - 1.08 * SYS_D_TextH_SM - CONKEOffset, _
                                        Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                        Ytrettren - 1.32 * SYS_D_TextH_SM - CONKEOffset)
                    Else
                        Call Add_CONKE(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                       Ytrettren - 1.08 * SYS_D_TextH_SM, _
                                       Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                       Ytrettren - 1.32 * SYS_D_TextH_SM)
                    End If
                End If

                If .C_Bottom.B_Status = True Then
                    ' The bottom leader mirrors the top one. It is measured downward from
                    ' YtrenDuoi, and its slant ends just above the inner bottom line.
                    CurrentLeaderY = Offset_CONKE + Bar_Horizon_C2C + (3.2 * SYS_D_TextH_SM)

                    If tSection_Serial.C_Bar.B_Bottom.B_MBar.C_Quantity > 0 Then
                        CurrentLeaderY = CurrentLeaderY + 2 * SYS_D_TextH_SM
                    End If

                    If tSection_Serial.C_Bar.B_Bottom.D_K3Bar.C_Quantity > 0 Then
                        CurrentLeaderY = CurrentLeaderY + 2 * SYS_D_TextH_SM
                    End If

                    Call Add_Line(Xsub, YtrenDuoi - CurrentLeaderY, _
                                  Xsub_ThiCONKE - 0.5 * CurrentLeaderY, YtrenDuoi - CurrentLeaderY, _
                                  LA_KHAC)
                    Call Add_Line(Xsub_ThiCONKE - 0.5 * CurrentLeaderY, YtrenDuoi - CurrentLeaderY, _
                                  Xsub_ThiCONKE + 0.14 * SYS_D_TextH_SM, YtrenDuoi + 0.28 * SYS_D_TextH_SM, _
                                  LA_KHAC)
                    Call Add_Text_L_SMText(Xsub + 0.4 * SYS_D_TextH_SM, YtrenDuoi - CurrentLeaderY + 0.32 * SYS_D_TextH_SM, tCONKE_Text)
                    Call Add_SoThep(Xsub - SYS_D_TextH_SM, YtrenDuoi - CurrentLeaderY, .C_Bottom.A_Label)

                    If SYS_CONKE_Fi <= 8 Then
                        Call Add_CONKE_Moc(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                        YtrenDuoi + 0.52 * SYS_D_TextH_SM - CONKEOffset, _
                                        Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                        YtrenDuoi + 0.28 * SYS_D_TextH_SM - CONKEOffset)
                    Else
                        Call Add_CONKE(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                       YtrenDuoi + 0.28 * SYS_D_TextH_SM, _
                                       Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                       YtrenDuoi + 0.52 * SYS_D_TextH_SM)
                    End If
                End If

                ' The second bottom layer also has no leader. Its symbol sits 0.8 text heights
                ' above the first bottom layer's symbol.
                If .D_Bottom2.B_Status = True Then
                    If SYS_CONKE_Fi <= 8 Then
                        Call Add_CONKE_Moc(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                        YtrenDuoi + 1.32 * SYS_D_TextH_SM - CONKEOffset, _
                                        Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                        YtrenDuoi + 1.08 * SYS_D_TextH_SM - CONKEOffset)
                    Else
                        Call Add_CONKE(Xo - (tB / 2) + Offset_CONKE + Bar_Horizon_C2C - 0.16 * SYS_D_TextH_SM, _
                                       YtrenDuoi + 1.08 * SYS_D_TextH_SM, _
                                       Xo + (tB / 2) - Offset_CONKE - Bar_Horizon_C2C + 0.16 * SYS_D_TextH_SM, _
                                       YtrenDuoi + 1.32 * SYS_D_TextH_SM)
                    End If
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' "%%u" underlines the title in AutoCAD. SectionID appears on both sides of the dash, so ID 3
    ''' gives "MC 3-3".
    ''' </summary>
    Public Sub Draw_Section_Name(ByVal Xo As Decimal, _
                                 ByVal Yo As Decimal, _
                                 ByVal tSection As molSYS_TYPE.Section_Info, _
                                 ByVal SectionID As Integer)

        Dim tText As String
        Dim TextOffsetY As Decimal

        tText = "%%uMC " & SectionID & "-" & SectionID

        If General_Info.E_Axis_Label.B_Enable = False Then
            ' The title's Y is Yo + (D_Dy - B_H) × scale factor - 4 × DimFoot1 - one big text
            ' height. Enabling axis labels adds two more big text heights of drop. For example, Yo
            ' = 0, D_Dy - B_H = -300 at factor 1, DimFoot1 = 2 and big text 5 give -313, or -323
            ' with labels.
            TextOffsetY = Yo + (tSection.D_Dy - tSection.B_H) * SYS_Draw_Scale_factor - 4 * SYS_D_DimFoot1 - SYS_D_TextH_BIG
        Else
            TextOffsetY = Yo + (tSection.D_Dy - tSection.B_H) * SYS_Draw_Scale_factor - 4 * SYS_D_DimFoot1 - 3 * SYS_D_TextH_BIG
        End If

        ' The title goes on layer LA_TEXT_MC, at the section's centre X.
        Call Add_Text_M_BIGText_With_Layer(Xo, TextOffsetY, tText, LA_TEXT_MC)

    End Sub

End Module
