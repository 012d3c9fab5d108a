' Draws the top group of K bars on a column cross-section: it works out scaled insets from the
' column faces, places node markers across the column width by index, then draws one horizontal
' leader with the bar count and diameter text and a row of bar marks. Every node call receives the
' same X1, X2, Y1, Y2 plus an index and a count, and tBarCapa_ID together with the bar quantity
' picks which index/count pairs are drawn. The leader height depends on whether the top K3 group
' and the top M group hold any bars, so those quantities in tBar must already be set. All spacing
' comes from module-wide drawing settings such as SYS_Draw_Scale, SYS_Draw_Scale_Factor,
' SYS_D_TextH_SM and MD_N.
Imports sxcad.mdl_translate
Imports sxcad.mdl_Text_Analyzer
Imports sxErrorLogging
Imports sxcad.mdl_setup_sxcad
Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_VAR

Partial Module molDraw

    ' PART 6: DRAW THEP DAM DUONG OF COLUMN ========> Mo dang
    ' Input theo he truoc dung
    ' Goc Vung cac lop thep chuan
    ' Lop 1

    ' Ve bar K tren
    Public Sub Draw_Section_Bar_K_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As Section_Info, _
                                       ByVal tBar As Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        ' First inset from the column face, taken from the drawing scale alone as 15 units per 25
        ' of scale; e.g. SYS_Draw_Scale 50 gives 30.
        Dim wBbar As Decimal ' dai cua bar K
        ' Second inset, scaled the same way but from SYS_Bar_Ao; e.g. SYS_Bar_Ao 25 at scale 50
        ' gives 50.
        Dim Hbar As Decimal ' rong bar K
        ' Column width in drawing units; it alone sets the horizontal span used for nodes and for
        ' the label start.
        Dim Wo As Decimal    ' chieu rong cua cot
        Dim Ho As Decimal    ' chieu cao cua cot
        ' Top K bar group taken from tBar.A_Top.C_KBar; its quantity, diameter and label list
        ' drive everything drawn below.
        Dim tBar_K2 As Bar_Info
        Dim tBar_K3 As Bar_Info
        ' X1 and X2 bound the span the nodes are spread over; both sit wBbar + Hbar inside the
        ' column faces.
        Dim X1 As Decimal   'Diem dau line ghi thep trong nhom
        Dim X2 As Decimal   ' Diem cuoi cua line ghi thep trong nhom
        ' Y1 and Y2 are passed together to every node call and are summed for the leader height,
        ' so the label sits at Y1 + Y2 rather than at either value alone.
        Dim Y1 As Decimal ' Y1 cua label thep
        Dim Y2 As Decimal  ' Y2 cua label thep
        ' Left end of the leader line and anchor for the diameter text and the bar marks.
        Dim XL As Decimal ' X cua text dim cua label thep

        ' The column size uses SYS_Draw_Scale_Factor directly, while the two insets below divide
        ' SYS_Draw_Scale by 25, so they follow separate settings.
        Wo = Decimal.Multiply(tSection.A_B, SYS_Draw_Scale_Factor)
        Ho = Decimal.Multiply(tSection.B_H, SYS_Draw_Scale_Factor)
        wBbar = (15 * SYS_Draw_Scale) / 25
        Hbar = (SYS_Bar_Ao * SYS_Draw_Scale) / 25
        tBar_K2 = tBar.A_Top.C_KBar

        ' Worked example: Xo 0, Wo 400, wBbar 30, Hbar 50 give X1 = -200 + 80 = -120 and X2 = 200
        ' - 80 = 120, a 240-wide span centred on Xo.
        X1 = (Xo - Wo / 2) + wBbar + Hbar
        X2 = (Xo + Wo / 2) - wBbar - Hbar
        ' Y1 lies below Yo by both insets plus MD_N; the Y2 chosen next either cancels that offset
        ' or adds to it.
        Y1 = Yo - wBbar - Hbar - MD_N
        'Neu bar K nam tren bar K2 thi bar K se nam tren cung
        '1. hoac co bar K2 thi bar K nam tren
        '2. hoac khong co bar K2 nhung co Bar K3

        If tBar.A_Top.D_K3Bar.C_Quantity > 0 Then
            ' With K3 bars present Y2 cancels Y1's offsets, so Y1 + Y2 = Yo + 3.2 *
            ' SYS_D_TextH_SM, or Yo + 5.2 * SYS_D_TextH_SM when the top M group also has bars; the
            ' leader then sits two text heights higher, regardless of drawing scale.
            If tBar.A_Top.B_MBar.C_Quantity = 0 Then
                Y2 = MD_N + wBbar + Hbar + 1.2 * SYS_D_TextH_SM + 2 * SYS_D_TextH_SM
            Else
                Y2 = MD_N + wBbar + Hbar + 1.2 * SYS_D_TextH_SM + 4 * SYS_D_TextH_SM
            End If

        Else
            ' Without K3 bars the leader drops below Y1: Y1 + Y2 = Yo - wBbar - Hbar - 2 * MD_N,
            ' e.g. Yo 1000, insets 30 and 50, MD_N 10 give 900. Y2 is negative here, so the
            ' Math.Abs calls at the leader end keep the pull-back positive in both branches.
            Y2 = -MD_N
        End If

        ' The label start is seven small text heights left of the left column face, e.g. face at
        ' -200 and text height 25 give -375.
        XL = Xo - Wo / 2 - 7 * SYS_D_TextH_SM
        ' Nothing is drawn when the group has no bars. For more than one bar the pairs (1, 2) and
        ' (2, 2) are drawn for every layout, and the Select below only adds further index/count
        ' pairs.
        If (tBar_K2.C_Quantity > 0) Then
            'Ve thep bar K
            If tBar_K2.C_Quantity > 1 Then
                'Ve Bar goc K2
                Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 1, 2)
                Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 2)
            Else
                ' A single bar gets one node at the section centre Xo instead of the indexed
                ' calls.
                Add_SNode_with_Line(Xo, Y1, Y2)
            End If

            ' tBarCapa_ID selects a table of index/count pairs; only the quantities listed add
            ' nodes, so any other quantity (e.g. five bars with ID 7) or an ID outside 1 to 20
            ' leaves only the two nodes drawn above. In every matched case those two plus the
            ' calls here equal the bar quantity, e.g. ID 6 with four bars draws 2 + 2 = 4.
            Select Case tBarCapa_ID
                Case 1
                    Select Case tBar_K2.C_Quantity
                        ' ID 1 handles only three bars: one extra node at index 2 of 3.
                        Case 3

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 3)

                    End Select

                ' IDs 2 and 3 share one layout: four bars add indices 2 and 3 of 4.
                Case 2, 3
                    Select Case tBar_K2.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 4)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 4)
                    End Select

                ' ID 4 uses a count of 5 for both quantities: four bars skip the middle index 3,
                ' five bars fill 2, 3 and 4.
                Case 4
                    Select Case tBar_K2.C_Quantity

                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 5)
                    End Select

                ' ID 5 also uses count 5; three bars add only the middle index 3.
                Case 5
                    Select Case tBar_K2.C_Quantity
                        Case 3

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 5)
                        Case 5
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 5)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 5)
                    End Select

                ' From here on, four bars add two inner indices and a full group fills every index
                ' from 2 to count - 1, e.g. ID 6 with six bars draws 2, 3, 4 and 5 of 6.
                Case 6
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 6)
                        Case 6
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 6)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 6)
                    End Select

                ' ID 7 with four bars adds indices 3 and 5 of 7.
                Case 7
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 7)
                        Case 7
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 7)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 7)
                    End Select
                ' ID 8 passes a count of 9, and its full case matches a quantity of 9; four bars
                ' use 4 and 6 of 9, and eight bars match no case here, so only the two nodes above
                ' are drawn.
                Case 8
                    Select Case tBar_K2.C_Quantity
                        Case 4
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 9)
                        Case 9
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 9)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 9)

                    End Select
                ' ID 9 passes a count of 10 and its full case matches ten bars; four bars use 4
                ' and 7.
                Case 9
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 10)

                        Case 10
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 10)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 10)
                    End Select

                ' ID 10 passes a count of 8 and its full case matches eight bars; four bars use 3
                ' and 6.
                Case 10
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 8)
                        Case 8
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 8)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 8)
                    End Select
                ' From ID 11 the count equals the ID again; four bars use 4 and 8 of 11.
                Case 11
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 11)
                        Case 11
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 11)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 11)
                    End Select

                ' ID 12 with four bars adds 5 and 8 of 12.
                Case 12
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 12)
                        Case 12
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 12)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 12)
                    End Select
                ' ID 13 with four bars adds 5 and 9 of 13.
                Case 13
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 13)
                        Case 13
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 13)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 13)
                    End Select
                ' ID 14 with four bars adds 5 and 10 of 14.
                Case 14
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 14)
                        Case 14
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 14)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 14)
                    End Select
                ' ID 15 with four bars adds 6 and 10 of 15.
                Case 15
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 15)
                        Case 15
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 15)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 15)
                    End Select
                ' ID 16 with four bars adds 6 and 11 of 16.
                Case 16
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 16)
                        Case 16
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 16)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 15, 16)
                    End Select
                ' ID 17 with four bars adds 6 and 12 of 17.
                Case 17
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 17)
                        Case 17
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 15, 17)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 16, 17)
                    End Select
                ' ID 18 with four bars adds 7 and 12 of 18.
                Case 18
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 18)
                        Case 18
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 15, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 16, 18)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 17, 18)
                    End Select
                ' ID 19 with four bars adds 7 and 13 of 19.
                Case 19
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 19)
                        Case 19
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 15, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 16, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 17, 19)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 18, 19)
                    End Select
                ' ID 20 is the last table; four bars add 7 and 14 of 20, and twenty bars fill 2
                ' through 19.
                Case 20
                    Select Case tBar_K2.C_Quantity
                        Case 4

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 20)

                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 20)
                        Case 20
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 2, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 3, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 4, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 5, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 6, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 7, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 8, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 9, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 10, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 11, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 12, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 13, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 14, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 15, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 16, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 17, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 18, 20)
                            Add_SNode_by_ID_with_Line(X1, X2, Y1, Y2, 19, 20)
                    End Select

            End Select
            ' The leader runs right from XL and stops half of |Y2| short of X2, or of Xo for a
            ' single bar; e.g. X2 120 and Y2 -10 end it at 115.
            If tBar_K2.C_Quantity > 1 Then
                Add_Line(XL, Y1 + Y2, X2 - 0.5 * Math.Abs(Y2), Y1 + Y2, LA_KHAC)
            Else
                Add_Line(XL, Y1 + Y2, Xo - 0.5 * Math.Abs(Y2), Y1 + Y2, LA_KHAC)
            End If
            ' Text starts 0.4 text heights right of XL and 0.32 above the leader and reads the
            ' quantity, the %%c control code that CAD text shows as a diameter sign, then B_Fi;
            ' e.g. four bars of 20 give 4%%c20.
            Add_Text_L_SMText(XL + 0.4 * SYS_D_TextH_SM, Y1 + Y2 + 0.32 * SYS_D_TextH_SM, tBar_K2.C_Quantity.ToString & "%%c" & tBar_K2.B_Fi)

            ' One bar mark per entry in A_Label, laid out leftward from XL; an empty list draws no
            ' marks.
            For i = 0 To tBar_K2.A_Label.Count - 1
                Dim tX_Thep As Decimal

                ' Marks step left by two text heights: with text height 25 and XL -375, i = 0, 1
                ' and 2 give -400, -450 and -500.
                tX_Thep = XL - SYS_D_TextH_SM - (i * 2) * SYS_D_TextH_SM
                ' Each mark sits at the leader height Y1 + Y2 so it lines up with the quantity
                ' text.
                Add_SoThep(tX_Thep, Y1 + Y2, tBar_K2.A_Label(i))
            Next


        End If
    End Sub
End Module
