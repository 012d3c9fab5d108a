Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.SqlTypes

Partial Module molDRAW_ORG2

    'Xu ly moi lien he
    'Hàm Add_Column_Section_NoText: Add cột mặt cắt (Vẽ cả thép), ko add text
    Public Sub Add_Column_Section_NoText(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tRow As DataRow, ByVal Ten_MC As Integer)
        '0. Data
        Dim cx As Integer = tRow("cx")
        Dim cy As Integer = tRow("cy")
        Dim x As Integer = tRow("x")
        Dim y As Integer = tRow("y")
        Dim ncx As Integer = tRow("ncx")
        Dim ncy As Integer = tRow("ncy")
        Dim is_single As Integer = tRow("is_single")
        Dim f1 As Integer = tRow("f1")
        Dim sh1 As Integer = tRow("sh1")
        Dim f2 As Integer = tRow("f2")
        Dim sh2 As Integer = tRow("sh2")
        Dim f3 As Integer = tRow("f3")
        Dim a3 As Integer = tRow("a3")
        Dim sh3 As Integer = tRow("sh3")

        ''=====================================================================
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        ' Only the first row of Data_Pilecap_Table is read, so the table must hold at least one
        ' row.
        Dim h_cocot As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
        Dim slck_dai_mong As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim label As String = Data_Pilecap_Table.Rows(0)("label")
        ' Ring count covers h_cocot + h less 200 at a3 spacing, plus one for the first ring; e.g.
        ' h_cocot 500, h 1000, a3 200 gives Int(1300 / 200) + 1 = 7.
        Dim n_thep_vong_mong As Double = Int((h_cocot + h - 200) / a3) + 1
        '1..Vẽ thanh nằm trong mặt cắt:
        AddTH14(Xo - cx / 2, Yo - cy, 0, 0, cx, cy, bv_thep, label, slck_dai_mong, sh3, f3, n_thep_vong_mong, "MIVELIA.MBD.TCT.MB")
        '========================================================================================

        '2...Vẽ thép chờ: 
        '2.1..Số lượng thép chờ: là số số chẵn của chu vi mặt norlazo thép trừ đi 1 chu vi (số chẵn)
        Dim n_thep As Integer = 2 * ncx + 2 * ncy - 4
        If is_single = 0 Then n_thep /= 2

        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        '2,2 Neu chieu dai neo thep chờ lớn hơn 1/2 chiều cao đài thì sẽ neo đến 5d nẳm dưới + lap vẽ lên khỏi đài
        Dim lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        Dim ss As Double
        ' By default the second bar set reaches one lap length higher; e.g. lap_lenght 40, f1 20,
        ' h_cocot 500 gives x1 = 1300 and x2 = 2100.
        Dim x1 = lap_lenght * f1 + h_cocot
        Dim x2 = 2 * lap_lenght * f1 + h_cocot
        ' Without bottom lap both heights start from ht / 2 + h_cocot and differ by (lap_lenght + 10) * f1.
        If lap_at_bottom = False Then
            x1 = ht / 2 - 5 * f1 + h_cocot
            x2 = ht / 2 + (lap_lenght + 5) * f1 + h_cocot
        End If

        ' One position per perimeter bar, with corners counted once; ncx 4 and ncy 3 give 10.
        For i = 1 To 2 * ncx + 2 * ncy - 4
            ' Only -1 counts as single; any other value draws paired bars.
            If is_single = -1 Then ''Nếu là thép chờ đơn
                Dim Coord = Return_Rebar_Coord(Xo - cx / 2, Yo, cx, cy, ncx, ncy, i)
                AddTH6MC(Coord.X, Coord.Y, thep_chan_Cot_MD, h - 150 + x1, label, slck_dai_mong, sh1, f1, 1, 0, "MIVELIA.MBD.TCT.MC")
            Else
                ''Nếu là thép chờ kép
                Dim Coord = Return_Rebar_Coord(Xo - cx / 2, Yo, cx, cy, ncx, ncy, i)
                '2.2...Vẽ thép bên trái
                If Check_So_Chan2(i) = False Then
                    ' Where Check_So_Chan2 is False the first bar set is drawn at x1; elsewhere
                    ' the second set is drawn at x2.
                    AddTH6MC(Coord.X, Coord.Y, thep_chan_Cot_MD, h - 150 + x1, label, slck_dai_mong, sh1, f1, 1, 0, "MIVELIA.MBD.TCT.MC")
                Else
                    '============================================================
                    '2.3...Vẽ thép bên phải
                    AddTH6MC(Coord.X, Coord.Y, thep_chan_Cot_MD, h - 150 + x2, label, slck_dai_mong, sh2, f2, 1, 1, "MIVELIA.MBD.TCT.MC")
                End If

            End If

        Next
    End Sub
    '============================================================================================================
    ' Hàm vẽ dầm theo phương X
    Public Sub Add_Beam_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal, ByVal is_Up As Boolean)
        ' Both edges run 100 units toward the chosen side, and the break line joins their far
        ' ends.
        If is_Up = True Then
            Add_Line2(X1, Y, X1, Y + 100, LA_BT)
            Add_Line2(X2, Y, X2, Y + 100, LA_BT)
            Add_BreakLineX2(X1, X2, Y + 100)
        Else
            Add_Line2(X1, Y, X1, Y - 100, LA_BT)
            Add_Line2(X2, Y, X2, Y - 100, LA_BT)
            Add_BreakLineX2(X1, X2, Y - 100)
        End If
    End Sub
    ' Hàm vẽ dầm theo phương Y
    Public Sub Add_Beam_Y(ByVal X As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal is_Right As Boolean)
        If is_Right = True Then
            Add_Line2(X, Y1, X + 100, Y1, LA_BT)
            Add_Line2(X, Y2, X + 100, Y2, LA_BT)
            Add_BreakLineY2(X + 100, Y1, Y2)
        Else
            Add_Line2(X, Y1, X - 100, Y1, LA_BT)
            Add_Line2(X, Y2, X - 100, Y2, LA_BT)
            Add_BreakLineY2(X - 100, Y1, Y2)
        End If
    End Sub
End Module
