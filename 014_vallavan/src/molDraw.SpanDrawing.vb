' Draws an AutoCAD elevation of each beam span: top and bottom beam edges broken around the
' supports that cut them, optional slab lines, support axes, and a rounded reinforcement outline
' with a leader note. Draw_Span walks spans 1 to Span_Num and, within each span, that span's
' sub-points. It reads geometry from the shared Span_List, SubPoint_List, X_Node, XL_Node, XR_Node
' and Max_Y, and places every entity through the module's Add_* helpers at offsets from Xo and Yo.
' As it goes, it also writes each span's rounded clear length and depth to a per-user registry
' key.
Imports Microsoft.Win32
Imports System.Windows

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Walkthrough
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Windows


Partial Module molDraw

#Region "DRAW_FILE"
#Region "DRAWSUB_FILE"
    ''' <summary>
    ''' Xo and Yo shift every drawn coordinate. EL is the base for the value attached to each
    ''' top-edge line, to which the span's D_Dy divided by 1000 is added. Spans are indexed from 1
    ''' and node arrays from 0, so span ia lies between node ia-1 and node ia.
    ''' </summary>
    Public Sub Draw_Span(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal EL As Decimal)
        Dim Y_beam_T As Decimal
        Dim Y_beam_B As Decimal
        Dim X0, XN As Decimal
        ' Holds x breakpoints in pairs: each even index starts a segment and the following odd
        ' index ends it.
        Dim list_temp1 As ArrayList

        Dim X1S, X2S As Decimal


        For ia = 1 To Span_Num

            'get pl Beam
            Y_beam_T = Yo + Span_List(ia).B_Section.D_Dy
            ' The bottom edge sits B_H below the top, e.g. Yo=0, D_Dy=0, B_H=500 gives a top of 0
            ' and a bottom of -500.
            Y_beam_B = Yo + (Span_List(ia).B_Section.D_Dy - Span_List(ia).B_Section.B_H)


            ' The clear span runs from the previous node's right face to this node's left face,
            ' not from axis to axis.
            X0 = Xo + XR_Node(ia - 1)
            XN = Xo + XL_Node(ia)


            ' The value is length^depth rounded to whole units, e.g. X0=300, XN=5700 and depth 500
            ' give 5400^500 under the name LxH followed by the span index.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "LxH" & ia, Math.Round(XN - X0, 0) & "^" & Math.Round(-Y_beam_B + Y_beam_T, 0))
            ' This value is overwritten on every pass, so after the loop it holds the last span
            ' index drawn.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "idam", ia)

            ''----DRAW TOP BEAM
            list_temp1 = New ArrayList()
            '---VE TREN
            list_temp1.Add(X0)

            For i2 = 1 To Span_List(ia).D_SubPoint_Num
                ' Only wall sub-points interrupt the top edge. X1S is the sub-point axis
                ' (X_Node(ia-1)+B_X) shifted left by C_Dx, and X2S adds the width A_B.
                If SubPoint_List(ia, i2).A_Type = SubPoint_Info.Type_Enum.Wall Then
                    X1S = Xo + (X_Node(ia - 1) + SubPoint_List(ia, i2).B_X - SubPoint_List(ia, i2).C_Section.C_Dx)
                    X2S = X1S + SubPoint_List(ia, i2).C_Section.A_B

                    list_temp1.Add(X1S)
                    list_temp1.Add(X2S)
                End If
            Next

            list_temp1.Add(XN)
            ' The list always has an even count (X0, two entries per wall, XN), so the pairs are
            ' the gaps between walls. For example, [0, 2000, 2300, 6000] draws 0 to 2000 and 2300
            ' to 6000.
            For i1 = 0 To list_temp1.Count - 1 Step 2
                Add_Line_With_XData_Real(list_temp1(i1), Y_beam_T, list_temp1(i1 + 1), Y_beam_T, "LA.BT", EL + Span_List(ia).B_Section.D_Dy / 1000)
            Next

            '---VE DUOI
            list_temp1.Clear()
            list_temp1.Add(X0)
            For i2 = 1 To Span_List(ia).D_SubPoint_Num
                ' Any sub-point, wall or not, breaks the bottom edge when its section depth B_H
                ' exceeds the beam depth, meaning it reaches below the beam.
                If Y_beam_B > Y_beam_T - SubPoint_List(ia, i2).C_Section.B_H Then
                    X1S = Xo + (X_Node(ia - 1) + SubPoint_List(ia, i2).B_X - SubPoint_List(ia, i2).C_Section.C_Dx)
                    X2S = X1S + SubPoint_List(ia, i2).C_Section.A_B

                    list_temp1.Add(X1S)
                    list_temp1.Add(X2S)

                End If
            Next

            list_temp1.Add(XN)
            For i1 = 0 To list_temp1.Count - 1 Step 2
                ' Bottom segments carry the span index as their key, instead of the elevation
                ' value used on the top segments.
                Add_Line_With_XData_And_Key(list_temp1(i1), Y_beam_B, list_temp1(i1 + 1), Y_beam_B, "LA.BT", ia, 32)
            Next

            ''----DRAW SLAB
            If Span_List(ia).C_Slab.A_Left.A_Enable Then
                ' Each pass draws the slab from X0 to this sub-point's left face, plus the face
                ' lines inside the beam. X0 then moves to the right face, so the next pass starts
                ' there.
                For i2 = 1 To Span_List(ia).D_SubPoint_Num
                    X1S = Xo + (X_Node(ia - 1) + SubPoint_List(ia, i2).B_X - SubPoint_List(ia, i2).C_Section.C_Dx)
                    X2S = X1S + SubPoint_List(ia, i2).C_Section.A_B

                    Dim Y_slab_T, Y_slab_B, Y_Column_B As Decimal
                    Y_slab_T = Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf
                    Y_slab_B = Y_beam_T - (Span_List(ia).C_Slab.A_Left.C_Cf + Span_List(ia).C_Slab.A_Left.B_Hf)
                    Y_Column_B = Y_beam_T - SubPoint_List(ia, i2).C_Section.B_H
                    ' With zero Cf the slab top coincides with the beam top, so only the slab
                    ' underside is drawn. The faces are dashed from it down to the higher of the
                    ' column bottom and the beam bottom.
                    If Span_List(ia).C_Slab.A_Left.C_Cf = 0 Then
                        Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.B_Hf, X1S, Y_beam_T - Span_List(ia).C_Slab.A_Left.B_Hf, "LA.DUT")

                        Add_Line(X1S, Y_slab_B, X1S, Math.Max(Y_Column_B, Y_beam_B), "LA.DUT")
                        Add_Line(X2S, Y_slab_B, X2S, Math.Max(Y_Column_B, Y_beam_B), "LA.DUT")

                        ' Where the column reaches below the beam, the part outside the beam is
                        ' drawn solid.
                        If Y_Column_B < Y_beam_B Then
                            Add_Line(X1S, Y_Column_B, X1S, Y_beam_B, "LA.BT")
                            Add_Line(X2S, Y_Column_B, X2S, Y_beam_B, "LA.BT")
                        End If
                    Else
                        ' When the slab underside is flush with the beam bottom, only the slab top
                        ' line and the face stubs from beam top to slab top are needed.
                        If Y_beam_T - (Span_List(ia).C_Slab.A_Left.B_Hf + Span_List(ia).C_Slab.A_Left.C_Cf) = Y_beam_B Then
                            Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, X1S, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, "LA.DUT")

                            Add_Line(X1S, Y_beam_T, X1S, Y_slab_T, "LA.DUT")
                            Add_Line(X2S, Y_beam_T, X2S, Y_slab_T, "LA.DUT")
                        Else
                            ' In the general case both slab lines are drawn, with faces dashed
                            ' above and below the slab.
                            Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, X1S, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, "LA.DUT")
                            Add_Line(X0, Y_beam_T - (Span_List(ia).C_Slab.A_Left.C_Cf + Span_List(ia).C_Slab.A_Left.B_Hf), X1S, Y_beam_T - (Span_List(ia).C_Slab.A_Left.C_Cf + Span_List(ia).C_Slab.A_Left.B_Hf), "LA.DUT")

                            Add_Line(X1S, Y_beam_T, X1S, Y_slab_T, "LA.DUT")
                            Add_Line(X2S, Y_beam_T, X2S, Y_slab_T, "LA.DUT")

                            Add_Line(X1S, Y_slab_B, X1S, Math.Max(Y_Column_B, Y_beam_B), "LA.DUT")
                            Add_Line(X2S, Y_slab_B, X2S, Math.Max(Y_Column_B, Y_beam_B), "LA.DUT")
                            If Y_Column_B < Y_beam_B Then
                                Add_Line(X1S, Y_Column_B, X1S, Y_beam_B, "LA.BT")
                                Add_Line(X2S, Y_Column_B, X2S, Y_beam_B, "LA.BT")
                            End If
                        End If
                    End If

                    ' The column's bottom edge is dashed while it is hidden inside the beam, and
                    ' solid when it is at or below the beam bottom.
                    If Y_Column_B > Y_beam_B Then Add_Line(X1S, Y_Column_B, X2S, Y_Column_B, "LA.DUT")
                    If Y_Column_B <= Y_beam_B Then Add_Line(X1S, Y_Column_B, X2S, Y_Column_B, "LA.BT")

                    X0 = X2S
                Next

                ' This closes the slab from the last sub-point's right face (or the span start
                ' when there are no sub-points) to XN, using the same three cases as above.
                If Span_List(ia).C_Slab.A_Left.C_Cf = 0 Then
                    Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.B_Hf, XN, Y_beam_T - Span_List(ia).C_Slab.A_Left.B_Hf, "LA.DUT")
                ElseIf Y_beam_T - (Span_List(ia).C_Slab.A_Left.B_Hf + Span_List(ia).C_Slab.A_Left.C_Cf) = Y_beam_B Then
                    Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, XN, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, "LA.DUT")
                Else
                    Add_Line(X0, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, XN, Y_beam_T - Span_List(ia).C_Slab.A_Left.C_Cf, "LA.DUT")
                    Add_Line(X0, Y_beam_T - (Span_List(ia).C_Slab.A_Left.C_Cf + Span_List(ia).C_Slab.A_Left.B_Hf), XN, Y_beam_T - (Span_List(ia).C_Slab.A_Left.C_Cf + Span_List(ia).C_Slab.A_Left.B_Hf), "LA.DUT")
                End If
            End If

            '------------Draw Column on beam--------------
            For i2 = 1 To Span_List(ia).D_SubPoint_Num

                ' X0 is reused here as this sub-point's axis position.
                Dim Data_Temp As SubPoint_Info = SubPoint_List(ia, i2)
                ''----------draw ZAC col line---------------
                X0 = Xo + (X_Node(ia - 1) + SubPoint_List(ia, i2).B_X)

                ' The axis line runs from SYS_DB_H1 above Max_Y down to twice SYS_Bar_Ao1 below
                ' the beam bottom.
                Add_Line(X0, Max_Y + SYS_DB_H1, X0, Y_beam_B - 2 * SYS_Bar_Ao1, "LA.TRUC")

                ''THEP GIA CUONG

                If (Data_Temp.D_Has_Typical And Data_Temp.E_Typical_Type = SubPoint_Info.EType_Enum.Type_ST1 Or Data_Temp.A_Type = SubPoint_Info.Type_Enum.Wall) Then

                    ' And binds tighter than Or, so an outline is drawn for a typical ST1
                    ' sub-point or for any wall. The outline is the section's faces widened by
                    ' SYS_Bar_Ao1, and the beam's top and bottom pushed out by the same amount.
                    Dim Tbar_X1 As Decimal = (X0 - SubPoint_List(ia, i2).C_Section.C_Dx) - SYS_Bar_Ao1
                    Dim Tbar_X2 As Decimal = (X0 - (SubPoint_List(ia, i2).C_Section.C_Dx - SubPoint_List(ia, i2).C_Section.A_B)) + SYS_Bar_Ao1
                    Dim Tbar_Y1 As Decimal = Yo + Span_List(ia).B_Section.D_Dy + SYS_Bar_Ao1
                    Dim Tbar_Y2 As Decimal = (Yo + (Span_List(ia).B_Section.D_Dy - Span_List(ia).B_Section.B_H)) - SYS_Bar_Ao1

                    'vieVe hinh chu nhat
                    Add_Line(Tbar_X1 + 50, Tbar_Y1, Tbar_X2 - 50, Tbar_Y1, "LA.DUT")
                    ' Straight edges stop 50 short of each corner, leaving room for the corner
                    ' arcs.
                    Add_Line(Tbar_X2, Tbar_Y1 - 50, Tbar_X2, Tbar_Y2 + 50, "LA.DUT")
                    Add_Line(Tbar_X1 + 50, Tbar_Y2, Tbar_X2 - 50, Tbar_Y2, "LA.DUT")
                    Add_Line(Tbar_X1, Tbar_Y1 - 50, Tbar_X1, Tbar_Y2 + 50, "LA.DUT")


                    ' Arc centres sit 50 inside each corner, sweeping 90-180 top-left, 0-90
                    ' top-right, 270-360 bottom-right and 180-270 bottom-left, so they join the
                    ' shortened edges.
                    Add_Arc(Tbar_X1 + 50, Tbar_Y1 - 50, 50, 90, 180, "LA.DUT")
                    Add_Arc(Tbar_X2 - 50, Tbar_Y1 - 50, 50, 0, 90, "LA.DUT")
                    Add_Arc(Tbar_X2 - 50, Tbar_Y2 + 50, 50, 270, 360, "LA.DUT")
                    Add_Arc(Tbar_X1 + 50, Tbar_Y2 + 50, 50, 180, 270, "LA.DUT")

                    'ghi chú
                    Dim List_point = New ArrayList()

                    ' The leader starts on the outline's bottom edge, SYS_Bar_Ao1 left of the
                    ' axis. It drops by SYS_DB_H6 minus SYS_Bar_Ao1 while moving left by half
                    ' that, then runs left by 12 small text heights.
                    List_point.Add(New Autodesk.AutoCAD.Geometry.Point2d(Convert.ToDouble((X0 - SYS_Bar_Ao1)), Convert.ToDouble(Tbar_Y2)))
                    List_point.Add(New Autodesk.AutoCAD.Geometry.Point2d(Convert.ToDouble(X0 - SYS_Bar_Ao1) - 0.5 * Convert.ToDouble(SYS_DB_H6 - SYS_Bar_Ao1), Convert.ToDouble(Tbar_Y2 - SYS_DB_H6 + SYS_Bar_Ao1)))
                    List_point.Add(New Autodesk.AutoCAD.Geometry.Point2d(Convert.ToDouble(X0 - SYS_Bar_Ao1) - 0.5 * Convert.ToDouble(SYS_DB_H6 - SYS_Bar_Ao1) - Convert.ToDouble(12 * SYS_D_TextH_SM), Convert.ToDouble(Tbar_Y2 - SYS_DB_H6 + SYS_Bar_Ao1)))

                    Add_PLine(List_point, "LA.KHAC")

                    Dim Note As String = "XEM CHI TIẾT GIA CƯỜNG"

                    ' Walls get a different note from typical sub-points.
                    If SubPoint_List(ia, i2).A_Type = SubPoint_Info.Type_Enum.Wall Then Note = "THÉP CHỜ TRỤ, XEM KC-"
                    ' The text starts at the leader's far end, raised 0.32 text heights so it sits
                    ' on the horizontal leg.
                    Add_Text_L_SMText_With_WF(
                        X0 - SYS_Bar_Ao1 - 0.5 * Convert.ToDouble(SYS_DB_H6 - SYS_Bar_Ao1) - Convert.ToDouble(12 * SYS_D_TextH_SM),
                        (Tbar_Y2 - SYS_DB_H6 + SYS_Bar_Ao1) + 0.32 * Convert.ToDouble(SYS_D_TextH_SM), Note, 0.65D)

                    If SubPoint_List(ia, i2).A_Type = SubPoint_Info.Type_Enum.Wall Then
                        Add_Line(Tbar_X1 + 30, Y_beam_T, Tbar_X1 + 30, Y_beam_T + SYS_DB_H2, "LA.BT")
                        Add_Line(Tbar_X2 - 30, Y_beam_T, Tbar_X2 - 30, Y_beam_T + SYS_DB_H2, "LA.BT")
                        Add_BreakLineX(Tbar_X1 + 30, Tbar_X2 - 30, Y_beam_T + SYS_DB_H2)
                    End If
                End If
            Next

        Next

    End Sub
#End Region

#End Region
End Module
