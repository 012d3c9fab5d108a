' Draws the mid-height side bars of a beam cross-section into the AutoCAD drawing as part of the
' shared molDraw module. The routine places bar nodes in layers, joined by a tie across the width,
' and adds a labelled leader for the bars, another for the ties, and a vertical stick through the
' tie layers. It reads the section size from Section_List and the bar data from that section's
' E_Bar_Typical_Mid entry, then scales them with module-wide SYS_ settings. Every entity goes to
' module helpers such as Add_SNode, AddTH3M, Add_Line, Add_SoThep and Add_Stick, and every
' position is derived from Xo, Yo and the section size.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Module molDraw

    ''' <summary>
    ''' Xo is the horizontal centre of the section, and the layers are placed symmetrically about
    ''' R_Yo, which is half the scaled height below Yo. A layer count of zero or less draws nothing.
    ''' </summary>
    Public Sub Draw_Section_Bar_Typical_Mid(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal SectionID As Integer)
        Dim R_Type As Decimal
        Dim R_Type_Dimension As Decimal
        Dim R_Label_Left As Decimal
        Dim R_Label_Right As Decimal
        Dim R_Yo As Decimal
        Dim R_Label_Position As Decimal
        Dim R_String As String
        Dim R_Tensil_ToDaKinh As Decimal
        Dim I As Integer, Y_Offset As Decimal, K As Integer

        ' Both insets scale with SYS_DRAW_SCALE over 25. R_Type is how far each tie overhangs its
        ' bar node, and together with R_Type_Dimension it gives how far the nodes sit inside each
        ' face.
        R_Type = 15 * SYS_DRAW_SCALE / 25
        R_Type_Dimension = SYS_Bar_Ao * SYS_DRAW_SCALE / 25

        With Section_List(SectionID)
            ' Scaled width and height come from the entry picked by SectionID, so Section_List
            ' must hold that index.
            Dim R_B As Decimal = .A_Section.A_B * SYS_DRAW_SCALE_FACTOR
            Dim R_H As Decimal = .A_Section.B_H * SYS_DRAW_SCALE_FACTOR

            ' The label column starts seven small text heights left of the left face, and the bar
            ' label marks step further left from there.
            R_Label_Position = Xo - R_B / 2 - 7 * SYS_D_TextH_SM
            R_Label_Left = Xo - R_B / 2 + R_Type + R_Type_Dimension
            R_Label_Right = Xo + R_B / 2 - R_Type - R_Type_Dimension

            R_Yo = Yo - R_H / 2
            'Prepare label

            Dim R_Against_Ties_Layer As Integer = .E_Bar_Typical_Mid.C_Layer_Quantity
            ' Splitting the count into pairs and a remainder chooses the layout. For example, 3
            ' layers give 1 pair with odd 1, placing layers at R_Yo and R_Yo ± R_Offset, while 4
            ' layers give 2 pairs with odd 0, placing layers at R_Yo ± 0.5 and ± 1.5 R_Offset.
            Dim R_Pairs_of_Layer As Integer = Int(R_Against_Ties_Layer / 2)
            Dim R_Odd_Layer As Integer = R_Against_Ties_Layer - 2 * R_Pairs_of_Layer
            ' Spacing divides the scaled height into count + 1 gaps before rounding; for example,
            ' a scaled height of 600 with 3 layers gives Round_10_Lower(150).
            Dim R_Offset As Decimal = Round_10_Lower(R_H / (R_Against_Ties_Layer + 1))
            If (R_Against_Ties_Layer > 0) Then
                Dim R_Tensil_Str As Double
                ' Each pass overwrites R_Tensil_Str, so every tie is given the last stirrup label,
                ' and with an empty list the value stays 0.
                For I = 0 To .E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1
                    R_Tensil_Str = .E_Bar_Typical_Mid.B_Stirrup_Label(I) 'Stirrup
                Next

                ' With an odd count, one layer lies on R_Yo itself and the pairs sit whole offsets
                ' above and below it.
                If (R_Odd_Layer = 1) Then
                    'Khong tho cap
                    'Draw Line
                    Add_SNode(R_Label_Left, R_Yo)
                    Add_SNode(R_Label_Right, R_Yo)
                    ' Each tie runs from R_Type right of the right node to R_Type left of the left
                    ' node, so the length passed equals the node gap plus 2 * R_Type.
                    AddTH3M(0, 0, R_Label_Right + R_Type, R_Yo, R_Label_Left - R_Type, R_Yo, (R_Label_Right - R_Label_Left) + 2 * R_Type, 0, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, CStr(R_Tensil_Str), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                    For K = 1 To R_Pairs_of_Layer
                        Add_SNode(R_Label_Left, R_Yo + R_Offset * K)
                        Add_SNode(R_Label_Right, R_Yo + R_Offset * K)
                        AddTH3M(0, 0, R_Label_Right + R_Type, R_Yo + R_Offset * K, R_Label_Left - R_Type, R_Yo + R_Offset * K, (R_Label_Right - R_Label_Left) + 2 * R_Type, 0, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, CStr(R_Tensil_Str), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                        Add_SNode(R_Label_Left, R_Yo - R_Offset * K)
                        Add_SNode(R_Label_Right, R_Yo - R_Offset * K)
                        AddTH3M(0, 0, R_Label_Right + R_Type, R_Yo - R_Offset * K, R_Label_Left - R_Type, R_Yo - R_Offset * K, (R_Label_Right - R_Label_Left) + 2 * R_Type, 0, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, CStr(R_Tensil_Str), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                    Next K
                    '-Draw Dimension Text
                    '_______________+++++_______________
                    'Label 
                    'Trace top additional
                    R_String = "2%%c" & SYS_Bar_Typical_Mid_Fi

                    ' R_Tensil_ToDaKinh is reused as a leader drop, first set to MD_N for the bar
                    ' leader and later to 1.2 text heights for the stirrup leader.
                    R_Tensil_ToDaKinh = MD_N
                    ' The two node leaders slant down-left by half the drop and end on one
                    ' horizontal line running from the label column to the right leader's end.
                    Add_Line(R_Label_Left, R_Yo, R_Label_Left - 0.5 * R_Tensil_ToDaKinh, R_Yo - R_Tensil_ToDaKinh, LA_KHAC())
                    Add_Line(R_Label_Right, R_Yo, R_Label_Right - 0.5 * R_Tensil_ToDaKinh, R_Yo - R_Tensil_ToDaKinh, LA_KHAC())
                    Add_Line(R_Label_Position, R_Yo - R_Tensil_ToDaKinh, R_Label_Right - 0.5 * R_Tensil_ToDaKinh, R_Yo - R_Tensil_ToDaKinh, LA_KHAC())
                    For I = 0 To .E_Bar_Typical_Mid.A_Bar_Label.Count - 1 'Bar
                        ' Each bar label mark sits two small text heights further left than the
                        ' previous one, starting one text height left of the label column.
                        Y_Offset = R_Label_Position - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * I
                        Add_SoThep(Y_Offset, R_Yo - R_Tensil_ToDaKinh, .E_Bar_Typical_Mid.A_Bar_Label(I))
                    Next

                    ' The text is placed 0.4 text heights right of the column start and 0.32 text
                    ' heights above the leader line.
                    Add_Text_L_SMText(R_Label_Position + 0.4 * SYS_D_TextH_SM, R_Yo - R_Tensil_ToDaKinh + 0.32 * SYS_D_TextH_SM, R_String)
                    'Stirrup
                    If (R_Against_Ties_Layer > 1) Then
                        ' The layer count prefix is written only when there is more than one
                        ' layer; a single layer shows just the diameter and spacing.
                        R_String = CStr(R_Against_Ties_Layer) & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
                    Else
                        R_String = "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A
                    End If
                    ' The stirrup leader runs level, 1.2 text heights above R_Yo, from the label
                    ' column to the section centre Xo.
                    R_Tensil_ToDaKinh = 1.2 * SYS_D_TextH_SM
                    Add_Line(R_Label_Position, R_Yo + R_Tensil_ToDaKinh, Xo, R_Yo + R_Tensil_ToDaKinh, LA_KHAC())
                    For I = 0 To .E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1 'Bar
                        Y_Offset = R_Label_Position - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * I
                        Add_SoThep(Y_Offset, R_Yo + R_Tensil_ToDaKinh, .E_Bar_Typical_Mid.B_Stirrup_Label(I))
                    Next
                    Add_Text_L_SMText(R_Label_Position + 0.4 * SYS_D_TextH_SM, R_Yo + R_Tensil_ToDaKinh + 0.32 * SYS_D_TextH_SM, R_String)
                    'Draw Stick

                    If R_Against_Ties_Layer = 1 Then
                        ' With a single layer, the stick hangs from the stirrup leader at Xo down
                        ' to the layer height adjusted by R_Type_Dimension, and one stick mark
                        ' ends it.
                        Add_Line(Xo, R_Yo + R_Tensil_ToDaKinh, Xo, R_Yo + R_Type_Dimension - 15, LA_KHAC())
                        Add_Stick(Xo, R_Yo + R_Type_Dimension - 15)
                    Else
                        'Draw stick
                        Add_Line(Xo, R_Yo + R_Offset * R_Pairs_of_Layer + R_Type_Dimension, Xo, R_Yo - R_Offset * R_Pairs_of_Layer + R_Type_Dimension, LA_KHAC())
                        ' With more layers, the vertical line spans the outermost layers at ±
                        ' R_Pairs_of_Layer offsets, raised by R_Type_Dimension, with a stick mark
                        ' at each end.
                        Add_Stick(Xo, R_Yo + R_Offset * R_Pairs_of_Layer + R_Type_Dimension)
                        Add_Stick(Xo, R_Yo - R_Offset * R_Pairs_of_Layer + R_Type_Dimension)
                    End If

                Else ' Create symmetric bar
                    ' With an even count, no layer lies on R_Yo and the pairs sit at half offsets;
                    ' for example, K = 1 places layers at R_Yo ± 0.5 R_Offset.
                    For K = 1 To R_Pairs_of_Layer
                        Add_SNode(R_Label_Left, R_Yo + R_Offset * (K - 0.5))
                        Add_SNode(R_Label_Right, R_Yo + R_Offset * (K - 0.5))
                        AddTH3M(0, 0, R_Label_Right + R_Type, R_Yo + R_Offset * (K - 0.5), R_Label_Left - R_Type, R_Yo + R_Offset * (K - 0.5), (R_Label_Right - R_Label_Left) + 2 * R_Type, 0, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, CStr(R_Tensil_Str), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                        Add_SNode(R_Label_Left, R_Yo - R_Offset * (K - 0.5))
                        Add_SNode(R_Label_Right, R_Yo - R_Offset * (K - 0.5))
                        AddTH3M(0, 0, R_Label_Right + R_Type, R_Yo - R_Offset * (K - 0.5), R_Label_Left - R_Type, R_Yo - R_Offset * (K - 0.5), (R_Label_Right - R_Label_Left) + 2 * R_Type, 0, "B", General_Info.A_Label.Trim(), General_Info.C_Quantity, CStr(R_Tensil_Str), SYS_STIRRUP_SUB_Fi, 1, "MIVELIA.MBD.TCT.MB")
                    Next K

                    '-Draw Dimension Text

                    'Label 
                    'Trace top additional
                    R_String = "2%%c" & SYS_Bar_Typical_Mid_Fi

                    R_Tensil_ToDaKinh = MD_N
                    ' The bar leaders here start from the lower inner layer at R_Yo - 0.5 R_Offset
                    ' instead of R_Yo, and otherwise match the odd branch.
                    Add_Line(R_Label_Left, R_Yo - 0.5 * R_Offset, R_Label_Left - 0.5 * R_Tensil_ToDaKinh, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh, LA_KHAC())
                    Add_Line(R_Label_Right, R_Yo - 0.5 * R_Offset, R_Label_Right - 0.5 * R_Tensil_ToDaKinh, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh, LA_KHAC())
                    Add_Line(R_Label_Position, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh, R_Label_Right - 0.5 * R_Tensil_ToDaKinh, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh, LA_KHAC())
                    For I = 0 To .E_Bar_Typical_Mid.A_Bar_Label.Count - 1 'Bar
                        Y_Offset = R_Label_Position - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * I
                        Add_SoThep(Y_Offset, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh, .E_Bar_Typical_Mid.A_Bar_Label(I))
                    Next

                    Add_Text_L_SMText(R_Label_Position + 0.4 * SYS_D_TextH_SM, R_Yo - 0.5 * R_Offset - R_Tensil_ToDaKinh + 0.32 * SYS_D_TextH_SM, R_String)
                    'Stirrup
                    R_String = CStr(R_Against_Ties_Layer) & "%%c" & SYS_Bar_Typical_Mid_Stirrup_Fi & SYS_MISC_ASymbol & SYS_Bar_Typical_Mid_Stirrup_A

                    ' The count prefix is always written here, because an even positive count is
                    ' at least 2. The stirrup leader is raised 1.2 text heights above that same
                    ' lower inner layer.
                    R_Tensil_ToDaKinh = 1.2 * SYS_D_TextH_SM
                    Add_Line(R_Label_Position, R_Yo - 0.5 * R_Offset + R_Tensil_ToDaKinh, Xo, R_Yo - 0.5 * R_Offset + R_Tensil_ToDaKinh, LA_KHAC())

                    For I = 0 To .E_Bar_Typical_Mid.B_Stirrup_Label.Count - 1 'Bar
                        Y_Offset = R_Label_Position - SYS_D_TextH_SM - 2 * SYS_D_TextH_SM * I
                        Add_SoThep(Y_Offset, R_Yo - 0.5 * R_Offset + R_Tensil_ToDaKinh, .E_Bar_Typical_Mid.B_Stirrup_Label(I))
                    Next

                    Add_Text_L_SMText(R_Label_Position + 0.4 * SYS_D_TextH_SM, R_Yo - 0.5 * R_Offset + R_Tensil_ToDaKinh + 0.32 * SYS_D_TextH_SM, R_String)
                    ' The stick spans the outermost layers at ± (R_Pairs_of_Layer - 0.5) offsets,
                    ' shifted up by R_Type_Dimension, with a stick mark at both ends.
                    Add_Line(Xo, R_Yo + R_Offset * (R_Pairs_of_Layer - 0.5) + R_Type_Dimension, Xo, R_Yo - R_Offset * (R_Pairs_of_Layer - 0.5) + R_Type_Dimension, LA_KHAC())
                    Add_Stick(Xo, R_Yo + R_Offset * (R_Pairs_of_Layer - 0.5) + R_Type_Dimension)
                    Add_Stick(Xo, R_Yo - R_Offset * (R_Pairs_of_Layer - 0.5) + R_Type_Dimension)
                End If
            End If

        End With
    End Sub


End Module
