' Helper routines for the column design forms: finding the application and temp folders, listing
' columns on the main form, looking up stories and story groups, and working out a section's
' longitudinal bars. All data comes from the 1-based global arrays in molSYS_VAR, indexed by
' column ID and story group ID, so those arrays and their counts must be loaded before these are
' called. Bar counts follow the same perimeter rule as the extension methods in
' molSYS_TYPE_Extentsions. SNode positions place those bars in section coordinates whose origin is
' the column center.
Imports System.Math
Imports System.Reflection

Namespace Ve_Cot
Module molFunc

#Region " FRM "
    ''' <summary>
    ''' These module fields are read once from FRMS.frmMain when the module is first used.
    ''' </summary>
    Public frmMain As frmMain = FRMS.frmMain

    Public frmColumn_Add As frmColumn_Add = FRMS.frmMain.frmColumn_Add
    Public frmColumn_Detail As frmColumn_Detail = FRMS.frmMain.frmColumn_Detail
    Public frmProject_New As frmProject_New = FRMS.frmMain.frmProject_New
    Public frmStory_Group As frmStory_Group = FRMS.frmMain.frmStory_Group
    Public frmStory_Mod As frmStory_Mod = FRMS.frmMain.frmStory_Mod


#End Region

#Region "FILE PATHs"

    ''' <summary>
    ''' Returns the folder of the running assembly, always ending in a backslash so that file names
    ''' can be appended directly.
    ''' </summary>
    Public Function Return_App_Path() As String
        Dim applicationPath As String
        applicationPath = Assembly.GetExecutingAssembly.Location
        applicationPath = IO.Path.GetDirectoryName(applicationPath)
        If Not Right(applicationPath, 1) = "\" Then
            applicationPath = applicationPath & "\"
        End If
        Return applicationPath
    End Function
    Public Function Return_Temp_Path() As String
        Dim applicationPath As String
        applicationPath = System.IO.Path.GetTempPath
        If Not Right(applicationPath, 1) = "\" Then
            applicationPath = applicationPath & "\"
        End If
        Return applicationPath
    End Function

#End Region

#Region "CHECK"

    ''' <summary>
    ''' Returns True for even numbers: DivRem leaves remainder 0 for 4 and -4, and 1 or -1 for odd
    ''' values.
    ''' </summary>
    Public Function NUMBER_Check_So_Chan(ByVal A As Integer) As Boolean

        Dim q, r As Integer
        q = Math.DivRem(A, 2, r)
        If r = 0 Then Return True Else Return False

    End Function

#End Region

    Public Function Return_As_by_Fi(ByVal Fi As Integer) As Decimal
        ' Gives the area of one round bar of diameter Fi as πFi²/4; Fi = 18 gives about 254.47.
        Dim A As Decimal = PI * Fi ^ 2 / 4
        Return A
    End Function

#Region "Column List of Frm"

    ''' <summary>
    ''' Rebuilds the main form's list with one line per column from
    ''' Data_Column_List(1..Data_Column_Num). It restores the old selection when that index still
    ''' exists.
    ''' </summary>
    Sub Relist_Column_List()
        With frmMain.lstColumn
            Dim id As Integer = .SelectedIndex
            .Items.Clear()
            For i = 1 To Data_Column_Num
                ' The format "0)" prints the quantity followed by a parenthesis, so label C1,
                ' rectangular, quantity 2 gives "Cột: C1 (HCN-Sl:2)".
                .Items.Add("Cột: " & Data_Column_List(i).A_Label.Trim & If(Data_Column_List(i).F_Rectangle, " (HCN-Sl:", " (Tròn-Sl:") & Data_Column_List(i).D_Quantity.ToString("0)"))
            Next
            If id > -1 AndAlso id < Data_Column_Num Then .SelectedIndex = id
        End With
    End Sub

    ''' <summary>
    ''' The loop keeps going after a match, so the last matching item is selected; with no match the
    ''' selection stays as it was.
    ''' </summary>
    Sub FORM_Set_Combo_Select_Item(ByRef cboCombo As ComboBox, ByVal tItem As String)
        If cboCombo.Items.Count = 0 Then Exit Sub

        Dim Max = cboCombo.Items.Count
        For i = 1 To Max
            If cboCombo.Items.Item(i - 1) = tItem Then cboCombo.SelectedIndex = i - 1
        Next


    End Sub


#End Region

#Region "TAng"
    ''' <summary>
    ''' Returns the 1-based index of the first story whose trimmed label equals Story_Name, or 0
    ''' when none matches.
    ''' </summary>
    Function Return_Story_ID_by_Name(ByVal Story_Name As String) As Integer
        For i = 1 To Data_Story_Num
            If Data_Story_List(i).A_Label.Trim = Story_Name Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the first group whose start-to-end story range contains the story. When no group
    ''' does, the function's default value 0 comes back.
    ''' </summary>
    Public Function Return_Story_Group_ID_by_Story_Name(ByVal Story_Name As String) As Integer
        Dim ID_Story = Return_Story_ID_by_Name(Story_Name)
        For i = 1 To Data_Story_Group_Num
            If Data_Story_Group_List(i).A_Story_Start <= ID_Story And Data_Story_Group_List(i).B_Story_End >= ID_Story Then Return i
        Next
    End Function

    Function Return_Story_Group_Name_by_ID(ByVal GStory_ID As Integer) As String
        Dim name As String = "Tầng "
        ' The case is the number of stories in the group: one shows a single label, two join both
        ' labels with a comma, and more show start~ end. For example, stories 2 to 5 give four, so
        ' Case Else applies.
        Select Case Data_Story_Group_List(GStory_ID).B_Story_End - Data_Story_Group_List(GStory_ID).A_Story_Start + 1
            Case 1
                name = name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim
            Case 2
                name = name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & ", " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
            Case Else
                name = name & Data_Story_List(Data_Story_Group_List(GStory_ID).A_Story_Start).A_Label.Trim & "~ " & Data_Story_List(Data_Story_Group_List(GStory_ID).B_Story_End).A_Label.Trim
        End Select

        Return name

    End Function

#End Region

#Region "Xac dinh khoang cach thanh doc cua cot tro cot"

    ''' <summary>
    ''' Only the evenly spread layout (type 1) builds text; the other layouts return an empty
    ''' string.
    ''' </summary>
    Public Function Return_Tong_Hop_So_Luong_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As String
        Dim DCol = Data_Column_List(Col_ID)
        Dim str As String = ""
        With Data_Column_Properties_List(Col_ID, GStory_ID)
            Select Case .C_Bar.A_Kieu_Bo_Tri
                Case 1 '-------------
                    If .C_Bar.D_Fi_Use_Sub = False Then
                        ' The text is the bar count, Chr(216), then the diameter. With a secondary
                        ' diameter, NS1 bars use the main diameter and NS2 bars use the sub
                        ' diameter.
                        str = .C_Bar.G_Tong_So_Luong_Thep(Col_ID) & Chr(216) & .C_Bar.B_Fi_Main
                    Else
                        str = .C_Bar.NS1(Col_ID) & Chr(216) & .C_Bar.B_Fi_Main & " + " &
                               .C_Bar.NS2(Col_ID) & Chr(216) & .C_Bar.C_Fi_Sub
                    End If

                Case 2 '----------------

                Case 3 '----------------

            End Select
        End With

        Return str

    End Function

    Public Function Return_Tong_Hop_Dien_Tich_Thep_Doc(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Decimal

        Dim DCol = Data_Column_List(Col_ID)
        Dim Bar_As As Decimal
        With Data_Column_Properties_List(Col_ID, GStory_ID)
            Select Case .C_Bar.A_Kieu_Bo_Tri
                Case 1 '-------------
                    ' Rectangular sections count perimeter bars with each corner once and split
                    ' them equally between the two diameters; nCx = nCy = 3 gives M = 8 and 4 + 4.
                    ' Circular sections use nCx bars, giving the larger half to the main diameter;
                    ' 7 bars gives 4 + 3.
                    Dim M = 2 * .C_Bar.E_nCx + 2 * .C_Bar.F_nCy - 4
                    Dim ns1 = .C_Bar.E_nCx + .C_Bar.F_nCy - 2
                    Dim ns2 = .C_Bar.E_nCx + .C_Bar.F_nCy - 2
                    If DCol.F_Rectangle = False Then
                        M = .C_Bar.E_nCx
                        ns1 = Int(0.5 * M + 0.5)
                        ns2 = M - ns1
                    End If

                    If .C_Bar.D_Fi_Use_Sub = False Then
                        ' The area is bar count × one bar's area / 100; 8 bars of 18 give 8 ×
                        ' 254.47 / 100 ≈ 20.36.
                        Bar_As =
                            M * Return_As_by_Fi(.C_Bar.B_Fi_Main) / 100
                    Else
                        Bar_As = ns1 * Return_As_by_Fi(.C_Bar.B_Fi_Main) / 100 +
                                ns2 * Return_As_by_Fi(.C_Bar.C_Fi_Sub) / 100
                    End If

                Case 2 '----------------
                Case 3 '----------------
            End Select

        End With

        Return Bar_As
    End Function


    Public Function Return_Draw_General_Model_Col_Max() As Integer
        Return -1
    End Function


    ''' <summary>
    ''' Returns the center of bar SNode_ID in section coordinates, with the origin at the column
    ''' center.
    ''' </summary>
    Public Function Return_SNode_Position_by_ID(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal SNode_ID As Integer, Optional ByVal Ao_1 As Double = 30) As POSITION_INFO

        Dim DCol = Data_Column_List(SYS_Current_Column_ID)
        Return_SNode_Position_by_ID = New POSITION_INFO
        Dim Bar_Ao As Decimal = SYS_DESIGN_Bar_Ao

        If DCol.F_Rectangle Then
            Dim nCx = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
            Dim nCy = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
            Dim Cx = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
            Dim Cy = Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy

            ' With one bar along either side, the spacing below would divide by zero, so the new
            ' POSITION_INFO is returned without its coordinates set.
            If nCx = 1 OrElse nCy = 1 Then GoTo PJ_Return
            ' Bar centers lie on a rectangle set in by SYS_DESIGN_Bar_Ao from each face.
            Dim x1 = -Cx / 2 + Bar_Ao
            Dim x2 = Cx / 2 - Bar_Ao
            Dim y1 = Cy / 2 - Bar_Ao
            Dim y2 = -Cy / 2 + Bar_Ao

            Dim dx As Decimal = (x2 - x1) / (nCx - 1)
            Dim dy As Decimal = (y1 - y2) / (nCy - 1)

            ' IDs walk the perimeter: the +Y side from -X to +X, the +X side downward, the -Y side
            ' back toward -X, then the -X side upward. For Cx = Cy = 300, an inset of 52 and 3
            ' bars per side, bars 1–2 are (-98, 98) and (0, 98), 3–4 are (98, 98) and (98, 0), 5–6
            ' are (98, -98) and (0, -98), and 7–8 are (-98, -98) and (-98, 0).
            If SNode_ID <= nCx - 1 Then
                Return_SNode_Position_by_ID.A_X = x1 + (SNode_ID - 1) * dx
                Return_SNode_Position_by_ID.B_Y = y1
            ElseIf SNode_ID <= nCx + nCy - 2 Then
                Return_SNode_Position_by_ID.A_X = x2
                Return_SNode_Position_by_ID.B_Y = y1 - (SNode_ID - nCx) * dy
            ElseIf SNode_ID <= 2 * nCx + nCy - 3 Then
                Return_SNode_Position_by_ID.A_X = x2 - (SNode_ID - nCx - nCy + 1) * dx
                Return_SNode_Position_by_ID.B_Y = y2
            Else
                Return_SNode_Position_by_ID.A_X = x1
                Return_SNode_Position_by_ID.B_Y = y2 + (SNode_ID - 2 * nCx - nCy + 2) * dy
            End If
        Else
            Dim n = CInt(Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx)
            Dim D = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx)
            ' Circular sections spread n bars evenly on a circle of radius (D − 1.1·Ao_1)/2; D =
            ' 400, n = 8 and Ao_1 = 30 put bar 2 at (0, 183.5).
            Dim a = 2 * PI / n
            Return_SNode_Position_by_ID.A_X = 0.5 * (CDbl(D) - Ao_1 * 1.1) * Cos(CDbl(SNode_ID * a))
            Return_SNode_Position_by_ID.B_Y = 0.5 * (CDbl(D) - Ao_1 * 1.1) * Sin(CDbl(SNode_ID * a))
        End If
PJ_Return:

    End Function

    ''' <summary>
    ''' Returns True when either side has more than four bars.
    ''' </summary>
    Function CHECK_Tiet_Dien_Can_2_Nhom_Thep(ByVal Col_ID As Integer, ByVal GStory_ID As Integer) As Boolean
        With Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
            If .E_nCx <= 4 And .F_nCy <= 4 Then Return False Else Return True

        End With
    End Function
#End Region

#Region "Xac dinh vi tri cac goc cot tro cot"
    ''' <summary>
    ''' Swaps the two values through ByRef Object parameters.
    ''' </summary>
    Sub Trao_Doi_Gia_Tri(ByRef Value1 As Object, ByRef Value2 As Object)
        Dim tValue = Value1

        Value1 = Value2
        Value2 = tValue
    End Sub
#End Region

End Module
End Namespace
