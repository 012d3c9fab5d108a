' Helpers for a pile-cap design tool hosted in AutoCAD, which fill its main form frmMain1c from
' the shared tables Data_Pilecap_Table, Data_Pile_Table, Data_Column_Table and Data_Rebar_Table.
' The section helpers read the column and pile tables sorted along X or Y. When the section is not
' along X they swap each x/y pair with Trao_Doi_Gia_Tri2, so a single code path serves both
' directions. Return_Rebar_Coord places numbered bars around a rectangular outline. Update_Value
' copies the stored values into the form's controls, using Return_Shape_Text_by_ID,
' Form_Select_Combo_by_Item and Relist_Column_List. The combo texts and table column names must
' therefore match what those helpers expect.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports System.Windows.Forms
Module molFunc2
    ''' <summary>
    ''' Takes the folder of the executing assembly's file and guarantees a trailing backslash, so
    ''' callers can append a file name directly.
    ''' </summary>
    Public Function Return_App_Path2() As String
        Dim assem As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim path As String = assem.Location
        path = System.IO.Path.GetDirectoryName(path)

        ' GetDirectoryName drops the trailing separator except at a drive root, which already ends
        ' in a backslash, so this check adds one without ever doubling it.
        If Right(path, 1) <> "\" Then path = path & "\"
        Return path
    End Function
    ''' <summary>
    ''' Linear scan that selects the first item equal to tItem. If nothing matches, SelectedIndex
    ''' keeps its previous value rather than being cleared.
    ''' </summary>
    Public Sub Form_Select_Combo_by_Item(ByVal cboCombo As Windows.Forms.ComboBox, _
                                        ByVal tItem As String)
        Dim i As Integer
        For i = 0 To cboCombo.Items.Count - 1
            If cboCombo.Items.Item(i) = tItem Then
                cboCombo.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Swaps through Object references. When Integer variables are passed, as the section helpers
    ''' do, VB copies the swapped values back into them after the call.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tri2(ByRef Value1 As Object, ByRef Value2 As Object)
        Dim tValue As Object
        tValue = Value1
        Value1 = Value2
        Value2 = tValue
    End Sub
    ''' <summary>
    ''' Returns True for even values. CInt rounds halves to even, so 2.5 becomes 2 and is reported
    ''' even. DivRem gives a remainder with the dividend's sign, so -3 yields -1 and returns False.
    ''' Non-numeric input throws InvalidCastException.
    ''' </summary>
    Public Function Check_So_Chan2(ByVal tValue As Object) As Boolean
        Dim i As Integer
        Dim kt As Integer
        i = CInt(tValue)
        System.Math.DivRem(i, 2, kt)
        If kt = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rounds to the nearest multiple of 50. Math.Round uses banker's rounding here, so 130 gives
    ''' 2.6, then 3, then 150. 125 gives 2.5, then 2, then 100, while 175 gives 3.5, then 4, then
    ''' 200.
    ''' </summary>
    Public Function Round_502(ByVal A) As Integer
        Dim tg
        tg = Math.Round(A / 50, 0)
        tg = tg * 50
        Round_502 = CInt(tg)
    End Function
    ''' <summary>
    ''' Returns the ids of columns whose widths do not overlap along the section axis, visiting
    ''' columns in ascending coordinate order. Each candidate is compared with every column already
    ''' kept, and it is kept only if it overlaps none of them.
    ''' </summary>
    Public Function Tap_Hop_Cot_Theo_Mat_Cat(ByVal is_X_Secion As Boolean) As ArrayList
        Dim arr_col As New ArrayList
        Dim sort_vec As String
        sort_vec = "x ASC"
        If is_X_Secion = False Then sort_vec = "y ASC"
        Dim vData() As DataRow
        ' An empty filter returns every row, sorted by the chosen coordinate.
        vData = Data_Column_Table.Select("", sort_vec)
        For Each tRow As DataRow In vData
            Dim id As Integer
            Dim cx As Integer
            Dim cy As Integer
            Dim mx As Integer
            Dim my As Integer
            id = tRow.Item("id")
            cx = tRow.Item("cx")
            cy = tRow.Item("cy")
            mx = tRow.Item("x")
            my = tRow.Item("y")

            ' For a Y section the pairs are swapped, so cx and mx hold the Y size and Y coordinate
            ' that the overlap test below uses.
            If is_X_Secion = False Then
                Trao_Doi_Gia_Tri2(cx, cy)
                Trao_Doi_Gia_Tri2(mx, my)

            End If
            Dim isExit As Boolean = False
            For Each tCol As Integer In arr_col
                ' Looks up the kept column again by id. This relies on ids being unique, and ss(0)
                ' throws if the id is absent.
                Dim ss = Data_Column_Table.Select("id=" & tCol)
                Dim tRow1 As DataRow
                tRow1 = ss(0)

                Dim w_cx As Integer
                Dim w_cy As Integer
                Dim w_x As Integer
                Dim w_y As Integer


                w_cx = tRow1.Item("cx")
                w_cy = tRow1.Item("cy")
                w_x = tRow1.Item("x")
                w_y = tRow1.Item("y")

                If is_X_Secion = False Then
                    Trao_Doi_Gia_Tri2(w_cx, w_cy)
                    Trao_Doi_Gia_Tri2(w_x, w_y)

                End If


                ' Overlap is declared when the centre distance is below half the summed widths. A
                ' kept column at x=0 with cx=400 rejects a column at x=300 with cx=400, since 300
                ' < 400. One at x=400 is kept, because touching edges are not strictly less.
                If System.Math.Abs(w_x - mx) < w_cx / 2 + cx / 2 Then
                    isExit = True
                    Exit For
                End If
            Next
            If isExit = False Then
                arr_col.Add(id)
            End If

        Next
        Return arr_col
    End Function
    ''' <summary>
    ''' Returns the distinct pile coordinates along the section axis, not pile ids. Because rows
    ''' arrive sorted, the list comes out ascending.
    ''' </summary>
    Public Function Tap_Hop_Coc_Theo_Mat_Cat(ByVal is_X_Section As Boolean) As ArrayList
        Dim arrPile As New ArrayList
        Dim Sort_Vec As String
        Sort_Vec = "x ASC"

        If is_X_Section = False Then
            Sort_Vec = "y ASC"

        End If
        Dim vData() As DataRow
        vData = Data_Pile_Table.Select("", Sort_Vec)
        Dim tRow As DataRow
        For Each tRow In vData
            Dim mx As Integer

            ' Assigning to an Integer rounds a fractional coordinate, so 999.6 and 1000.4 both
            ' become 1000 and merge into one entry.
            mx = tRow.Item("x")
            If is_X_Section = False Then

                mx = tRow.Item("y")
            End If
            Dim nPile As Integer
            nPile = arrPile.Count
            Dim j As Integer
            Dim isExit As Boolean = False
            ' Checks the new coordinate against every value kept so far. Only exact equality
            ' counts as a duplicate.
            For j = 1 To nPile

                If mx = arrPile.Item(j - 1) Then
                    isExit = True
                    Exit For
                End If
            Next
            If isExit = False Then
                arrPile.Add(mx)

            End If
        Next
        Return arrPile

    End Function
    ''' <summary>
    ''' Returns bar number sID on the outline of a Cx by Cy box whose top-left corner is Xo,Yo, with
    ''' Y decreasing downward. Bars run clockwise from the top-left and total 2*nCx+2*nCy-4. For
    ''' nCx=3 and nCy=3, ids 1-2 lie on the top, 3-4 on the right, 5-6 on the bottom and 7-8 on the
    ''' left. Each side starts at its corner.
    ''' </summary>
    Public Function Return_Rebar_Coord(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal Cx As Decimal, ByVal Cy As Decimal, _
                                       ByVal nCx As Integer, ByVal nCy As Integer, ByVal sID As Integer) As Autodesk.AutoCAD.Geometry.Point2d
        Dim Cover As Double
        ' The inset from every edge is bv_thep() plus 15.
        Cover = bv_thep() + 15
        Dim tx0, tx1, ty0, ty1 As Decimal
        tx0 = Xo + Cover
        tx1 = Xo + Cx - Cover
        ty0 = Yo - Cover
        ty1 = Yo - Cy + Cover
        Dim dCx As Decimal
        Dim dCy As Decimal
        ' The spacing divides by nCx-1 and nCy-1 as Decimal, so a count of 1 throws
        ' DivideByZeroException.
        dCx = (Cx - 2 * Cover) / (nCx - 1)
        dCy = (Cy - 2 * Cover) / (nCy - 1)
        Dim xi As Decimal
        Dim yi As Decimal

        If sID <= nCx - 1 Then   ' Line Top
            xi = tx0 + (sID - 1) * dCx
            yi = ty0
        ElseIf sID <= nCx + nCy - 2 Then   ' Line Right
            xi = tx1
            ' sID=nCx gives ty0, so the right side starts at the top-right corner.
            yi = ty0 - (sID - nCx) * dCy
        ElseIf sID <= 2 * nCx + nCy - 3 Then    ' Line Bot

            xi = tx1 - (sID - nCx - nCy + 1) * dCx
            yi = ty1
        Else                                    ' Line left
            xi = tx0
            ' sID=2*nCx+nCy-2 gives ty1, so the left side starts at the bottom-left corner and
            ' climbs toward the top.
            yi = ty1 + (sID - 2 * nCx - nCy + 2) * dCy

        End If
        Return New Autodesk.AutoCAD.Geometry.Point2d(xi, yi)

    End Function
    ''' <summary>
    ''' Codes 1 and 2 map to the two pile-shape labels, and any other code gives an empty string.
    ''' Update_Value uses the result to pick a cboPILE_Section_Type item, so these texts must match
    ''' the combo entries exactly.
    ''' </summary>
    Public Function Return_Shape_Text_by_ID(ByVal Shape_ID As Integer) As String

        Dim tg As String = ""
        Select Case Shape_ID
            Case 1
                tg = "Cọc vuông"
            Case 2
                tg = "Cọc tròn"
        End Select
        Return tg
    End Function
    ''' <summary>
    ''' Inverse of Return_Shape_Text_by_ID. Unrecognised text returns 0.
    ''' </summary>
    Public Function Return_Shape_ID_by_Text(ByVal Shape_Text As String) As Integer

        Dim tg As Integer = 0
        Select Case Shape_Text
            Case "Cọc vuông"
                tg = 1
            Case "Cọc tròn"
                tg = 2

        End Select
        Return tg
    End Function

    ''' <summary>
    ''' Rebuilds lstCOL_col with one line per column row in table order, so list index i corresponds
    ''' to row i. For example, Cx=400, Cy=600, x=0 and y=1500 produce [400], [600], [0] and [1500]
    ''' separated by tabs.
    ''' </summary>
    Public Sub Relist_Column_List()

        frmMain1c.lstCOL_col.Items.Clear()

        For Each tRow As DataRow In Data_Column_Table.Rows
            Dim Cx As Integer
            Dim Cy As Integer
            Dim x As Integer
            Dim y As Integer
            Dim text As String
            Cx = tRow.Item("Cx")
            Cy = tRow.Item("Cy")
            x = tRow.Item("x")
            y = tRow.Item("y")
            text = "[" & Cx & "]" & vbTab & "[" & Cy & "]" & vbTab & "[" & x & "]" & vbTab & "[" & y & "]"
            frmMain1c.lstCOL_col.Items.Add(text)
        Next

    End Sub
    ''' <summary>
    ''' Loads row 0 of Data_Pilecap_Table and Data_Rebar_Table, plus every pile row, into frmMain1c.
    ''' It stops at once when the pile-cap table is empty.
    ''' </summary>
    Public Sub Update_Value()

        ' Only Autodesk.AutoCAD.Runtime.Exception is caught and discarded. Other exceptions, such
        ' as a failed cast from a DBNull field or a missing row, reach the caller.
        Try
            If Data_Pilecap_Table.Rows.Count = 0 Then Exit Sub
            With frmMain1c
                ' so_canh 1, 2 and 3 select the 4-, 5- and 6-edge shapes. Other values leave those
                ' radios untouched.
                Select Case Data_Pilecap_Table.Rows(0).Item("so_canh")
                    Case 1
                        .radGEO_Shape_4_canh.Checked = True
                    Case 2
                        .radGEO_Shape_5_canh.Checked = True
                        ' For the 5-edge shape, phuong_ve 3 maps to Type_4 and 4 maps to Type_3.
                        Select Case Data_Pilecap_Table.Rows(0).Item("phuong_ve")
                            Case 1
                                .radGEO_Shape_Type_1.Checked = True
                            Case 2
                                .radGEO_Shape_Type_2.Checked = True
                            Case 4
                                .radGEO_Shape_Type_3.Checked = True
                            Case 3
                                .radGEO_Shape_Type_4.Checked = True
                        End Select
                    Case 3
                        .radGEO_Shape_6_canh.Checked = True
                        ' The 6-edge mapping differs from the 5-edge one: 4 maps to Type_2 and 2
                        ' maps to Type_3. Any change to the stored codes must update both tables.
                        Select Case Data_Pilecap_Table.Rows(0).Item("phuong_ve")
                            Case 1
                                .radGEO_Shape_Type_1.Checked = True
                            Case 4
                                .radGEO_Shape_Type_2.Checked = True
                            Case 2
                                .radGEO_Shape_Type_3.Checked = True
                            Case 3
                                .radGEO_Shape_Type_4.Checked = True
                        End Select

                End Select
                .txtGEO_H.Text = Data_Pilecap_Table.Rows(0).Item("h")
                .txtGEO_Lx.Text = Data_Pilecap_Table.Rows(0).Item("lx")
                .txtGEO_Ly.Text = Data_Pilecap_Table.Rows(0).Item("ly")
                .txtGEO_Lx1.Text = Data_Pilecap_Table.Rows(0).Item("lx1")
                .txtGEO_Ly1.Text = Data_Pilecap_Table.Rows(0).Item("ly1")
                .chkGEO_Beam_Left.Checked = Data_Pilecap_Table.Rows(0).Item("is_have_beam_left")
                .chkGEO_Beam_Right.Checked = Data_Pilecap_Table.Rows(0).Item("is_have_beam_right")
                .chkGEO_Beam_Up.Checked = Data_Pilecap_Table.Rows(0).Item("is_have_beam_up")
                .chkGEO_Beam_Down.Checked = Data_Pilecap_Table.Rows(0).Item("is_have_beam_down")
                .txtGEO_Beam_YL.Text = Data_Pilecap_Table.Rows(0).Item("beam_xl")
                .txtGEO_Beam_BL.Text = Data_Pilecap_Table.Rows(0).Item("beam_bl")
                .txtGEO_Beam_HL.Text = Data_Pilecap_Table.Rows(0).Item("beam_hl")
                .txtGEO_Beam_YR.Text = Data_Pilecap_Table.Rows(0).Item("beam_xr")
                .txtGEO_Beam_BR.Text = Data_Pilecap_Table.Rows(0).Item("beam_br")
                .txtGEO_Beam_HR.Text = Data_Pilecap_Table.Rows(0).Item("beam_hr")
                .txtGEO_Beam_XU.Text = Data_Pilecap_Table.Rows(0).Item("beam_xu")
                .txtGEO_Beam_BU.Text = Data_Pilecap_Table.Rows(0).Item("beam_bu")
                .txtGEO_Beam_HU.Text = Data_Pilecap_Table.Rows(0).Item("beam_hu")
                .txtGEO_Beam_XD.Text = Data_Pilecap_Table.Rows(0).Item("beam_xd")
                .txtGEO_Beam_BD.Text = Data_Pilecap_Table.Rows(0).Item("beam_bd")
                .txtGEO_Beam_HD.Text = Data_Pilecap_Table.Rows(0).Item("beam_hd")

                ' Only these four fields have defaults when DBNull: 1200, 1, -50 and -600. The
                ' other fields are assigned directly.
                If Not IsDBNull(Data_Pilecap_Table.Rows(0).Item("h_cocot")) Then
                    .txtH_Co_cot.Text = Data_Pilecap_Table.Rows(0).Item("h_cocot")
                Else
                    .txtH_Co_cot.Text = "1200"
                End If
                If Not IsDBNull(Data_Pilecap_Table.Rows(0).Item("slck_dai_mong")) Then
                    .So_Luong_Dai.Text = Data_Pilecap_Table.Rows(0).Item("slck_dai_mong")
                Else
                    .So_Luong_Dai.Text = "1"

                End If
                If Not IsDBNull(Data_Pilecap_Table.Rows(0).Item("tCaoDoNen")) Then

                    .tCaoDoNen.Text = Data_Pilecap_Table.Rows(0).Item("tCaoDoNen")
                Else
                    .tCaoDoNen.Text = "-50"

                End If
                If Not IsDBNull(Data_Pilecap_Table.Rows(0).Item("tCaoDoTN")) Then

                    .tCaoDoTN.Text = Data_Pilecap_Table.Rows(0).Item("tCaoDoTN")
                Else
                    .tCaoDoTN.Text = "-600"

                End If
                Form_Select_Combo_by_Item(.cboPILE_Section_Type, Return_Shape_Text_by_ID(Data_Pilecap_Table.Rows(0).Item("pile_shape")))

                .txtPILE_Section_Size.Text = Data_Pilecap_Table.Rows(0).Item("pile_size")
                ' Sizes the grid before filling it. Row sID-1 receives the 1-based pile number
                ' followed by its x and y.
                .dataPILE_Pile.RowCount = Data_Pile_Table.Rows.Count
                Dim sID As Integer
                sID = 0
                For Each tRow As DataRow In Data_Pile_Table.Rows
                    sID = sID + 1
                    .dataPILE_Pile.Item(0, sID - 1).Value = sID
                    .dataPILE_Pile.Item(1, sID - 1).Value = tRow.Item("x")
                    .dataPILE_Pile.Item(2, sID - 1).Value = tRow.Item("y")
                Next

                ' Rebuilds the column list before the first entry is selected at the end of this
                ' method.
                Relist_Column_List()
                ' Rebar combos are matched by item text. A stored value that is not among the
                ' entries leaves the earlier selection in place.
                Form_Select_Combo_by_Item(.cboBAR_Fxb, Data_Rebar_Table.Rows(0).Item("fxb"))
                .txtBAR_Axb.Text = Data_Rebar_Table.Rows(0).Item("axb")
                Form_Select_Combo_by_Item(.cboBAR_Fyb, Data_Rebar_Table.Rows(0).Item("fyb"))
                .txtBAR_Ayb.Text = Data_Rebar_Table.Rows(0).Item("ayb")

                Form_Select_Combo_by_Item(.cboBAR_Fxt, Data_Rebar_Table.Rows(0).Item("fxt"))
                .txtBAR_Axt.Text = Data_Rebar_Table.Rows(0).Item("axt")
                Form_Select_Combo_by_Item(.cboBAR_Fyt, Data_Rebar_Table.Rows(0).Item("fyt"))
                .txtBAR_Ayt.Text = Data_Rebar_Table.Rows(0).Item("ayt")

                Form_Select_Combo_by_Item(.cboBAR_Fm, Data_Rebar_Table.Rows(0).Item("fm"))
                .txtBAR_Am.Text = Data_Rebar_Table.Rows(0).Item("am")
                Form_Select_Combo_by_Item(.cboBAR_Ft, Data_Rebar_Table.Rows(0).Item("ft"))
                .txtBAR_At.Text = Data_Rebar_Table.Rows(0).Item("at")

                .txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Text = Data_Rebar_Table.Rows(0).Item("bend_lenght")

                .txtBAR_Basement_Floor_Thick.Text = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")

                .chkBAR_isHaveTop.Checked = Data_Rebar_Table.Rows(0).Item("is_have_top_bar")
                .chkBAR_isHaveMid.Checked = Data_Rebar_Table.Rows(0).Item("is_have_mid_bar")
                .chkBAR_isHaveTypical.Checked = Data_Rebar_Table.Rows(0).Item("is_have_typical_bar")
                .chkBAR_isHaveBasementsFloor.Checked = Data_Rebar_Table.Rows(0).Item("is_have_basement_floor")


                .txtGEI_Label.Text = Data_Pilecap_Table.Rows(0).Item("label")
                .txtGEI_EL.Text = Data_Pilecap_Table.Rows(0).Item("el")
                ' phuong_chinh 1 selects the X direction, and any other value selects Y.
                If Data_Pilecap_Table.Rows(0).Item("phuong_chinh") = 1 Then
                    .radGEI_Phuong_Chinh_X.Checked = True
                Else
                    .radGEI_Phuong_Chinh_Y.Checked = True
                End If
                If Data_Pilecap_Table.Rows(0).Item("is_x_section") = True Then
                    .radGEI_isXSection.Checked = True
                Else
                    .radGEI_isYSection.Checked = True
                End If
                If Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom") = True Then
                    .radGEI_is_lap_at_bottom.Checked = True
                Else
                    .radGEI_is_lap_at_mid.Checked = True

                End If
                .txtGEI_Lap_Lenght.Text = Data_Pilecap_Table.Rows(0).Item("lap_lenght")
                .txtGEI_ht.Text = Data_Pilecap_Table.Rows(0).Item("ht")


                ' Guarded, because setting SelectedIndex to 0 on an empty list throws.
                If .lstCOL_col.Items.Count > 0 Then
                    .lstCOL_col.SelectedIndex = 0

                End If
            End With
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
End Module
