' Drives a footing dialog that previews column rebar in a picture box and keeps derived footing
' fields in step with user input, then draws one footing at each line intersection in the active
' drawing. Rebar count handlers work out the largest bar count (maxsl) and the dot radius (rr),
' then call Ve_Hinh_Thep_co_cot, which splits each count between the two opposite faces of the
' preview. Mode radios and size boxes call set_up_mong_don_nhanh, which rewrites the column offset
' boxes; the draw button later reads those boxes back. pt, rr and maxsl are fields shared across
' these handlers, so the order in which handlers update them decides what each redraw sees.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.cmd_Khoi3D
Imports vallavan.mdl_khoi3Ds
Imports vallavan.mdl_MatBangLuoi
Imports vallavan.mdl_setup_vallavan
Imports vallavan.mdl_ve

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Redraws the rebar preview from scratch. When CheckBox2 is checked, rr is sized to the
    ''' picture; otherwise the rr last set from txtdktruc is kept.
    ''' </summary>
    Sub Ve_Hinh_Thep_co_cot()
        newbitmap(Pic1)
        If maxsl > 0 Then
            If CheckBox2.Checked Then
                ' With a 220x200 picture the usable side is 180. For maxsl=8, 180/16=11.25 > 10
                ' gives rr=5. For maxsl=10, 180/20=9 goes to the Else branch, where
                ' rr=CInt(180/30-2)=4.
                If (Math.Min(Pic1.Height, Pic1.Width) - 20) / (2 * maxsl) > 10 Then
                    rr = 5
                Else
                    ' The result is floored at 1 so very large counts still draw visible dots.
                    rr = CInt((Math.Min(Pic1.Height, Pic1.Width) - 20) / (maxsl + 20) - 2)
                    If rr < 1 Then rr = 1
                End If
            End If
        End If

        ' If the Cx text is not a number, the conversion throws and the empty Catch skips only the
        ' Cx faces, so the Cy faces below still draw.
        Try
            If CInt(txt_SL_Thep_Cx.Text) > 0 Then
                Dim Cx1, Cx2 As Double
                ' Splits the Cx count between the top and bottom faces. The top row gets the
                ' larger half: 5 bars give Cx1=3 and Cx2=2, and 4 bars give 2 and 2.
                If CInt(txt_SL_Thep_Cx.Text) Mod 2 = 0 Then
                    Cx1 = CInt(txt_SL_Thep_Cx.Text) / 2
                    Cx2 = Cx1
                Else
                    Cx1 = CInt(txt_SL_Thep_Cx.Text) / 2 + 0.5
                    Cx2 = Cx1 - 1
                End If
                ' The focused box is drawn in blue/red and the other in cadet-blue/lime, which
                ' marks the count being edited. The bottom row is inset by 2*rr, so rr must
                ' already be final at this point.
                If txt_SL_Thep_Cx.Focused Then
                    Velop(CInt(Cx1), 10, Color.Blue, Color.Red)
                    Velop(CInt(Cx2), Pic1.Height - 10 - 2 * rr, Color.Blue, Color.Red)
                Else
                    Velop(CInt(Cx1), 10, Color.CadetBlue, Color.Lime)
                    Velop(CInt(Cx2), Pic1.Height - 10 - 2 * rr, Color.CadetBlue, Color.Lime)
                End If

            End If
        Catch
        End Try
        Try
            ' Same split for Cy, drawn on the left face at x=10 and on the right face inset by
            ' 2*rr.
            Dim slcy As Integer = CInt(txt_SL_Thep_Cy.Text)
            If slcy > 0 Then
                Dim Cy1, Cy2 As Integer
                If slcy Mod 2 = 0 Then
                    Cy1 = CInt(slcy / 2)
                    Cy2 = Cy1
                Else
                    Cy1 = CInt(slcy / 2 + 0.5)
                    Cy2 = Cy1 - 1
                End If
                If txt_SL_Thep_Cy.Focused Then
                    Velop_Vertical(CInt(Cy1), 10, Color.Blue, Color.Red)
                    Velop_Vertical(Cy2, Pic1.Width - 10 - 2 * rr, Color.Blue, Color.Red)
                Else
                    Velop_Vertical(CInt(Cy1), 10, Color.CadetBlue, Color.Lime)
                    Velop_Vertical(Cy2, Pic1.Width - 10 - 2 * rr, Color.CadetBlue, Color.Lime)
                End If

            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs HamLuong and then refreshes the offset boxes. set_up_mong_don_nhanh reads
    ''' txt_Xccot/txt_Yccot, not this box.
    ''' </summary>
    Private Sub txt_Xcot_TextChanged(sender As Object, e As EventArgs) Handles txt_Xcot.TextChanged
        HamLuong()
        set_up_mong_don_nhanh()
    End Sub

    Private Sub txt_Ycot_TextChanged(sender As Object, e As EventArgs) Handles txt_Ycot.TextChanged
        HamLuong()
        set_up_mong_don_nhanh()
    End Sub

    Private Sub txt_DK_Thep_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txt_DK_Thep.SelectedIndexChanged
        HamLuong()
    End Sub

    ''' <summary>
    ''' One handler serves all three boxes, so focusing any of them redraws the preview with that
    ''' box's colours.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx_GotFocus(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.GotFocus, txt_SL_Thep_Cy.GotFocus, txtdktruc.GotFocus
        Ve_Hinh_Thep_co_cot()
        HamLuong()
    End Sub


    ''' <summary>
    ''' Redraws, mirrors both counts into txtSLCx1/txtSLCy1, and then enforces the allowed Cx
    ''' values.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx_TextChanged(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.TextChanged
        HamLuong()

        Try
            ' If either count fails to parse, maxsl keeps its earlier value.
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx.Text), CInt(txt_SL_Thep_Cy.Text))
        Catch
        End Try

        ' This redraw runs before the manual rr below is read, so a new txtdktruc value only shows
        ' on the next redraw.
        Ve_Hinh_Thep_co_cot()

        txtSLCx1.Text = txt_SL_Thep_Cx.Text
        txtSLCy1.Text = txt_SL_Thep_Cy.Text
        If CheckBox2.Checked Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                ' Half the typed diameter, rounded by CInt's banker's rounding: 5 gives 2 (2.5
                ' rounds to even) and 7 gives 4.
                rr = CInt(CInt(txtdktruc.Text) / 2)
            Catch
            End Try
        End If


        Dim i As Integer
        If Integer.TryParse(txt_SL_Thep_Cx.Text, i) Then
            ' Accepts 1 or any value of 4 and up; 2 and 3 are replaced by "4" with an error shown.
            If i >= 4 OrElse i = 1 Then
                ErrorProvider1.Clear()
            Else
                ' Setting Text raises TextChanged again inside this handler. The second pass sees
                ' "4", which is accepted, so the nesting stops after one level.
                txt_SL_Thep_Cx.Text = "4"
                ErrorProvider1.SetError(txt_SL_Thep_Cx, "Số lượng thép góc phải lớn hơn hoặc bằng 4.")
            End If
        Else
            ' Empty or non-integer text also becomes "4", but no error message is shown.
            txt_SL_Thep_Cx.Text = "4"
        End If

    End Sub

    ''' <summary>
    ''' Same refresh sequence as the Cx handler; the only check here is for blank text.
    ''' </summary>
    Private Sub txt_SL_Thep_Cy_TextChanged(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cy.TextChanged
        HamLuong()
        Try
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx.Text), CInt(txt_SL_Thep_Cy.Text))
        Catch
        End Try

        Ve_Hinh_Thep_co_cot()

        txtSLCx1.Text = txt_SL_Thep_Cx.Text
        txtSLCy1.Text = txt_SL_Thep_Cy.Text
        If CheckBox2.Checked Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(CInt(txtdktruc.Text) / 2)
            Catch
            End Try
        End If

        ' A blank count is written back as "0", which raises TextChanged once more with a parsable
        ' value.
        If String.IsNullOrWhiteSpace(txt_SL_Thep_Cy.Text) Then
            txt_SL_Thep_Cy.Text = "0"
            ErrorProvider1.SetError(txt_SL_Thep_Cy, "Số lượng thép không được để trống (Không có nhập =0).")
        Else
            ' ErrorProvider1.Clear removes every error on the form, including one set on the Cx
            ' box.
            ErrorProvider1.Clear()
        End If


    End Sub

    ''' <summary>
    ''' Checked means rr is sized automatically, so the manual diameter box is disabled. Unchecked
    ''' means rr is taken from half of txtdktruc. Either way the preview is redrawn.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(CInt(txtdktruc.Text) / 2)
            Catch
            End Try
        End If
        Ve_Hinh_Thep_co_cot()
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the box. Odd numeric counts get an error message; anything
    ''' non-numeric is left to the TextChanged checks.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx_Validated(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cx.Validated
        If Not IsNumeric(txt_SL_Thep_Cx.Text) Then Exit Sub
        If CDbl(txt_SL_Thep_Cx.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cx, "Số lượng thanh thép một phương theo Cx là số chẵn !")
        ElseIf CDbl(txt_SL_Thep_Cx.Text) Mod 2 = 0 Then
            ErrorProvider1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same odd/even check for the Cy count.
    ''' </summary>
    Private Sub txt_SL_Thep_Cy_Validated(sender As Object, e As EventArgs) Handles txt_SL_Thep_Cy.Validated
        If Not IsNumeric(txt_SL_Thep_Cy.Text) Then Exit Sub
        If CDbl(txt_SL_Thep_Cy.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cy, "Số lượng thanh thép một phương theo Cy là số chẵn !")
        ElseIf CDbl(txt_SL_Thep_Cy.Text) Mod 2 = 0 Then
            ErrorProvider1.Clear()
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Ve_Hinh_Thep_co_cot()
    End Sub


    ''' <summary>
    ''' A radio CheckedChanged event fires for the button being cleared and for the one being set,
    ''' so each mode switch runs these two calls twice.
    ''' </summary>
    Private Sub rdo_Lech_Y_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_Y.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()

    End Sub

    Private Sub rdo_Lech_X_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_X.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()
    End Sub

    Private Sub rdo_Lech_X_Y_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Lech_X_Y.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()
    End Sub

    Private Sub rdo_Dung_Tam_CheckedChanged(sender As Object, e As EventArgs) Handles rdo_Dung_Tam.CheckedChanged
        set_up_mong_don_nhanh()
        An_hien_Anh_md()
    End Sub

    ''' <summary>
    ''' Shows the picture for the selected placement mode and hides the other three. If no mode is
    ''' checked, visibility is left as it was.
    ''' </summary>
    Sub An_hien_Anh_md()
        If rdo_Dung_Tam.Checked Then
            Pic1.Visible = True
            md_dung_tam.Visible = True
            md_lech_X.Visible = False
            md_lech_Y.Visible = False
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_X.Checked Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = True
            md_lech_Y.Visible = False
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_Y.Checked Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = False
            md_lech_Y.Visible = True
            md_lech_XY.Visible = False
        ElseIf rdo_Lech_X_Y.Checked Then
            Pic1.Visible = True
            md_dung_tam.Visible = False
            md_lech_X.Visible = False
            md_lech_Y.Visible = False
            md_lech_XY.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Fills txt_Xcc/txt_Ycc and txt_X1/txt_Y1 from the footing size (a, b) and column size (c, d).
    ''' Any unparsable input leaves all four boxes unchanged.
    ''' </summary>
    Sub set_up_mong_don_nhanh()
        Try
            Dim a As Double = CDbl(txt_Xmong.Text)
            Dim b As Double = CDbl(txt_Ymong.Text)
            Dim c As Double = CDbl(txt_Xccot.Text)
            Dim d As Double = CDbl(txt_Yccot.Text)


            ' In this mode the column sits on the X edge, so its X offsets are 0 while Y stays
            ' centred. With b=1600 and d=300, Ycc=800 and Y1=650.
            If rdo_Lech_X.Checked Then
                txt_Xcc.Text = CStr(0)
                txt_Ycc.Text = CStr(b / 2)
                txt_X1.Text = CStr(0)
                txt_Y1.Text = CStr((b - d) / 2)

            ElseIf rdo_Lech_Y.Checked Then
                txt_Xcc.Text = CStr(a / 2)
                txt_Ycc.Text = CStr(0)
                txt_X1.Text = CStr((a - c) / 2)
                txt_Y1.Text = CStr(0)
            ElseIf rdo_Lech_X_Y.Checked Then
                ' In this mode the column sits in a corner, so all four offsets are zero.
                txt_Xcc.Text = CStr(0)
                txt_Ycc.Text = CStr(0)
                txt_X1.Text = CStr(0)
                txt_Y1.Text = CStr(0)
            ElseIf rdo_Dung_Tam.Checked Then
                txt_Xcc.Text = CStr(a / 2)
                txt_Ycc.Text = CStr(b / 2)
                txt_X1.Text = CStr((a - c) / 2)
                txt_Y1.Text = CStr((b - d) / 2)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the user for lines, finds their intersections, and draws one footing plus its lean pad
    ''' at each intersection, all in one transaction.
    ''' </summary>
    Private Sub btn_ve_nhieu_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_nhieu_mong.Click
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            ' The wildcard *LINE matches every entity type name ending in LINE. Cancelling the
            ' prompt leaves the drawing untouched.
            Dim selres_cot As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(0, "*LINE")}))
            If selres_cot.Status <> PromptStatus.OK Then Return
            ' Group -3 requests extended data, and 1001 limits the result to objects carrying the
            ' "MIVELIA.VHH.COL" application name.
            Dim selres_mb As PromptSelectionResult = ed.SelectAll(New SelectionFilter(New TypedValue() {New TypedValue(0, "*POLYLINE"),
                                                         New TypedValue(-3),
                                                         New TypedValue(1001, "MIVELIA.VHH.COL")
                                                         }))

            ' The document must be locked because this writes to the database from a form event
            ' rather than from a command.
            Using doc.LockDocument
                Dim db As Database = doc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim coll_cot As New DBObjectCollection
                    Dim lst_cot As New List(Of Curve)
                    For Each objid As SelectedObject In selres_cot.Value
                        Dim obj As Curve = TryCast(tr.GetObject(objid.ObjectId, OpenMode.ForRead), Curve)
                        If obj Is Nothing Then Continue For
                        coll_cot.Add(obj)
                        lst_cot.Add(obj)
                    Next
                    Dim lstMB As New List(Of Curve)
                    If selres_mb.Status = PromptStatus.OK Then
                        For Each objidmb As SelectedObject In selres_mb.Value
                            Dim objmb As Curve = TryCast(tr.GetObject(objidmb.ObjectId, OpenMode.ForRead), Curve)
                            If objmb Is Nothing OrElse Not objmb.Bounds.HasValue Then Continue For
                            lstMB.Add(objmb)
                        Next
                    End If
                    ' Only Point3d entries from the intersection result are used; every other item
                    ' is dropped.
                    Dim result As List(Of Point3d) = Mat_Bang_Dam.TimGiaoCat.Intersects(coll_cot, 1).OfType(Of Point3d)().ToList

                    Khoi_Tao_vallavan()

                    ' Every field is read again on each pass, so all intersections get identical
                    ' footings and only their location differs.
                    For Each ptGiao As Point3d In result


                        ' pt is a shared field, not a local, so it keeps the last intersection
                        ' after the loop ends.
                        pt = ptGiao
                        Dim txt_ma As String = txtName_md.Text
                        ' Mode code: 1 centred, 2 X-edge, 3 Y-edge, 4 corner, 0 if no mode is
                        ' checked.
                        Dim cbtl As Double = If(rdo_Dung_Tam.Checked, 1, If(rdo_Lech_X.Checked, 2, If(rdo_Lech_Y.Checked, 3, If(rdo_Lech_X_Y.Checked, 4, 0))))
                        Dim xmong As Double = ToDouble(txt_Xmong.Text, 0)
                        Dim ymong As Double = ToDouble(txt_Ymong.Text, 0)
                        Dim xcc As Double = ToDouble(txt_Xccot.Text, 0)
                        Dim ycc As Double = ToDouble(txt_Yccot.Text, 0)
                        Dim xcot As Double = ToDouble(txt_Xcot.Text, 0)
                        Dim ycot As Double = ToDouble(txt_Ycot.Text, 0)
                        Dim hdkc As Double = ToDouble(txt_Hcom.Text, 0)
                        Dim hcm As Double = ToDouble(txt_Hcm.Text, 0)
                        Dim hdm As Double = ToDouble(txt_Hdm.Text, 0)
                        Dim xcc_cb As Double = ToDouble(txt_Xcc.Text, 0)
                        Dim ycc_cb As Double = ToDouble(txt_Ycc.Text, 0)
                        Dim x1 As Double = ToDouble(txt_X1.Text, 0)
                        Dim y1 As Double = ToDouble(txt_Y1.Text, 0)
                        Dim loaicd_n As Double = ToDouble(txt_CDN.Text, 0)
                        Dim loaicd_tn As Double = ToDouble(txt_CDTN.Text, 0)
                        Dim cobg As Double = If(cob_Giang.Checked, 1, 0)
                        Dim tiletle_g As Double = ToDouble(txt_CDG.Text, 0)
                        Dim hgiang As Double = ToDouble(txt_Hgiang.Text, 0)
                        Dim btl As Double = ToDouble(txt_btl.Text, 0)
                        Dim bv As Double = ToDouble(txt_bv.Text, 0)
                        Dim cob2lop As Double = If(cob_HaiLopThepDe.Checked, 1, 0)
                        Dim cobtlcot As Double = If(cob_ThepCotSoLe.Checked, 1, 0)
                        Dim cobmnn As Double = If(cob_MongNhaCongNghiep.Checked, 1, 0)
                        Dim cobtdcn As Double = If(cob_ThepDeCoNeo.Checked, 1, 0)
                        Dim cobld As Double = If(cob_lop_duoi_x.Checked, 1, 0)
                        Dim bvc As Double = ToDouble(txt_bvc.Text, 0)
                        Dim cobmct As Double = If(rdb_MongCuTram.Checked, 1, 0)
                        Dim lcu As Double = ToDouble(txt_Lcu.Text, 0)
                        Dim dkcu As Double = ToDouble(txt_DKcu.Text, 0)
                        Dim madocu As Double = ToDouble(txt_MatdoCu.Text, 0)
                        Dim daydemcat As Double = ToDouble(txt_DayDemCat.Text, 0)
                        Dim cobmdc As Double = If(rdb_MongDemCat.Checked, 1, 0)
                        Dim slcx1 As Double = ToDouble(txt_SL_Thep_Cx.Text, 0)
                        Dim slcy1 As Double = ToDouble(txt_SL_Thep_Cy.Text, 0)
                        Dim dk As Double = ToDouble(txt_DK_Thep.Text, 0)
                        Dim fadai As Double = ToDouble(txt_FaDai.Text, 0)
                        Dim adai As Double = ToDouble(txt_aDai.Text, 0)
                        Dim fax As Double = ToDouble(txt_FaX.Text, 0)
                        Dim fay As Double = ToDouble(txt_FaY.Text, 0)
                        Dim ax As Double = ToDouble(txt_a_X.Text, 0)
                        Dim ay As Double = ToDouble(txt_a_Y.Text, 0)
                        Dim fatrai As Double
                        Dim afatrai As Double
                        Dim fatren As Double
                        Dim afatren As Double
                        Dim fatruoc As Double
                        Dim afatruoc As Double
                        Dim fasau As Double
                        Dim afasau As Double
                        ' Sets the pad margins around the footing. A side where the column sits on
                        ' the edge gets 0 instead of 50 or btl. With cbtl=0 every margin stays at
                        ' the Double default of 0.
                        If cbtl = 1 Then
                            fatrai = 50
                            afatrai = 50
                            fatren = 50
                            afatren = 50
                            fasau = ToDouble(txt_btl.Text, 0)
                            afasau = ToDouble(txt_btl.Text, 0)
                            fatruoc = ToDouble(txt_btl.Text, 0)
                            afatruoc = ToDouble(txt_btl.Text, 0)
                        ElseIf cbtl = 2 Then
                            fatrai = 0
                            afatrai = 50
                            fatren = 50
                            afatren = 50
                            fasau = 0
                            afasau = ToDouble(txt_btl.Text, 0)
                            fatruoc = ToDouble(txt_btl.Text, 0)
                            afatruoc = ToDouble(txt_btl.Text, 0)
                        ElseIf cbtl = 3 Then
                            fatrai = 50
                            afatrai = 50
                            fatren = 0
                            afatren = 50
                            fasau = ToDouble(txt_btl.Text, 0)
                            afasau = ToDouble(txt_btl.Text, 0)
                            fatruoc = 0
                            afatruoc = ToDouble(txt_btl.Text, 0)
                        ElseIf cbtl = 4 Then
                            fatrai = 0
                            afatrai = 50
                            fatren = 0
                            afatren = 50
                            fasau = 0
                            afasau = ToDouble(txt_btl.Text, 0)
                            fatruoc = 0
                            afatruoc = ToDouble(txt_btl.Text, 0)
                        End If

                        ' Splits each footing length into three strips: near edge, column, far
                        ' edge. With xmong=2000, x1=800 and xcc=400, dx_mong=800, so the strips
                        ' add back up to xmong.
                        Dim ax_mong As Double = x1
                        Dim ay_mong As Double = xcc
                        Dim dx_mong As Double = xmong - x1 - xcc
                        Dim ax_cot As Double = y1
                        Dim ay_cot As Double = ycc
                        Dim dx_cot As Double = ymong - y1 - ycc
                        Dim h1 As Double = hdm
                        Dim h2 As Double = hcm
                        Dim h3 As Double = hdkc
                        ' Packs the parameters into one $-separated string in a fixed order, so
                        ' anything reading it depends on that order. A $ inside txt_ma would shift
                        ' every later field. Doubles are formatted with the current culture.
                        ' fatrai, afatrai, fatren and afatren are not in the string.
                        Dim tenma As String = txt_ma & "$" & cbtl & "$" & xmong & "$" & ymong & "$" & xcc & "$" & ycc & "$" & xcot & "$" & ycot & "$" & hdkc & "$" & hcm & "$" & hdm & "$" & xcc_cb & "$" & ycc_cb & "$" & x1 & "$" & y1 & "$" & loaicd_n & "$" & loaicd_tn & "$" & cobg & "$" & tiletle_g & "$" & hgiang & "$" & btl & "$" & cob2lop & "$" & slcx1 & "$" & slcy1 & "$" & dk & "$" & fadai & "$" & adai & "$" & fax & "$" & fay & "$" & ax & "$" & ay & "$" & fasau & "$" & afasau & "$" & fatruoc & "$" & afatruoc & "$" & bv & "$" & cobtlcot & "$" & cobmnn & "$" & cobtdcn & "$" & cobld & "$" & bvc & "$" & cobmct & "$" & lcu & "$" & dkcu & "$" & madocu & "$" & daydemcat & "$" & cobmdc

                        ' Subtracting xcc_cb/ycc_cb moves the base corner so that the column
                        ' reference point lands on the intersection. A centred 2000x1600 footing
                        ' at (10000,5000) gets its corner at (9000,4200).
                        AddTextSXC(ax_mong + ay_mong / 2, ax_cot + ay_cot + dx_cot / 2, txt_ma, CDbl(caochu_MD * 3), LA_TEXT, 0.7, 0, pt.X - xcc_cb, pt.Y - ycc_cb, False)

                        ' The Y-direction strips (ax_cot, ay_cot, dx_cot) are passed before the
                        ' X-direction strips; the order must match HinhMongDon's parameter order.
                        HinhMongDon(pt.X - xcc_cb, pt.Y - ycc_cb, tenma, LA_BT, ax_cot, ay_cot, dx_cot, ax_mong, ay_mong, dx_mong, h1, h2, h3, fatrai, afatrai, fatren, afatren, "MB", Khoi3dMongDon, 1, 1, txt_ma, 1)

                        ' The pad starts fasau/fatruoc beyond the corner and extends past the
                        ' footing by afasau/afatruoc, with thickness btl. With btl=100, a centred
                        ' 2000 footing gets a 2200 pad.
                        HinhHopChuNhat(pt.X - xcc_cb - fasau, pt.Y - ycc_cb - fatruoc, "", LA_KHAC, fatruoc + ax_cot + ay_cot + dx_cot + afatruoc, fasau + ax_mong + ay_mong + dx_mong + afasau, btl, "MB", Khoi3dBeTongLot, 1, 1, txt_ma, 1)

                    Next
                    ' Closing the form does not stop this method, so the commit that follows still
                    ' runs. If an exception occurs first, the transaction is disposed without a
                    ' commit and nothing drawn in this pass is kept.
                    Close()
                    tr.Commit()
                End Using
            End Using

        Catch exx As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are reported here; any other exception propagates to
            ' the caller.
            EDs.WriteLine(exx.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' grCuTram is visible only while rdb_MongCuTram is checked.
    ''' </summary>
    Private Sub rdb_MongCuTram_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongCuTram.CheckedChanged
        If rdb_MongCuTram.Checked Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next test rdb_MongCuTram rather than their own button, so the group
    ''' ends up in the same state whichever of the three radios fires.
    ''' </summary>
    Private Sub rdb_MongDemCat_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongDemCat.CheckedChanged
        If rdb_MongCuTram.Checked Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If
    End Sub

    Private Sub rdb_MongThuong_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongThuong.CheckedChanged
        If rdb_MongCuTram.Checked Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The offset boxes are recomputed whenever either footing size changes.
    ''' </summary>
    Private Sub txt_Xmong_TextChanged(sender As Object, e As EventArgs) Handles txt_Xmong.TextChanged
        set_up_mong_don_nhanh()
    End Sub

    Private Sub txt_Ymong_TextChanged(sender As Object, e As EventArgs) Handles txt_Ymong.TextChanged
        set_up_mong_don_nhanh()
    End Sub

End Class
