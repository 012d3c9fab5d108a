' Draws the top bar group of one section on the plan drawing, but only when that group's bar count
' is positive. The section width, the drawing scale and the bar radius give an inset span X1..X2
' and a bar row Y2. The capacity entry picked by tBarCapa_ID sets the bar spacing, and the ID
' itself selects which positions get leader nodes and how far a horizontal leader runs. Last come
' the count and diameter text and one label per A_Label entry, stepping leftward from a column
' outside the section. Scale, text height, the Bar_Capacity table and the LA_KHAC layer are
' module-wide state.
Imports sxcad.Excel
Imports Newtonsoft.Json
Imports System.Net.NetworkInformation
Imports Microsoft.Office.Interop
Imports IApplication = Microsoft.Office.Interop.Excel.Application

Imports System.Net.WebRequestMethods
Imports System.Management


Imports System.Runtime.CompilerServices
Imports Microsoft.Win32
Imports System.Windows
Imports System.Data.OleDb

Imports File = System.IO.File
Imports Path = System.IO.Path
Imports FileInfo = System.IO.FileInfo
Imports Newtonsoft

Partial Module molDraw

    'Draw Section info with plan layer
    Public Sub Draw_Section_Bar_M_Top(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tSection As molSYS_TYPE.Section_Info, ByVal tBar As molSYS_TYPE.Section_Bar_Info, ByVal tBarCapa_ID As Integer)
        ''Init variable 
        Dim kc1 As Decimal = 15 * SYS_Draw_Scale / 25
        ' kc1 and BanKinh both scale linearly with SYS_Draw_Scale / 25, so at a scale of 25 kc1 is
        ' 15 and BanKinh equals SYS_Bar_Ao. Their sum is the inset from each section edge to a bar
        ' centre, used for X1, X2 and Y2.
        Dim BanKinh As Decimal = SYS_Bar_Ao * SYS_Draw_Scale / 25


        ' c is the section width A_B in drawing units. Xo acts as the section's centre line, since
        ' X1 and X2 are taken from Xo minus and plus c / 2.
        Dim c As Decimal = tSection.A_B * SYS_Draw_Scale_factor
        Dim h As Decimal = tSection.B_H * SYS_Draw_Scale_factor

        ' Only the top group's B_MBar is read. Its C_Quantity gates all drawing, B_Fi feeds the
        ' diameter text and A_Label supplies the labels written at the end.
        Dim mBar As molSYS_TYPE.Bar_Info = tBar.A_Top.B_MBar


        ' X1 and X2 are the first and last bar centres: the section edges pulled inward by kc1 +
        ' BanKinh. Example: Xo = 0, c = 300, kc1 = 15 and BanKinh = 10 give X1 = -125 and X2 =
        ' 125.
        Dim X1 As Decimal = Xo - c / 2 + kc1 + BanKinh
        Dim X2 As Decimal = Xo + c / 2 - kc1 - BanKinh
        ' Y2 applies the same inset downward from Yo, so the bar row sits kc1 + BanKinh below Yo;
        ' with the numbers above that is Yo - 25.
        Dim Y2 As Decimal = Yo - kc1 - BanKinh
        ' h_TextChu_SM_so is the rise from the bar row to the leader line and the count text: the
        ' inset plus 3.2 text heights. With an inset of 25 and SYS_D_TextH_SM = 2.5 it is 25 + 8 =
        ' 33.
        Dim h_TextChu_SM_so As Decimal = (kc1 + BanKinh) + 3.2 * SYS_D_TextH_SM
        ' X_label lies 7 text heights left of the section's left edge. The leader line starts
        ' here, the count text sits 0.4 text heights to its right, and the labels step leftward
        ' from it; with the example numbers it is -150 - 17.5 = -167.5.
        Dim X_label As Decimal = Xo - c / 2 - 7 * SYS_D_TextH_SM

        '==============================================================================
        'Ve thep chiu moment duong
        '==============================================================================
        Dim mBarCapa As molSYS_TYPE.Bar_Capacity_Info = Bar_Capacity(tBarCapa_ID)
        ' mLop is the number of bar positions in the chosen capacity entry. It alone sets the
        ' spacing mKc, while the Select below branches on tBarCapa_ID directly.
        Dim mLop As Integer = mBarCapa.A_Capacity
        Dim mKc As Decimal = 0
        Dim Y_label As Decimal
        ' mKc is the even gap between bar centres across X1..X2. With one position or fewer it
        ' stays 0, so the division by mLop - 1 never runs with a zero divisor. With X1 = -125, X2
        ' = 125 and mLop = 6 it is 250 / 5 = 50.
        If mLop > 1 Then mKc = (X2 - X1) / (mLop - 1)

        ' A zero or negative count skips everything, including the count text and the labels.
        If mBar.C_Quantity > 0 Then
            ' In every case below the node indexes start at 2 and end at the last argument minus
            ' 1, and the leader runs to X1 + k * mKc with k equal to that last argument minus 2.
            ' An ID outside 1 to 20 matches no case, so no nodes or leader are drawn, but the
            ' count text and labels still are.
            Select Case tBarCapa_ID
                Case 1
                    ' Case 1 marks only position 2 with last argument 3, so its leader multiplier
                    ' is 1.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 3)
                    ' The leader ends half of |h_TextChu_SM_so| short of the node's x. With mKc =
                    ' 50 and h_TextChu_SM_so = 33 it ends at X1 + 50 - 16.5 = X1 + 33.5, which is
                    ' -91.5 when X1 = -125.
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                ' IDs 2 and 3 share one branch: positions 2 and 3 with last argument 4, and leader
                ' multiplier 2.
                Case 2, 3
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 4)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 4)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 2 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 4
                    ' Case 4 marks every index from 2 to 4 with last argument 5.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 5)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 5)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 5)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 3 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                ' Case 5 passes the same last argument 5 as case 4 but marks positions 2 and 4
                ' only, skipping 3. Its leader multiplier stays 3.
                Case 5
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 5)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 5)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 3 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 6
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 6)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 6)
                    ' With mKc = 50 this leader ends at X1 + 200 less half of |h_TextChu_SM_so|.
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 4 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 7
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 7)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 7)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 7)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 5 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 8
                    ' Here the last argument no longer equals the ID: case 8 passes 9, case 9
                    ' passes 10 and case 10 passes 8. The leader multipliers are therefore 7, 8
                    ' and 6.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 9)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 9)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 9)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 9)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 9)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 7 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 9
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 10)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 10)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 10)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 10)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 10)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 10)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 8 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 10
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 8)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 8)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 8)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 8)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 6 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 11
                    ' From case 11 through 20 the last argument equals the ID again and the
                    ' multiplier is the ID minus 2. The positions skipped between 2 and ID - 1
                    ' differ from case to case; case 11 skips 4 and 8.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 11)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 11)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 9 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 12
                    ' Case 12 skips positions 5 and 8.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 12)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 12)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 10 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 13
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 13)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 13)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 11 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 14
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 14)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 14)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 12 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 15
                    ' Case 15 skips only positions 6 and 10, marking eleven nodes.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 15)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 14, 15)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 13 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 16
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 14, 16)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 15, 16)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 14 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 17
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 7, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 14, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 15, 17)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 16, 17)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 15 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 18
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 14, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 15, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 16, 18)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 17, 18)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 16 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 19
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 14, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 15, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 16, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 17, 19)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 18, 19)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 17 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
                Case 20
                    ' Case 20 skips positions 7 and 14, marking sixteen nodes, and its leader
                    ' multiplier is 18.
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 2, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 3, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 4, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 5, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 6, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 8, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 9, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 10, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 11, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 12, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 13, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 15, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 16, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 17, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 18, 20)
                    Call Add_SNode_by_ID_with_Line(X1, X2, Y2, h_TextChu_SM_so, 19, 20)
                    Call Add_Line(X_label, Y2 + h_TextChu_SM_so, X1 + 18 * mKc - 0.5 * Math.Abs(h_TextChu_SM_so), Y2 + h_TextChu_SM_so, LA_KHAC)
            End Select

            'Date chu thich
            Call Add_Text_L_SMText(X_label + 0.4 * SYS_D_TextH_SM, Y2 + h_TextChu_SM_so + 0.32 * SYS_D_TextH_SM, CStr(mBar.C_Quantity) + "%%c" + CStr(mBar.B_Fi))
            ' The count text just written is C_Quantity, then '%%c', then B_Fi; for example 4 and
            ' 20 give 4%%c20. It sits 0.4 text heights right of X_label and 0.32 text heights
            ' above the leader. One label follows per A_Label entry, and an empty list writes
            ' none.
            For i As Integer = 0 To mBar.A_Label.Count - 1
                ' Y_label holds an x position. The first label sits one text height left of
                ' X_label and each next one two text heights further left. With SYS_D_TextH_SM =
                ' 2.5 the labels fall at X_label - 2.5, X_label - 7.5, X_label - 12.5 and so on.
                Y_label = X_label - SYS_D_TextH_SM - i * 2 * SYS_D_TextH_SM
                ' Every label shares the leader line's height, Y2 + h_TextChu_SM_so, so the labels
                ' form one row extending left from the count text.
                Call Add_SoThep(Y_label, Y2 + h_TextChu_SM_so, mBar.A_Label(i))
            Next i

        End If
    End Sub
End Module
