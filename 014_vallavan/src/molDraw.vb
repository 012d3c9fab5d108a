' Computes the layout geometry of a continuous beam from the module-level span, support and
' top-bar lists, and draws a batch of beams in AutoCAD. X_Node adds span lengths to place each
' support; XL_Node and XR_Node move that point by the support's section offset and width;
' X_ClearSpan and Get_Span_ID_by_X are built on those two faces. Get_Y_Limit fills the shared
' Max_Y and Min_Y from section depths and bent top bars. Bar_Capacity and Bar_Mid_Typical_Num are
' fixed lookups. Draw_Beam loops over ID_Array, loads and draws each beam one step lower, then
' places the summary table.
Imports Autodesk.AutoCAD.Geometry

Partial Module molDraw

    ''' <summary>
    ''' Vertical distance that Draw_Beam subtracts from the insertion Y after each beam in ID_Array,
    ''' so that beams stack downward.
    ''' </summary>
    Dim Delta_H As Decimal
    Public XData_DAM As String = "DAM_DAM"
    Public XData_COT As String = "COT_COT"

    ''' <summary>
    ''' Sets the shared Max_Y and Min_Y. Section extents are first gathered relative to the beam
    ''' axis and only then offset by Yo and the margins. Span_List and Bar_Main_Top_List must hold
    ''' an entry at index 1, and Support_List needs entries at indexes 0 through Span_Num.
    ''' </summary>
    Public Sub Get_Y_Limit(ByVal Yo As Object)
        ' Both limits are seeded from span 1. D_Dy is treated as the upper edge of a section and
        ' D_Dy - B_H as its lower edge.
        Max_Y = Span_List(1).B_Section.D_Dy
        Min_Y = Span_List(1).B_Section.D_Dy - Span_List(1).B_Section.B_H
        Dim mTop_Bar_Y As Decimal
        Dim mBent As Boolean

        For i As Integer = 1 To Span_Num
            If Max_Y < Span_List(i).B_Section.D_Dy Then Max_Y = Span_List(i).B_Section.D_Dy
            If Min_Y > Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H Then Min_Y = Span_List(i).B_Section.D_Dy - Span_List(i).B_Section.B_H
        Next

        ' Supports are indexed 0 to Span_Num, one more than the spans. Only the three listed
        ' support types can widen the limits, and every other support type is ignored here.
        For j As Integer = 0 To Span_Num
            If Support_List(j).A_Type = SYS_ID_SUPPORT_TYPE_03_WALL2 Or Support_List(j).A_Type = SYS_ID_SUPPORT_TYPE_04_BEAM Or Support_List(j).A_Type = SYS_ID_SUPPORT_TYPE_05_CONSOLE Then
                If Max_Y < Support_List(j).B_Section.D_Dy Then Max_Y = Support_List(j).B_Section.D_Dy
                If Min_Y > Support_List(j).B_Section.D_Dy - Support_List(j).B_Section.B_H Then Min_Y = Support_List(j).B_Section.D_Dy - Support_List(j).B_Section.B_H
            End If
        Next

        ' The seed is bar 1's E_Y2 whether or not that bar is bent. mBent becomes True only when
        ' some bar has an E_Y2 or F_Y3 that differs from its own D_Y1 and is strictly below the
        ' running minimum.
        mTop_Bar_Y = Bar_Main_Top_List(1).F_Shape.E_Y2
        mBent = False
        For p As Integer = 1 To Bar_Main_Top_Num
            If Math.Abs(Bar_Main_Top_List(p).F_Shape.E_Y2 - Bar_Main_Top_List(p).F_Shape.D_Y1) > 0 And mTop_Bar_Y > Bar_Main_Top_List(p).F_Shape.E_Y2 Then
                mTop_Bar_Y = Bar_Main_Top_List(p).F_Shape.E_Y2
                mBent = True
            End If
            If Math.Abs(Bar_Main_Top_List(p).F_Shape.F_Y3 - Bar_Main_Top_List(p).F_Shape.D_Y1) > 0 And mTop_Bar_Y > Bar_Main_Top_List(p).F_Shape.F_Y3 Then
                mTop_Bar_Y = Bar_Main_Top_List(p).F_Shape.F_Y3
                mBent = True
            End If
        Next

        ' Converts the relative limits to drawing coordinates and adds margins. For example, with
        ' Yo=1000, Max_Y=0, Min_Y=-500, SYS_DB_H2=200 and SYS_DB_H3=300, the limits become
        ' Max_Y=1200 and Min_Y=200.
        Max_Y = Yo + Max_Y + SYS_DB_H2
        Min_Y = Yo + Min_Y - SYS_DB_H3
        ' This branch only runs when a top bar is bent, and it then puts Min_Y two
        ' SYS_Bar_Ao1 below that bar level, made absolute by Yo like the limits.
        If Min_Y > Yo + mTop_Bar_Y And mBent Then Min_Y = Yo + mTop_Bar_Y - 2 * SYS_Bar_Ao1
    End Sub

    ''' <summary>
    ''' Returns the X of support supID measured from support 0 as the sum of span lengths 1 through
    ''' supID. For spans of 3000 and 4500, X_Node(2)=7500. The loop does not run for a negative
    ''' supID, so that case also returns 0.
    ''' </summary>
    Public Function X_Node(ByVal supID As Object) As Decimal
        Dim mX As Decimal
        If supID = 0 Then
            mX = 0
        Else
            Dim mSum As Decimal = 0
            For i As Object = 1 To supID
                mSum = mSum + Span_List(i).A_Lenght
            Next
            mX = mSum
        End If
        Return mX
    End Function

    ''' <summary>
    ''' Right face of a support, found as the node X minus C_Dx plus the section width A_B. Types 1
    ''' to 5 and 7 use this formula, and type 6 falls on the node line. Any other type leaves the
    ''' Decimal default of 0. For example, X=7500, C_Dx=150 and A_B=300 give 7650.
    ''' </summary>
    Public Function XR_Node(ByVal iNode As Object) As Decimal
        Dim mX As Decimal
        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5
                mX = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B
            Case 6
                mX = X_Node(iNode)
            Case 7
                mX = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx + Support_List(iNode).B_Section.A_B
        End Select
        Return mX
    End Function

    ''' <summary>
    ''' Left face of a support, the node X minus C_Dx, and so it pairs with XR_Node. With the same
    ''' numbers, 7500-150 gives 7350. Types other than 1 to 7 return 0.
    ''' </summary>
    Public Function XL_Node(ByVal iNode As Object) As Decimal
        Dim mX As Decimal
        Select Case Support_List(iNode).A_Type
            Case 1, 2, 3, 4, 5
                mX = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx
            Case 6
                mX = X_Node(iNode)
            Case 7
                mX = X_Node(iNode) - Support_List(iNode).B_Section.C_Dx
        End Select
        Return mX
    End Function

    ''' <summary>
    ''' Clear length of span sID, from the right face of support sID-1 to the left face of support
    ''' sID. For example, if XR_Node(0)=150 and XL_Node(1)=2850, the result is 2700. When sID is 0
    ''' or less, the result is 0.
    ''' </summary>
    Public Function X_ClearSpan(ByVal sID As Object) As Decimal
        Dim mX As Decimal
        If sID <= 0 Then
            mX = 0
        Else
            mX = XL_Node(sID) - XR_Node(sID - 1)
        End If
        Return mX
    End Function

    ''' <summary>
    ''' Returns the first span i where X lies above the lesser of support i-1's node and right face,
    ''' and at or below the greater of support i's node and left face. Because the upper bound is
    ''' inclusive, an X on a shared boundary goes to the left span. When no span matches, the
    ''' Integer default 0 is returned.
    ''' </summary>
    Public Function Get_Span_ID_by_X(ByVal X As Decimal) As Integer
        Dim mSpanID As Integer
        For i As Integer = 1 To Span_Num
            If Math.Min(X_Node(i - 1), XR_Node(i - 1)) < X And Math.Max(X_Node(i), XL_Node(i)) >= X Then
                mSpanID = i
                Exit For
            End If
        Next
        Return mSpanID
    End Function

    ''' <summary>
    ''' Builds a fixed table for a capacity ID: A_Capacity plus the bar quantities allowed for each
    ''' main and additional bar group. Every additional group's list starts with 0. An ID outside 0
    ''' to 9 matches no Case and returns empty lists with the default A_Capacity.
    ''' </summary>
    Public Function Bar_Capacity(ByVal BarCapacity_ID As Integer) As molSYS_TYPE.Bar_Capacity_Info
        Dim mCap As molSYS_TYPE.Bar_Capacity_Info
        mCap = New molSYS_TYPE.Bar_Capacity_Info
        With mCap
            .B_Main_Bottom_Quantity = New ArrayList
            .C_Add_Bottom_Loc1_Quantity = New ArrayList
            .D_Add_Bottom_Loc2_Quantity = New ArrayList
            .E_Main_Top_Quantity = New ArrayList
            .F_Add_Top_Loc1_Quantity = New ArrayList
            .G_Add_Top_Loc2_Quantity = New ArrayList
            Select Case BarCapacity_ID
                Case 0
                    .A_Capacity = 1
                    .B_Main_Bottom_Quantity.Add(1)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(1)
                    .E_Main_Top_Quantity.Add(1)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(1)
                Case 1
                    .A_Capacity = 3
                    .B_Main_Bottom_Quantity.Add(2)
                    .B_Main_Bottom_Quantity.Add(3)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(1)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(3)
                    .E_Main_Top_Quantity.Add(2)
                    .E_Main_Top_Quantity.Add(3)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(1)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(3)
                Case 2
                    .A_Capacity = 4
                    .B_Main_Bottom_Quantity.Add(2)
                    .B_Main_Bottom_Quantity.Add(4)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(2)
                    .E_Main_Top_Quantity.Add(4)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                Case 3
                    .A_Capacity = 4
                    .B_Main_Bottom_Quantity.Add(4)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(2)
                    .E_Main_Top_Quantity.Add(4)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                ' For example, ID 4 gives capacity 5, main bottom 4 or 5, additional bottom at
                ' location 1 of 0 or 1, and at location 2 of 0, 2, 4 or 5.
                Case 4
                    .A_Capacity = 5
                    .B_Main_Bottom_Quantity.Add(4)
                    .B_Main_Bottom_Quantity.Add(5)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(1)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .D_Add_Bottom_Loc2_Quantity.Add(5)
                    .E_Main_Top_Quantity.Add(2)
                    .E_Main_Top_Quantity.Add(5)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(3)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                    .G_Add_Top_Loc2_Quantity.Add(5)
                Case 5
                    .A_Capacity = 5
                    .B_Main_Bottom_Quantity.Add(3)
                    .B_Main_Bottom_Quantity.Add(5)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(3)
                    .D_Add_Bottom_Loc2_Quantity.Add(5)
                    .E_Main_Top_Quantity.Add(3)
                    .E_Main_Top_Quantity.Add(5)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(3)
                    .G_Add_Top_Loc2_Quantity.Add(5)
                Case 6
                    .A_Capacity = 6
                    .B_Main_Bottom_Quantity.Add(4)
                    .B_Main_Bottom_Quantity.Add(6)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .D_Add_Bottom_Loc2_Quantity.Add(6)
                    .E_Main_Top_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(6)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                    .G_Add_Top_Loc2_Quantity.Add(6)
                Case 7
                    .A_Capacity = 7
                    .B_Main_Bottom_Quantity.Add(4)
                    .B_Main_Bottom_Quantity.Add(7)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(3)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .D_Add_Bottom_Loc2_Quantity.Add(7)
                    .E_Main_Top_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(7)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(3)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                    .G_Add_Top_Loc2_Quantity.Add(7)
                Case 8
                    .A_Capacity = 9
                    .B_Main_Bottom_Quantity.Add(4)
                    .B_Main_Bottom_Quantity.Add(9)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(5)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .D_Add_Bottom_Loc2_Quantity.Add(9)
                    .E_Main_Top_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(9)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(5)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                    .G_Add_Top_Loc2_Quantity.Add(9)
                Case 9
                    .A_Capacity = 10
                    .B_Main_Bottom_Quantity.Add(4)
                    .B_Main_Bottom_Quantity.Add(10)
                    .C_Add_Bottom_Loc1_Quantity.Add(0)
                    .C_Add_Bottom_Loc1_Quantity.Add(7)
                    .D_Add_Bottom_Loc2_Quantity.Add(0)
                    .D_Add_Bottom_Loc2_Quantity.Add(2)
                    .D_Add_Bottom_Loc2_Quantity.Add(4)
                    .D_Add_Bottom_Loc2_Quantity.Add(10)
                    .E_Main_Top_Quantity.Add(4)
                    .E_Main_Top_Quantity.Add(10)
                    .F_Add_Top_Loc1_Quantity.Add(0)
                    .F_Add_Top_Loc1_Quantity.Add(7)
                    .G_Add_Top_Loc2_Quantity.Add(0)
                    .G_Add_Top_Loc2_Quantity.Add(2)
                    .G_Add_Top_Loc2_Quantity.Add(4)
                    .G_Add_Top_Loc2_Quantity.Add(10)
            End Select
        End With
        Return mCap
    End Function

    ''' <summary>
    ''' Finds the i in 1 to 50 with i*SYS_Bar_Typical_Mid_A &lt; H &lt;=
    ''' (i+1)*SYS_Bar_Typical_Mid_A. With a spacing of 300 and H=800, i=2, because 600 &lt; 800
    ''' &lt;= 900. When H is below 700, or no i fits, the Integer default 0 is returned.
    ''' </summary>
    Public Function Bar_Mid_Typical_Num(ByVal H As Decimal) As Integer
        If H < 700 Then
            Return 0
        Else
            For i As Integer = 1 To 50
                If i * SYS_Bar_Typical_Mid_A < H And (i + 1) * SYS_Bar_Typical_Mid_A >= H Then
                    Return i
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Asks for an insertion point and stops when SYS_GET_OUT is set. Each ID in ID_Array then sets
    ''' General_Info and is loaded either as a full beam or as a section beam. The flag passed to
    ''' the loader is read afterwards to choose between drawing the beam and recording its label as
    ''' a failure.
    ''' </summary>
    Public Sub Draw_Beam()
        Dim mPoint As Point3d

        mPoint = Get_Point("Chọn điểm đặt")
        If SYS_GET_OUT Then Exit Sub
        Dim mX As Decimal = mPoint.X
        Dim mY As Decimal = mPoint.Y

        Dim m_BeamID As molSYS_TYPE.ID_info
        Dim A_Plan_ID, B_Beam_ID As Integer
        Dim ys As Decimal
        Dim mLoadFull, mLoadSection As Boolean

        TK_Num = 0

        Dim mListErr As ArrayList = New ArrayList

        ys = mY
        For i As Integer = 1 To ID_Array.Count
            m_BeamID = ID_Array(i - 1)
            A_Plan_ID = m_BeamID.A_Plan_ID
            B_Beam_ID = m_BeamID.B_Beam_ID
            General_Info = Plan_Beam_List(A_Plan_ID, B_Beam_ID)
            ' F_Full_Beam selects the pair of routines used. Full beams go through
            ' Beam_Full_Open_Ex and Draw_Full_Beam_Ex, and the others go through the section
            ' variants. Both draw at the current ys.
            If Plan_Beam_List(A_Plan_ID, B_Beam_ID).F_Full_Beam Then
                Beam_Full_Open_Ex(A_Plan_ID, B_Beam_ID, mLoadFull)
                If mLoadFull Then
                    Draw_Full_Beam_Ex(mX, ys)
                Else
                    mListErr.Add(Plan_Beam_List(A_Plan_ID, B_Beam_ID).A_Label.Trim())
                End If
            Else
                Beam_Section_Open_Ex(A_Plan_ID, B_Beam_ID, mLoadSection)
                If mLoadSection Then
                    Draw_Section_Beam_Ex(mX, ys)
                Else
                    mListErr.Add(Plan_Beam_List(A_Plan_ID, B_Beam_ID).A_Label.Trim())
                End If
            End If
            ' This runs for failed loads too, so every ID in ID_Array keeps its own vertical slot.
            ' The positions of later beams therefore do not depend on which earlier beams loaded.
            ys = ys - Delta_H

        Next

        ' The summary is drawn once, after all beams, 5000 units to the left of the picked point
        ' and at its original Y.
        Draw_Thong_Ke(New Point3d(mX - 5000, mY, 0))

        ' The labels that failed to load are trimmed and joined, each followed by a comma, into a
        ' single information message. No message is shown when every beam loaded.
        If mListErr.Count > 0 Then
            Dim mstrData As String = "Không đọc được các dầm sau: "
            For m_Count As Integer = 1 To mListErr.Count
                mstrData = mstrData & mListErr(m_Count - 1) & ","
            Next
            MsgBox(mstrData, vbInformation, "Thông báo!")
        End If


    End Sub

End Module
