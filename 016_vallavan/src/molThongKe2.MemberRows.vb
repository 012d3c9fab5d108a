' Builds the schedule for one block of rows in TK_List2 and totals the steel mass of the block. A
' block starts with a header row at CK_ID, and that row's E_SL acts as a multiplier for the whole
' block. The GET_CK_SLTK(CK_ID) member rows follow the header. Draw_TK_Unit walks these rows from
' top to bottom and passes each shape type to its Add_TK_Type handler at a stacked row position.
' It also groups bar mass by diameter and moves the caller's insertion point below the block, so
' blocks can be drawn one after another. Tinh_Tong_Khoi_Luong_Thep_Dai_Mong reads the same block
' but sums only the rows whose symbol is 2.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing 'Add new for AutoCAD 2013

Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.GraphicsInterface


Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Collection
Imports System.Windows.Documents
Imports System.Windows
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Controls
Imports ExcelDataReader


Imports System.Xml.Serialization
Imports CanTuong


Imports System.Math
Imports System.DateTime
Imports System.Reflection


Imports Microsoft.Win32

Imports Newtonsoft.Json
Imports ETABSv1
Imports Autodesk.AutoCAD.Internal.PropertyInspector.DynamicPropertyInspectorCustomData


Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Windows.Data


Partial Module molThongKe2
    ''' <summary>
    ''' Vertical spacing in drawing units for one schedule row; shape types 29, 37 and 40 take two
    ''' rows each.
    ''' </summary>
    Public Const SYS_TK_ROW_HEIGHT As Integer = 90
    ''' <summary>
    ''' One schedule row: a symbol, a 20-character name, a shape type, a diameter, a quantity, up to
    ''' seven segment lengths and the M, R, D and H shape parameters, all stored as integers. In a
    ''' header row, D_Fi and E_SL describe the whole block.
    ''' </summary>
    Structure Thong_Ke_Info
        Dim A_Symbol As Integer
        <VBFixedString(20)> Dim B_Name As String
        Dim C_Type As Integer
        Dim D_Fi As Integer
        Dim E_SL As Integer
        Dim F_L1 As Integer
        Dim G_L2 As Integer
        Dim H_L3 As Integer
        Dim I_L4 As Integer
        Dim J_L5 As Integer
        Dim K_L6 As Integer
        Dim L_L7 As Integer
        Dim M_M As Integer
        Dim N_R As Integer
        Dim P_D As Integer
        Dim Q_H As Integer
    End Structure
    ''' <summary>
    ''' Current_Point is both the input (the top of the block) and the output (the next free point
    ''' below it). The returned list is passed to every shape handler for this block. When the block
    ''' has no member rows, the function returns an empty list and leaves Current_Point unchanged.
    ''' </summary>
    Public Function Draw_TK_Unit(CK_ID As Integer, ByRef Current_Point As Point3d) As List(Of Mat_Bang_Dam.SteelInfor)
        Dim TK_List_Info As New List(Of Mat_Bang_Dam.SteelInfor)
        Dim CK_SL_TK As Integer = GET_CK_SLTK(CK_ID)
        Dim X_Point As Decimal
        Dim Y_Point As Decimal
        Dim Y_Point_0 As Decimal
        Dim DUONG_KINH_GOC As Decimal
        Dim SUM_XUAT_HIEN As Integer
        Dim MANG_FI_XH(10) As Integer
        Dim MANG_M_XH(10) As Decimal
        Dim SL_FI_XH As Integer
        Dim SL_LOAI_THEP As Integer
        ' Running count of row slots used so far, including the current row.
        Dim dk_vt_lap_lai As Integer = 0
        If CK_SL_TK = 0 Then Return TK_List_Info
        X_Point = Current_Point.X
        Y_Point = Current_Point.Y
        Y_Point_0 = Y_Point
        DUONG_KINH_GOC = TK_List2(CK_ID).D_Fi / 1000
        For i As Integer = 1 To CK_SL_TK
            With TK_List2(CK_ID + i)
                Dim Name As String = .B_Name
                Dim TYPE As Integer = .C_Type
                Dim FI As Integer = .D_Fi
                Dim SL As Integer = .E_SL
                Dim L1 As Integer = .F_L1
                Dim L2 As Integer = .G_L2
                Dim L3 As Integer = .H_L3
                Dim L4 As Integer = .I_L4
                Dim L5 As Integer = .J_L5
                Dim L6 As Integer = .K_L6
                Dim L7 As Integer = .L_L7
                Dim M As Integer = .M_M
                Dim R As Integer = .N_R
                Dim D As Integer = .P_D
                Dim H As Integer = .Q_H
                ' Block multiplier taken from the header row, passed to each handler together with
                ' the row's own quantity.
                Dim CK_SL As Integer = TK_List2(CK_ID).E_SL

                ' Y is computed after the increment, so a double-height type sits at the lower of
                ' its two slots. For example, types 1, 29 and 5 in that order land at Y0-90,
                ' Y0-270 and Y0-360.
                Select Case TYPE
                    Case 29, 37, 40
                        dk_vt_lap_lai += 2
                    Case Else
                        dk_vt_lap_lai += 1
                End Select
                Y_Point = Y_Point_0 - dk_vt_lap_lai * SYS_TK_ROW_HEIGHT
                If i < CK_SL_TK Then
                Else

                End If
                ' Each handler receives a point 150 units to the right of the block's X. Types
                ' with empty cases draw nothing but still use a row slot and still add to the mass
                ' totals below.
                Select Case TYPE
                    Case 1 '30/4     '|——————|——–|——————–|       các thép Ø10 với hình dạng giống hình này.
                        Add_TK_Type1_Ex(X_Point + 150, Y_Point, Name.Trim, L2, FI, SL, CK_SL, TK_List_Info)
                    Case 3 '30/4    '                           —#
                        Add_TK_Type3_Ex(X_Point + 150, Y_Point, Name.Trim, L2, M, FI, SL, CK_SL, TK_List_Info)
                    Case 5 '30/4   '———————|————–|
                        Add_TK_Type5_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, FI, SL, CK_SL, TK_List_Info)
                    Case 8 '30/4    
                        Add_TK_Type8_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 12 '30/4      '                  4.20
                        Add_TK_Type12_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, M, FI, SL, CK_SL, TK_List_Info)
                    Case 13 '30/4      '                  5.20
                        Add_TK_Type13_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, M, FI, SL, CK_SL, TK_List_Info)
                    Case 15 '30/4   
                        Add_TK_Type15_Ex(X_Point + 150, Y_Point, Name.Trim, D, M, FI, SL, CK_SL, TK_List_Info)
                    Case 16 '30/4      '                  3.43
                        Add_TK_Type16_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 17 '30/4      
                        Add_TK_Type17_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, FI, SL, CK_SL, TK_List_Info)
                    Case 20 '30/4
                        Add_TK_Type20_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 21 '30/4
                        Add_TK_Type21_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, L4, L5, FI, SL, CK_SL, TK_List_Info)
                    Case 23 '30/4
                        Add_TK_Type23_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, L4, FI, SL, CK_SL, TK_List_Info)
                    Case 24 '30/4
                        Add_TK_Type24_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, L4, FI, SL, CK_SL, TK_List_Info)
                    Case 27 '3.46
                        Add_TK_Type27_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 29 'DUAL
                        Add_TK_Type29_Ex(X_Point + 150, Y_Point, Name.Trim, L1, M, H, FI, SL, CK_SL, TK_List_Info)
                    Case 37 'DUAL
                        Add_TK_Type37_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 38 'DUAL
                        Add_TK_Type38_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, L3, FI, SL, CK_SL, TK_List_Info)
                    Case 40 'NORMAL
                        Add_TK_Type40_Ex(X_Point + 150, Y_Point, Name.Trim, L1, L2, R, FI, SL, CK_SL, TK_List_Info)
                    Case 2
                    Case 4
                    Case 6
                    Case 7
                    Case 9
                    Case 10
                    Case 11
                    Case 14
                    Case 18
                    Case 19
                    Case 22
                    Case 25
                    Case 26
                    Case 28
                    Case 39

                End Select

                ' The row's length is adjusted for its diameter, multiplied by Fi_To_Mass, divided
                ' by 1000, and then multiplied by the row quantity and the header multiplier.
                ' Example: an adjusted length of 2000, Fi_To_Mass of 0.617, a row quantity of 4
                ' and a header quantity of 3 give 2000*0.617/1000*4*3 = 14.808.
                Dim LL As Decimal = Get_TK_TL(CK_ID + i)
                LL = Hieu_Chinh_Chieu_Dai(LL, FI)
                Dim M1 As Decimal = (LL * Fi_To_Mass(FI) / 1000 * TK_List2(CK_ID + i).E_SL) * TK_List2(CK_ID).E_SL

                ' Groups mass by diameter in the order each diameter is first seen. Slot 0 of both
                ' arrays is never used, so the first new diameter goes into slot 1, and
                ' SUM_XUAT_HIEN counts the filled slots.
                Dim bln_found As Boolean = False
                For i1 As Integer = 1 To SUM_XUAT_HIEN
                    If FI = MANG_FI_XH(i1) Then
                        MANG_M_XH(i1) += M1
                        bln_found = True
                        Exit For
                    End If
                Next
                If bln_found = False Then
                    SUM_XUAT_HIEN += 1
                    MANG_FI_XH(SUM_XUAT_HIEN) = FI
                    MANG_M_XH(SUM_XUAT_HIEN) = M1
                End If
            End With

        Next
        ' Exchange sort that puts the diameters in ascending order; each mass moves with its
        ' diameter, so the pairs stay matched. Example: diameters 16, 10, 12 become 10, 12, 16.
        For i As Integer = 1 To SUM_XUAT_HIEN - 1
            For i1 As Integer = i + 1 To SUM_XUAT_HIEN
                If (MANG_FI_XH(i) > MANG_FI_XH(i1)) Then
                    Dim tg1 As Integer = MANG_FI_XH(i)
                    Dim tg2 As Decimal = MANG_M_XH(i)
                    MANG_FI_XH(i) = MANG_FI_XH(i1)
                    MANG_M_XH(i) = MANG_M_XH(i1)
                    MANG_FI_XH(i1) = tg1
                    MANG_M_XH(i1) = tg2
                End If
            Next
        Next
        ' Each label reads %%c, then the diameter, then the mass rounded to two decimals; %%c is
        ' AutoCAD's text code for the diameter sign. With six or more diameters, the labels are
        ' built in two passes: the first five, then the rest.
        If SUM_XUAT_HIEN < 6 Then
            For i As Integer = 1 To SUM_XUAT_HIEN
                Dim str As String = "%%c" & MANG_FI_XH(i).ToString.Trim & ": " & System.Math.Round(MANG_M_XH(i), 2).ToString.Trim
            Next
        Else
            For i As Integer = 1 To 5
                Dim str As String = "%%c" & MANG_FI_XH(i).ToString.Trim & ": " & System.Math.Round(MANG_M_XH(i), 2).ToString.Trim
            Next
            For i As Integer = 1 To SUM_XUAT_HIEN - 5
                Dim str As String = "%%c" & MANG_FI_XH(i + 5).ToString.Trim & ": " & System.Math.Round(MANG_M_XH(i + 5), 2).ToString.Trim
            Next
        End If
        ' Leaves one empty row height below the last row, then returns the new point through the
        ' ByRef argument with X unchanged.
        Y_Point -= 90
        Current_Point = New Point3d(X_Point, Y_Point, 0)
        Return TK_List_Info
    End Function

    ''' <summary>
    ''' Totals the mass of the rows whose A_Symbol is 2, using only each row's own quantity. Unlike
    ''' Draw_TK_Unit, it does not apply the header multiplier. Returns 0 for a block with no member
    ''' rows.
    ''' </summary>
    Public Function Tinh_Tong_Khoi_Luong_Thep_Dai_Mong(CK_ID As Integer) As Decimal
        Dim Ket_Qua As Decimal = 0
        Dim CK_SL_TK As Integer = GET_CK_SLTK(CK_ID)
        If CK_SL_TK = 0 Then Return 0 'khong co bang thong ke
        Dim MANG_FI_XH(10) As Integer
        Dim MANG_M_XH(10) As Decimal
        Dim SL_FI_XH As Integer = 0
        ' Member rows sit at the indices directly after the header, from CK_ID+1 through
        ' CK_ID+CK_SL_TK.
        For i As Integer = CK_ID + 1 To CK_ID + CK_SL_TK
            Dim SYM As Integer = TK_List2(i).A_Symbol
            If SYM = 2 Then
                With TK_List2(i)
                    Dim FI As Integer = .D_Fi
                    Dim SL As Integer = .E_SL
                    Dim CK_SL As Integer = 1
                    Dim L As Decimal = Get_TK_TL(i)
                    L = Hieu_Chinh_Chieu_Dai(L, FI)
                    Dim M As Decimal = (L * Fi_To_Mass(FI) / 1000 * SL) * CK_SL

                    ' Same diameter grouping as in Draw_TK_Unit, filling from slot 1.
                    Dim bln_found As Boolean = False
                    For j As Integer = 1 To SL_FI_XH
                        If FI = MANG_FI_XH(j) Then
                            MANG_M_XH(j) += M
                            bln_found = True
                            Exit For
                        End If
                    Next
                    If bln_found = False Then
                        SL_FI_XH += 1
                        MANG_FI_XH(SL_FI_XH) = FI
                        MANG_M_XH(SL_FI_XH) = M
                    End If
                End With
            End If
        Next
        ' Each diameter's mass is rounded to two decimals before summing, so the result can differ
        ' from rounding the grand total. For example, two groups of 0.004 sum to 0 rather than
        ' 0.01.
        For j As Integer = 1 To SL_FI_XH
            Ket_Qua = Ket_Qua + Round(MANG_M_XH(j), 2)
        Next
        Return Ket_Qua
    End Function

End Module
