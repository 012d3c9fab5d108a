''' <summary>
''' The slab schedule's own readers of TK_List_SAN (Return_Thong_Ke_List fills it): the shared
''' schedule modules read their own lists, so Draw_TK_Unit counts and measures its rows here.
''' </summary>
Partial Module mdlVeSan
    ''' <summary>
    ''' Draws the title, then one table per element row (A_Symbol 1) of TK_List_SAN below it, and
    ''' the table's border lines down to the last row, as molThongKe.Draw_Thong_Ke does for TK_List.
    ''' </summary>
    Public Sub Draw_Thong_Ke_SAN(ByVal insPoint As Autodesk.AutoCAD.Geometry.Point3d)
        Insert_TK_Title(insPoint)
        Dim newPoint As New Autodesk.AutoCAD.Geometry.Point3d(insPoint.X, insPoint.Y - 350, 0)
        For i = 1 To TK_Num_SAN
            If TK_List_SAN(i).A_Symbol = 1 Then Draw_TK_Unit(i, newPoint)
        Next
        For Each dx In {0, 150, 1890}
            Add_Line_SAN(insPoint.X + dx, insPoint.Y - 350, insPoint.X + dx, newPoint.Y, LA_BT())
        Next
    End Sub

    ''' <summary>Counts the bar rows (A_Symbol 2) after element row CK_ID up to the next element row.</summary>
    Private Function GET_CK_SLTK(ByVal CK_ID As Integer) As Integer
        For i = CK_ID + 1 To TK_Num_SAN
            If TK_List_SAN(i).A_Symbol = 1 Then Exit For
            If TK_List_SAN(i).A_Symbol = 2 Then GET_CK_SLTK += 1
        Next
    End Function

    ''' <summary>
    ''' Cut length of bar row TK_ID for the shapes Return_Thong_Ke_List gives (1, 3 and 8), with the
    ''' schedule modules' formulas; other shapes give 0.
    ''' </summary>
    Private Function Get_TK_TL(ByVal TK_ID As Integer) As Double
        With TK_List_SAN(TK_ID)
            Select Case .C_Type
                Case 1 : Return .G_L2
                Case 3 : Return .G_L2 + 2 * .M_M
                Case 8 : Return .F_L1 + .G_L2 + .H_L3
            End Select
        End With
        Return 0
    End Function
End Module
