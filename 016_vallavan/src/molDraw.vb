' Computes drawing geometry for a row of spans separated by supports: the vertical extent of the
' view and the horizontal positions of support faces and spans. X_Node adds span lengths to place
' each support, XL_Node and XR_Node shift that by the support's section, and X_ClearSpan and
' Get_Span_ID_by_X build on those faces. Get_Y_Limit writes the module-level Max_Y and Min_Y.
' Spans are read from index 1 and supports from index 0.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.BoundaryRepresentation

Partial Module molDraw

    Dim Delta_H As Decimal
    Public XData_DAM As String = "DAM_DAM"
    Public XData_COT As String = "COT_COT"
    Public Sub Get_Y_Limit(Yo)

        ' Seed the limits from span 1, whose section top is D_Dy and bottom is D_Dy minus B_H,
        ' then widen them over every span.
        Max_Y = Span_List(1).B_Section.D_Dy
        Min_Y = Span_List(1).B_Section.D_Dy - Span_List(1).B_Section.B_H
        For i = 1 To Span_Num

            If (Max_Y < Span_List(i).B_Section.D_Dy) Then Max_Y = Span_List(i).B_Section.D_Dy
            If (Min_Y > Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H) Then
                Min_Y = Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H
            End If

        Next

        For i = 0 To Span_Num
            ' Only supports of types 3, 4 and 5 widen the vertical range.
            If Support_List(i).A_Type = 3 Or Support_List(i).A_Type = 4 Or Support_List(i).A_Type = 5 Then
                If (Max_Y < Support_List(i).B_Section.D_Dy) Then Max_Y = Support_List(i).B_Section.D_Dy
                If (Min_Y > Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H) Then
                    Min_Y = Support_List(i).B_Section.D_Dy - Support_List(i).B_Section.B_H
                End If
            End If
        Next

        Dim minY_Bar As Decimal = Bar_Main_Top_List(1).F_Shape.E_Y2
        Dim ylt1 As Boolean = False
        For i As Integer = 1 To Bar_Main_Top_Num
            ' A top bar end counts only where E_Y2 or F_Y3 differs from D_Y1, meaning that end is
            ' at a different height.
            If Math.Abs(Bar_Main_Top_List(i).F_Shape.E_Y2 - Bar_Main_Top_List(i).F_Shape.D_Y1) > 0 _
                And minY_Bar > Bar_Main_Top_List(i).F_Shape.E_Y2 Then
                minY_Bar = Bar_Main_Top_List(i).F_Shape.E_Y2
                ylt1 = True
            End If

            If Math.Abs(Bar_Main_Top_List(i).F_Shape.F_Y3 - Bar_Main_Top_List(i).F_Shape.D_Y1) > 0 _
                And minY_Bar > Bar_Main_Top_List(i).F_Shape.F_Y3 Then
                minY_Bar = Bar_Main_Top_List(i).F_Shape.F_Y3
                ylt1 = True

            End If
        Next

        ' Offset the limits by the origin Yo and add margins: SYS_DB_H2 above and SYS_DB_H3 below.
        Max_Y = Yo + Max_Y + SYS_DB_H2
        Min_Y = Yo + Min_Y - SYS_DB_H3
        ' If a bent bar end reaches below the section bottom plus margin, the bottom limit moves
        ' to that end minus two SYS_Bar_Ao1.
        If Min_Y > Yo + minY_Bar And ylt1 Then
            Min_Y = Yo + minY_Bar - 2 * SYS_Bar_Ao1

        End If

    End Sub

    ''' <summary>
    ''' Support 0 sits at x = 0, and support n sits at the sum of spans 1..n. For example, span
    ''' lengths 5 and 6 give X_Node(2) = 11.
    ''' </summary>
    Public Function X_Node(ByVal supID) As Decimal


        If supID = 0 Then
            Return 0
        Else

            Dim temp As Decimal
            temp = 0
            For i = 1 To supID
                temp = temp + Span_List(i).A_Lenght
            Next
            Return temp

        End If

    End Function

    Public Function XR_Node(ByVal iNode) As Decimal

        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5

                ' The right face is node x minus C_Dx plus the width A_B. Type 6 has no width, so
                ' both faces sit on the node.
                Return X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B
            Case 6
                Return X_Node(iNode)
            Case 7
                Return X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B

        End Select

    End Function

    Public Function XL_Node(ByVal iNode) As Decimal

        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5

                Return X_Node(iNode) - Support_List(iNode).B_Section.C_Dx
            Case 6
                Return X_Node(iNode)
            Case 7
                Return X_Node(iNode) - Support_List(iNode).B_Section.C_Dx

        End Select

    End Function

    ''' <summary>
    ''' For example, support 0 with C_Dx 0.2 and A_B 0.4 has its right face at 0.2. A 5 m span 1
    ''' with C_Dx 0.2 puts the left face of support 1 at 4.8, giving a clear span of 4.6.
    ''' </summary>
    Public Function X_ClearSpan(ByVal sID) As Decimal

        If sID <= 0 Then
            Return 0

        Else

            Return XL_Node(sID) - XR_Node(sID - 1)

        End If
    End Function

    ''' <summary>
    ''' The range runs from just past the left support's node or right face, whichever is smaller,
    ''' up to and including the right support's node or left face, whichever is larger. If no span
    ''' matches, 0 is returned.
    ''' </summary>
    Public Function Get_Span_ID_by_X(ByVal X As Decimal) As Integer
        For i As Integer = 1 To Span_Num
            If Math.Min(X_Node(i - 1), XR_Node(i - 1)) < X And Math.Max(X_Node(i), XL_Node(i)) >= X Then
                Return i

            End If
        Next
    End Function

End Module
