' Builds and erases the rebar notes that label a drawn bar curve: a circle holding the bar mark, a
' label with count, diameter, spacing and an optional length, and, for some shapes, dimensions on
' the vertical legs. Each entity built here is tagged with MIVELIA.TTH.NOTE xdata that points at
' the source curve's ObjectId. Each also goes on a layer that XoaGhiChu's selection filter looks
' for. So a caller erases the old notes with XoaGhiChu and passes its returned link xdata as rb to
' one of the TaoGhiChu builders. The builders differ in where the text height and rounding step
' come from, how the anchor on the curve is picked, and how the circle and label are laid out.
' Small helpers read heights and scales from the open settings forms, with fixed defaults, and a
' string helper steps a dotted letter suffix.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.EDs
Imports vallavan.mdl_ve
Imports vallavan.mdl_MongDonNew
Imports vallavan.mdl_setup_vallavan
Imports vallavan.sxBasic
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Shop_Thep_Dam
Public Module SteelItemExts

    ''' <summary>
    ''' Steps the letters after the last dot like a base-26 counter, or appends .A when there is no
    ''' dot or the last part starts with a digit (CChar takes its first character). Only an
    ''' uppercase Z carries; any other character is raised by one code point. Examples: 12 gives
    ''' 12.A, 12.3 gives 12.3.A, 12.A gives 12.B, 12.AZ gives 12.BA, and 12.ZZ carries out of every
    ''' position and becomes 12.AAA.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IncrementAlphaNumericString(input As String) As String
        Dim strs = input.Split("."c)
        If strs.Length < 2 OrElse Char.IsNumber(CChar(strs.Last)) Then
            Return input & ".A"
        Else
            Dim lastNode = strs.Last
            Dim sb = New StringBuilder()
            Dim carry = True
            ' Walks the last part from right to left. While carry is set, a Z becomes A and the
            ' carry moves on. The first other character is bumped and ends the carry, and the
            ' characters to its left are copied unchanged.
            For i As Integer = lastNode.Length - 1 To 0 Step -1
                If carry Then
                    If lastNode.Chars(i) = "Z" Then
                        sb.Insert(0, "A")
                    Else
                        sb.Insert(0, Chr(Asc(lastNode.Chars(i)) + 1))
                        carry = False
                    End If
                Else
                    sb.Insert(0, lastNode.Chars(i))
                End If
            Next

            ' Carry still set means every character was Z, so the part grows by one leading A.
            If carry Then
                sb.Insert(0, "A")
            End If

            strs(strs.Count - 1) = sb.ToString
            IncrementAlphaNumericString = String.Join(".", strs)
        End If

    End Function

    ''' <summary>
    ''' Note text height for the shop settings path: the number in the settings text box, or 200
    ''' when that form is not open. 200 is also passed to CDouble as its fallback, and the result is
    ''' never below 1.
    ''' </summary>
    Public Function cao_chu_ghi_chu_thep() As Double
        Return Math.Max(1, If(IsNN(MyCommands._ShopThepSettingsWPF), CDouble(MyCommands._ShopThepSettingsWPF.tbChieuCaoText.Text, 200), 200))
    End Function

    ''' <summary>
    ''' Drawing scale from the slab form times 2.5, with the scale floored at 1 and 25 used when the
    ''' form is not open. For example, 25 gives 62.5 and a scale of 0 gives 2.5. TaoGhiChu and
    ''' TaoGhiChu_DUOI use it as the leg dimension text height.
    ''' </summary>
    Public Function cao_chu_ghi_chu_thep_Form_ve_san() As Double
        Return Math.Max(1, If(IsNN(Mat_Bang_Dam.MyCommands.thepsan), CDouble(Mat_Bang_Dam.MyCommands.thepsan.tTyLeBanVe.Text, 25), 25)) * 2.5
    End Function

    ''' <summary>
    ''' Text height from the create-steel form, 200 when it is not open, floored at 1. It is the
    ''' height for TaoGhiChu_fom_Tao_Thep, and for TaoGhiChu and TaoGhiChu_DUOI when h0 is negative.
    ''' </summary>
    Public Function cao_chu_form_tao_thep() As Double
        Return Math.Max(1, If(IsNN(Tao_Thep.MyCommands._TaoThepWPF), CDouble(Tao_Thep.MyCommands._TaoThepWPF.caotextghichu.Text, 200), 200))
    End Function

    ''' <summary>
    ''' Hatch ratio from the shop settings box, 1000 when the form is not open, never below 1.
    ''' </summary>
    Public Function Ty_le_Hacth_mien_chiu_Luc() As Double
        Return Math.Max(1, If(IsNN(MyCommands._ShopThepSettingsWPF), CDouble(MyCommands._ShopThepSettingsWPF.cbtylehacth.Text, 1000), 1000))
    End Function

    ''' <summary>
    ''' Hatch zone spacing from the shop settings box, 1000 when the form is not open, never below
    ''' 1.
    ''' </summary>
    Public Function KhoangCachVungHatch_Dam() As Double
        Return Math.Max(1, If(IsNN(MyCommands._ShopThepSettingsWPF), CDouble(MyCommands._ShopThepSettingsWPF.tKhoangCachVungHatch.Text, 1000), 1000))
    End Function

    ''' <summary>
    ''' Same name the builders pass to SetLayer for leg dimensions, and part of the XoaGhiChu layer
    ''' filter, so dimensions on other layers are not erased.
    ''' </summary>
    Public Function LA_DIM() As String
        Return "LA.DIM"
    End Function

    ''' <summary>
    ''' Layer of the mark and label texts; it must stay in the XoaGhiChu filter for those texts to
    ''' be found and erased.
    ''' </summary>
    Public Function LA_TEXT() As String
        Return "LA.TEXT"
    End Function

    ''' <summary>
    ''' Curve entry point: forwards the curve's id when the curve is non-null and has one, and
    ''' otherwise returns Nothing without selecting anything. A curve not yet in the database has a
    ''' null id and so cannot own notes.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function XoaGhiChu(cv As Curve, tr As Transaction, btr As BlockTableRecord,
                              Optional ss As List(Of ObjectId) = Nothing) As ResultBuffer
        If IsNN(cv) AndAlso Not cv.ObjectId.IsNull Then
            Return XoaGhiChu(cv.ObjectId, tr, btr, ss)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Erases every note entity whose MIVELIA.TTH.NOTE xdata points at id0 (mark circle, texts,
    ''' leg dimensions). The result is the vallaVan.MBT.Connect xdata of the last matched entity, so
    ''' it is Nothing when that entity has none, when nothing matches, or when id0 is null. Pass it
    ''' as rb to a label builder to carry it onto the new mark text.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function XoaGhiChu(id0 As ObjectId, tr As Transaction, btr As BlockTableRecord,
                              Optional ss As List(Of ObjectId) = Nothing) As ResultBuffer
        If id0.IsNull Then
            Return Nothing
        End If
        Dim rb = CType(Nothing, ResultBuffer)
        '-Kiem tra hop le
        If ss Is Nothing Then
            ' DXF filter: type 0 is circles, texts and dimensions, layer 8 is the three note
            ' layers, and -3/1001 requires MIVELIA.TTH.NOTE xdata. Callers erasing notes of many
            ' curves can select once and pass ss, avoiding a full-drawing selection per curve.
            ss = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC, -3, 1001, "MIVELIA.TTH.NOTE")
        End If

        If (ss.Count > 0) Then
            '-Xu ly tung phan tu
            For Each id As ObjectId In ss
                ' Opened for write with erased objects excluded and locked layers forced open, so
                ' notes on a locked layer are still erased.
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, False, True)

                ' Matches the curve id that the label builders store under MIVELIA.TTH.NOTE.
                ' Entities without bounds are left alone.
                If IsNN(ent) AndAlso ent.Bounds.HasValue AndAlso IDNth(ent, 2, "MIVELIA.TTH.NOTE") = id0 Then
                    rb = ent.GetXDataForApplication("vallaVan.MBT.Connect")
                    ent.Erase()
                End If
            Next

        End If
        Return rb
    End Function

    ''' <summary>
    ''' Single-curve overload that always shows the length (-L=) in the label and uses the
    ''' create-steel form height.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu(st As SteelInfor, cvs As Curve, tr As Transaction, btr As BlockTableRecord, Optional rb As ResultBuffer = Nothing, Optional dimleg As Boolean = False) As List(Of Entity)
        Return TaoGhiChu(st, cvs.ConvertToList, tr, btr, True, rb, dimleg)
    End Function

    ''' <summary>
    ''' Same forwarding, but len defaults to False and h0 can override the height; a negative h0
    ''' keeps the form height.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu(st As SteelInfor, cvs As Curve, tr As Transaction, btr As BlockTableRecord,
                              Optional rb As ResultBuffer = Nothing,
                              Optional dimleg As Boolean = False,
                              Optional len As Boolean = False, Optional h0 As Double = -1) As List(Of Entity)
        Return TaoGhiChu(st, cvs.ConvertToList, tr, btr, len, rb, dimleg, h0)
    End Function

    ''' <summary>
    ''' Wraps one curve for the shop-beam builder with the length shown.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu_Shop_Dam(st As SteelInfor, cvs As Curve, tr As Transaction, btr As BlockTableRecord, Optional rb As ResultBuffer = Nothing, Optional dimleg As Boolean = False) As List(Of Entity)
        Return TaoGhiChu_fom_Shop_Dam(st, cvs.ConvertToList, tr, btr, True, rb, dimleg)
    End Function

    ''' <summary>
    ''' Shop-beam label builder. When TaoGhiChuDuoiShop.GhiChuThepDuoiBat is set, the whole job goes
    ''' to TaoGhiChu_fom_Shop_Dam_DUOI. Otherwise it uses the shop settings text height, the
    ''' measured curve length, and a dimension style prepared for that height.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu_fom_Shop_Dam(st As SteelInfor, cvs As List(Of Curve), tr As Transaction, btr As BlockTableRecord, Optional len As Boolean = False, Optional rb As ResultBuffer = Nothing, Optional dimleg As Boolean = False) As List(Of Entity)
        '-Thep sat
        If TaoGhiChuDuoiShop.GhiChuThepDuoiBat Then
            Return TaoGhiChuDuoiShop.TaoGhiChu_fom_Shop_Dam_DUOI(st, cvs, tr, btr, len, rb, dimleg)
        End If
        '-Cac loai thep khac
        Dim h1 = cao_chu_ghi_chu_thep()
        ' Must run before the search below, because the style it prepares is looked up by
        ' SYS_DIMSTYLE_SXC followed by the same height value.
        Khoi_Tao_Dim_Style_Htext(h1)
        Dim namekt = SYS_DIMSTYLE_SXC & h1
        Dim es As New List(Of Entity)
        Dim ktu As ObjectId = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, namekt, Mat_Bang_Dam.Tbls.TBType.DimStyle)
        For Each cv In cvs
            ' Curves of length 5 or less get no note, and a bar with no mark, diameter, count or
            ' length has nothing to show, so it is skipped too.
            If Length(cv) <= 5 Then Continue For
            If (st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "") AndAlso st.DAI = "" Then
                '-Khong dien gi
                Continue For
            End If
            '-Thep tron
            Dim is_x = cv.Bounds.Value.Width >= cv.Bounds.Value.Height

            ' The anchor p1 starts at mid-length. For a curve at least as wide as tall and wider
            ' than 1 unit, p1 becomes the curve point nearest the top centre of its bounding box,
            ' with p2 1 unit further along. Otherwise p2 is 10 units past the middle. Both
            ' distances are clamped to the curve length.
            Dim diem_dat_text = 0.5 * Length(cv)
            Dim p1 = cv.GetPointAtDist(diem_dat_text)
            If is_x AndAlso cv.Bounds.Value.Width > 1 Then
                Dim menu_vai_dit = New Point3d(0.5 * cv.Bounds.Value.MinPoint.X + 0.5 * cv.Bounds.Value.MaxPoint.X,
                                           cv.Bounds.Value.MaxPoint.Y, 0)
                p1 = cv.GetClosestPointTo(menu_vai_dit, False)
                diem_dat_text = Math.Min(cv.GetDistAtPoint(p1) + 1, Length(cv))
            Else
                diem_dat_text = Math.Min(Length(cv), diem_dat_text + 10)
            End If

            Dim p2 = cv.GetPointAtDist(diem_dat_text)

            Dim cvsp As Point3d = p1
            Dim methep As Point3d = p2

            ' If clamping put p2 on p1, as when the anchor is the curve end, a point 5 units back
            ' is used so the direction vector is not zero. p1 itself still anchors the circle and
            ' label.
            If cvsp.DistanceTo(methep) < 0.1 Then
                cvsp = cv.GetPointAtDist(Math.Max(cv.GetDistAtPoint(p1) - 5, 0))
            End If

            ' And binds tighter than Or, so the points swap when the first lies to the right, or
            ' lies at the same X within 0.1 and above. The direction then runs left to right, or
            ' bottom to top for a vertical bar, keeping the text readable.
            If cvsp.X > methep.X Or Maths.Eq(cvsp.X, methep.X, 0.1) And cvsp.Y > methep.Y Then
                '----Doi cho ---
                methep = cvsp
                cvsp = p2
            End If

            ' chuyen huong goc neu ghi chu thep huong len
            Dim v1 = cvsp.GetVectorTo(methep).GetNormal
            ' A direction still pointing down within 0.1 is replaced by +Y.
            If v1.IsCodirectionalTo(-Vector3d.YAxis, New Tolerance(0.1, 0.1)) Then
                v1 = Vector3d.YAxis
            End If
            ' v2 is v1 turned 90 degrees clockwise. For v1 = +X, v2 = -Y, so the circle of radius
            ' h1 is centred h1 below p1 and touches the curve there, and the text rotation is 0.
            Dim v2 = v1.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
            Dim ghichuthep = New Circle(p1 + v2 * h1, Vector3d.ZAxis, h1)
            SetLayer(ghichuthep, LA_KHAC)
            AddXdata(ghichuthep, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
            ghichuthep.ToDatabase(tr, btr)
            es.Add(ghichuthep)

            Dim dbt As New DBText
            dbt.Height = h1
            ' A missing mark shows ??? in red (colour 1); a filled one is ByLayer (256).
            dbt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
            SetTextStyle(dbt, "STEXT")
            SetLayer(dbt, LA_TEXT)
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.Position = ghichuthep.Center
            dbt.AlignmentPoint = ghichuthep.Center
            dbt.Rotation = v1.AngleOnPlane(New Plane)
            dbt.WidthFactor = 0.7
            dbt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            If IsNN(rb) Then
                dbt.XData = rb
            End If

            ' Every note entity gets the same application name and the source curve id. The middle
            ' value (CC, SH or SL1DK) tells circle, mark and label apart, and XoaGhiChu reads the
            ' id back to find them.
            AddXdata(dbt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
            dbt.ToDatabase(tr, btr)
            es.Add(dbt)

            ' The label starts as a clone of the mark text, inheriting height, style, layer,
            ' rotation and width factor. It is then aligned bottom-centre on p1, so it sits on the
            ' opposite side of the curve from the circle.
            Dim dbtk = DirectCast(dbt.Clone, DBText)
            dbtk.HorizontalMode = TextHorizontalMode.TextCenter
            dbtk.VerticalMode = TextVerticalMode.TextBottom
            ' Rounding step for the length: the shop settings combo first, then the create-steel
            ' form when that gave 0. An unparsable value or any exception leaves 0, meaning no
            ' rounding.
            Dim sau_lam_tron = 0
            Try
                If Not MyCommands._ShopThepSettingsWPF Is Nothing AndAlso Not MyCommands._ShopThepSettingsWPF.LamtronL Is Nothing AndAlso Not MyCommands._ShopThepSettingsWPF.LamtronL.SelectedValue Is Nothing Then
                    Integer.TryParse(MyCommands._ShopThepSettingsWPF.LamtronL.SelectedValue.ToString, sau_lam_tron)
                End If
                If sau_lam_tron = 0 Then
                    If Not Tao_Thep.MyCommands._TaoThepWPF Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue Is Nothing Then
                        Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, sau_lam_tron)
                    End If
                End If
            Catch
                sau_lam_tron = 0
            End Try
            Dim chieudai = Math.Round(Length(cv), 0)
            ' Label format is count, diameter sign (%%c), diameter, an optional a plus spacing,
            ' and an optional -L= plus length. Example: SL1 2, DK 16, A 200, len on and a measured
            ' 1234.6 give 2%%c16a200-L=1235. The length is rounded to whole units first, then
            ' passed through SteelInfor.Round when a step is set.
            dbtk.TextString = st.SL1 & "%%c" & st.DK & If(String.IsNullOrEmpty(st.A), "", "a" & st.A) & If(len, "-L=" & If(sau_lam_tron > 0, SteelInfor.Round(chieudai, sau_lam_tron).ToString("0"), chieudai.ToString("0")), "")
            dbtk.AlignmentPoint = p1
            ' Red unless the diameter parses as an integer of at least 2.
            dbtk.ColorIndex = If(Not String.IsNullOrWhiteSpace(st.DK) AndAlso Mat_Bang_Dam.Maths.CInt(st.DK, 0) >= 2, 256, 1)
            AddXdata(dbtk, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
            dbtk.ToDatabase(tr, btr)
            es.Add(dbtk)

            ' Leg dimensions are made only for blocks th.6 and th.9 when dimleg is set. Each
            ' exploded piece of length 5 or more that is vertical within 0.1 gets a rotated
            ' dimension along itself, in the style found above.
            If dimleg AndAlso Mat_Bang_Dam.StringExtensions.Any(st.Block, "th.6", "th.9") Then
                For Each cvi As Curve In Mat_Bang_Dam.Curves.Explode(cv)
                    If Length(cvi) < 5 Then
                        Continue For
                    End If
                    If Maths.Eq(cvi.StartPoint.X, cvi.EndPoint.X, 0.1) Then
                        Dim dim1 = New RotatedDimension(GetAngleTo(cvi.StartPoint, cvi.EndPoint),
                                                        cvi.StartPoint, cvi.EndPoint, cvi.StartPoint, "", ktu)
                        ' No decimal places, plus the rounding step when one is set.
                        dim1.Dimdec = 0
                        If sau_lam_tron > 0 Then
                            dim1.Dimrnd = sau_lam_tron
                        End If
                        ' Dimtxt is divided by Dimscale so the drawn text matches the note height:
                        ' a height of 200 with Dimscale 20 gives Dimtxt 10.
                        Dim nho_vua_scale = Math.Max(1, cao_chu_ghi_chu_thep())
                        If nho_vua_scale > 0.001 Then
                            dim1.Dimtxt = nho_vua_scale
                            If dim1.Dimscale > 0.001 Then
                                nho_vua_scale /= dim1.Dimscale
                                dim1.Dimtxt = nho_vua_scale
                            End If
                        End If
                        SetLayer(dim1, "LA.DIM")
                        ' Arrowheads are removed and dimension and extension lines suppressed,
                        ' leaving only the measured value beside the leg.
                        dim1.Dimblk1 = ObjectId.Null
                        dim1.Dimblk2 = ObjectId.Null
                        dim1.Dimblk = ObjectId.Null
                        dim1.Dimsd1 = True
                        dim1.Dimsd2 = True
                        dim1.Dimse1 = True
                        dim1.Dimse2 = True
                        dim1.ToDatabase
                        ' Tagged like the label so that XoaGhiChu, whose filter covers DIM* on
                        ' LA.DIM, erases it with the rest.
                        AddXdata(dim1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
                        es.Add(dim1)
                    End If
                Next
            End If
        Next
        Return es
    End Function

    ''' <summary>
    ''' Same forwarding as the first TaoGhiChu overload: one curve, length shown, create-steel form
    ''' height.
    ''' </summary>
    Public Function TaoGhiChu_Pline_TaoThep(st As SteelInfor, cvs As Curve, tr As Transaction, btr As BlockTableRecord, Optional rb As ResultBuffer = Nothing, Optional dimleg As Boolean = False) As List(Of Entity)
        Return TaoGhiChu(st, cvs.ConvertToList, tr, btr, True, rb, dimleg)
    End Function

    ''' <summary>
    ''' Create-steel form builder. It takes the height from that form and picks the anchor like the
    ''' shop builder, but without the width-versus-height test, the step-back for coincident points
    ''' or the flip of a downward direction. The length text comes from st.DAI rather than the
    ''' measured curve, with no rounding step.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu_fom_Tao_Thep(st As SteelInfor, cvs As List(Of Curve), tr As Transaction, btr As BlockTableRecord, Optional len As Boolean = False, Optional rb As ResultBuffer = Nothing, Optional dimleg As Boolean = False) As List(Of Entity)
        '-Cac loai thep khac
        Dim h1 = cao_chu_form_tao_thep()

        ' Prepares the dimension style for h1 before it is looked up by name below.
        Khoi_Tao_Dim_Style_Htext(h1)

        Dim namekt = SYS_DIMSTYLE_SXC & h1
        Dim es As New List(Of Entity)
        Dim ktu = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, namekt, Mat_Bang_Dam.Tbls.TBType.DimStyle)

        For Each cv In cvs
            If Length(cv) <= 5 Then Continue For
            If (st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "") AndAlso st.DAI = "" Then
                '-Khong dien gi
                Continue For
            End If
            '-Thep tron
            Dim fa = 0.5 * Length(cv)
            Dim cvp = cv.GetPointAtDist(0.5 * Length(cv))

            ' The anchor is the curve point nearest the top centre of the bounding box, with the
            ' second point 1 unit further. Curves 1 unit wide or less keep the midpoint, with the
            ' second point 10 units further, clamped to the curve end.
            If (cv.Bounds.Value.Width > 1) Then
                Dim menu_vai_dit = New Point3d(0.5 * cv.Bounds.Value.MinPoint.X + 0.5 * cv.Bounds.Value.MaxPoint.X,
                                           cv.Bounds.Value.MaxPoint.Y, 0)
                cvp = cv.GetClosestPointTo(menu_vai_dit, False)
                fa = Math.Min(cv.GetDistAtPoint(cvp) + 1, Length(cv))
            Else
                fa = Math.Min(Length(cv), fa + 10)
            End If

            Dim cvsp = cvp
            Dim methep = cv.GetPointAtDist(fa)

            ' Swap as in the shop builder; only the direction vector changes, since the circle and
            ' label stay anchored at cvp.
            If cvsp.X > methep.X Or Maths.Eq(cvsp.X, methep.X, 0.1) And cvsp.Y > methep.Y Then
                '----Doi cho ---
                cvsp = methep
                methep = cvp
            End If
            Dim v1 = cvsp.GetVectorTo(methep).GetNormal
            Dim v2 = v1.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
            ' Circle centred h1 to the right of the direction at cvp, for example h1 below cvp for
            ' a left-to-right bar.
            Dim ghichuthep = New Circle(cvp + v2 * h1, Vector3d.ZAxis, h1)
            SetLayer(ghichuthep, LA_KHAC)
            AddXdata(ghichuthep, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
            ghichuthep.ToDatabase(tr, btr)
            es.Add(ghichuthep)

            Dim dbt As New DBText
            dbt.Height = h1
            dbt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
            SetTextStyle(dbt, "STEXT")
            SetLayer(dbt, LA_TEXT)
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.Position = ghichuthep.Center
            dbt.AlignmentPoint = ghichuthep.Center
            dbt.Rotation = v1.AngleOnPlane(New Plane)
            dbt.WidthFactor = 0.7
            dbt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            If IsNN(rb) Then
                dbt.XData = rb
            End If

            AddXdata(dbt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
            dbt.ToDatabase(tr, btr)
            es.Add(dbt)

            Dim dbtk = DirectCast(dbt.Clone, DBText)
            dbtk.HorizontalMode = TextHorizontalMode.TextCenter
            dbtk.VerticalMode = TextVerticalMode.TextBottom
            ' Length comes from st.DAI read as a number with 0 as fallback, written to whole
            ' units: a DAI of 1250.4 shows -L=1250.
            dbtk.TextString = st.SL1 & "%%c" & st.DK & If(String.IsNullOrEmpty(st.A), "", "a" & st.A) & If(len, "-L=" & CDouble(st.DAI, 0).ToString("0"), "")
            dbtk.AlignmentPoint = cvp
            dbtk.ColorIndex = If(Not String.IsNullOrWhiteSpace(st.DK) AndAlso Mat_Bang_Dam.Maths.CInt(st.DK, 0) >= 2, 256, 1)
            AddXdata(dbtk, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
            dbtk.ToDatabase(tr, btr)
            es.Add(dbtk)

            If dimleg AndAlso Mat_Bang_Dam.StringExtensions.Any(st.Block, "th.6", "th.9") Then
                For Each cvi As Curve In Mat_Bang_Dam.Curves.Explode(cv)
                    If Length(cvi) < 5 Then
                        Continue For
                    End If
                    If Maths.Eq(cvi.StartPoint.X, cvi.EndPoint.X, 0.1) Then
                        Dim dim1 = New RotatedDimension(GetAngleTo(cvi.StartPoint, cvi.EndPoint),
                                                        cvi.StartPoint, cvi.EndPoint, cvi.StartPoint, "", ktu)
                        ' Dimension text height here is h1, the form height, divided by Dimscale
                        ' when that is set.
                        Dim nho_vua_scale = h1
                        If nho_vua_scale > 0.001 Then
                            dim1.Dimtxt = nho_vua_scale
                            If dim1.Dimscale > 0.001 Then
                                nho_vua_scale /= dim1.Dimscale
                                dim1.Dimtxt = nho_vua_scale
                            End If
                        End If
                        SetLayer(dim1, "LA.DIM")
                        dim1.Dimblk1 = ObjectId.Null
                        dim1.Dimblk2 = ObjectId.Null
                        dim1.Dimblk = ObjectId.Null
                        dim1.Dimsd1 = True
                        dim1.Dimsd2 = True
                        dim1.Dimse1 = True
                        dim1.Dimse2 = True
                        dim1.ToDatabase
                        AddXdata(dim1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
                        es.Add(dim1)
                    End If
                Next
            End If
        Next
        Return es
    End Function

    ''' <summary>
    ''' General label builder behind the single-curve overloads. It uses the fixed dimension style
    ''' SDIM25, an anchor at mid-length, a height from h0 or the create-steel form, and a length
    ''' from st.DAI. A second layout pass moves the circle and label side by side once the label
    ''' width is known.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu(st As SteelInfor, cvs As List(Of Curve), tr As Transaction, btr As BlockTableRecord,
                              Optional len As Boolean = False, Optional rb As ResultBuffer = Nothing,
                              Optional dimleg As Boolean = False, Optional h0 As Double = -1) As List(Of Entity)
        Dim es As New List(Of Entity)
        Dim namekt = "SDIM25"
        Dim ktu = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, namekt, Mat_Bang_Dam.Tbls.TBType.DimStyle)

        For Each cv In cvs
            If Length(cv) <= 5 Then Continue For
            If (st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "") AndAlso st.DAI = "" Then
                '-Khong dien gi
                Continue For
            End If
            '-Thep tron
            Dim cvp = cv.GetPointAtDist(0.5 * Length(cv))
            ' Direction runs from the midpoint to a point 10 units further, clamped at the end;
            ' with a length above 5, the two are at least 2.5 apart along the curve.
            Dim methep = cv.GetPointAtDist(Math.Min(Length(cv), Length(cv) * 0.5 + 10))
            Dim cvsp = cv.GetPointAtDist(Length(cv) * 0.5)

            '-Kiem tra chieu diem text
            If mdl_MongDonNew.Eq(st.Block, "TH.14") Then
                cvp = New Point3d(0.5 * (cv.Bounds.Value.MinPoint.X + cv.Bounds.Value.MaxPoint.X), cv.Bounds.Value.MinPoint.Y, 0)
                cvsp = cvp
                methep = cvp.Move(10, 0, 0)
            End If

            If cvsp.X > methep.X Or Maths.Eq(cvsp.X, methep.X, 0.1) And cvsp.Y > methep.Y Then
                '----Doi cho ---
                cvsp = methep
                methep = cvp
            End If
            ' chuyen huong goc neu ghi chu thep huong len
            Dim v1 = cvsp.GetVectorTo(methep).GetNormal
            If v1.IsCodirectionalTo(-Vector3d.YAxis, New Tolerance(0.1, 0.1)) Then
                v1 = Vector3d.YAxis
            End If
            Dim v2 = v1.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
            ' A negative h0 (the default -1) means the create-steel form height, and any result is
            ' floored at 0.001; h0 = 50 gives 50.
            Dim h1 As Double = Math.Max(0.001, If(h0 < 0, cao_chu_form_tao_thep(), h0))

            Dim ghichuthep = New Circle(cvp + v2 * h1, Vector3d.ZAxis, h1)
            SetLayer(ghichuthep, LA_KHAC)
            AddXdata(ghichuthep, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
            'Ve cai nay truoc
            ghichuthep.ToDatabase(tr, btr)
            es.Add(ghichuthep)

            Dim dbt As New DBText
            dbt.Height = h1
            dbt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
            SetTextStyle(dbt, "STEXT")
            SetLayer(dbt, LA_TEXT)
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.Position = ghichuthep.Center
            dbt.AlignmentPoint = ghichuthep.Center
            dbt.Rotation = v1.AngleOnPlane(New Plane)
            dbt.WidthFactor = 0.7
            dbt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            If IsNN(rb) Then
                dbt.XData = rb
            End If
            AddXdata(dbt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
            dbt.ToDatabase(tr, btr)
            es.Add(dbt)
            ' Kept so the mark text can follow the circle in the layout pass below.
            Dim dbt_SH As DBText = dbt

            Dim dbtk = DirectCast(dbt.Clone, DBText)
            dbtk.HorizontalMode = TextHorizontalMode.TextCenter
            dbtk.VerticalMode = TextVerticalMode.TextBottom
            If mdl_MongDonNew.Eq(st.Block, "TH.14") Then
                ' For TH.14 the stored length is recomputed as 2*L1 + 2*L2 + 2*M and assigned to
                ' st.DAI before the label reads it; for example, 300, 500 and 100 give 1800.
                st.DAI = (CDouble(st.L1, 0) * 2 + CDouble(st.L2, 0) * 2 + 2 * CDouble(st.M, 0)).ToString("0")
            End If
            Dim sau_lam_tron = 0
            ' Only the create-steel form supplies the rounding step here.
            Try
                If Not Tao_Thep.MyCommands._TaoThepWPF Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue Is Nothing Then
                    Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, sau_lam_tron)
                End If
            Catch ex As System.Exception
                sau_lam_tron = 0
            End Try
            dbtk.TextString = st.SL1 & "%%c" & st.DK & If(String.IsNullOrEmpty(st.A), "", "a" & st.A) & If(len, "-L=" & If(sau_lam_tron > 0, SteelInfor.Round(CDouble(st.DAI, 0), sau_lam_tron).ToString("0"), CDouble(st.DAI, 0).ToString("0")), "")
            dbtk.AlignmentPoint = cvp
            ' Overrides the bottom alignment set on the clone, so the label is centred vertically
            ' on its alignment point.
            dbtk.VerticalMode = TextVerticalMode.TextVerticalMid
            dbtk.ColorIndex = If(Not String.IsNullOrWhiteSpace(st.DK) AndAlso Mat_Bang_Dam.Maths.CInt(st.DK, 0) >= 2, 256, 1)
            AddXdata(dbtk, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
            dbtk.ToDatabase(tr, btr)
            es.Add(dbtk)

            If True Then
                ' The label width is measured on an unrotated clone. The bounds of rotated text
                ' are axis-aligned and would be wider than the text itself.
                Dim dim_vl = DirectCast(dbtk.Clone, DBText)
                dim_vl.Rotation = 0
                Dim wd = dim_vl.Bounds.Value.Width
                If mdl_MongDonNew.Eq(st.Block, "TH.14") Then
                    ' TH.14: the circle moves back along the text direction by half the label
                    ' width plus the radius plus 0.25*h1, then 1.1*h1 to the v2 side. The label
                    ' shifts the same 1.1*h1 to that side.
                    ghichuthep.Center = cvp.Polar(dbtk.Rotation + Math.PI,
                                              wd / 2 + ghichuthep.Radius + 0.25 * h1).Polar(dbtk.Rotation - Math.PI / 2,
                                                                                            1.1 * h1)
                    dbt_SH.AlignmentPoint = ghichuthep.Center
                    dbtk.AlignmentPoint = cvp + v2 * 1.1 * h1
                Else
                    ' Other blocks: the gap uses the larger of the radius and half the mark width,
                    ' plus 0.5*h1, and both move 1.1*h1 to the -v2 side. Example with rotation 0,
                    ' h1 200, label width 1000 and mark width 150: _rmod is 300, the circle centre
                    ' lands at cvp + (-800, 220) and the label centre at cvp + (0, 220). That
                    ' leaves 100 between the circle edge and the label start.
                    Dim dim_sh As DBText = DirectCast(dbt_SH.Clone, DBText)
                    dim_sh.Rotation = 0
                    Dim wd_sh = If(dim_sh.Bounds.HasValue, dim_sh.Bounds.Value.Width, 2 * ghichuthep.Radius)
                    Dim _rmod = Math.Max(ghichuthep.Radius, wd_sh / 2) + 0.5 * h1
                    ghichuthep.Center = cvp.Polar(dbtk.Rotation + Math.PI,
                                          wd / 2 + _rmod).Polar(dbtk.Rotation + Math.PI / 2,
                                                                                           1.1 * h1)
                    dbt_SH.AlignmentPoint = ghichuthep.Center
                    dbtk.AlignmentPoint = cvp - v2 * 1.1 * h1
                End If

            End If


            If dimleg AndAlso Mat_Bang_Dam.StringExtensions.Any(st.Block, "th.6", "th.9") Then
                For Each cvi As Curve In Mat_Bang_Dam.Curves.Explode(cv)
                    If Length(cvi) < 5 Then
                        Continue For
                    End If
                    If Maths.Eq(cvi.StartPoint.X, cvi.EndPoint.X, 0.1) Then
                        Dim dim1 = New RotatedDimension(GetAngleTo(cvi.StartPoint, cvi.EndPoint),
                                                        cvi.StartPoint, cvi.EndPoint, cvi.StartPoint, "", ktu)
                        ' Leg dimension height here is the slab form scale times 2.5, not h1.
                        Dim nho_vua_scale = cao_chu_ghi_chu_thep_Form_ve_san()
                        nho_vua_scale = Math.Max(1, nho_vua_scale)
                        If nho_vua_scale > 0.001 Then
                            dim1.Dimtxt = nho_vua_scale
                            If dim1.Dimscale > 0.001 Then
                                nho_vua_scale /= dim1.Dimscale
                                dim1.Dimtxt = nho_vua_scale
                            End If
                        End If
                        SetLayer(dim1, "LA.DIM")
                        dim1.Dimblk1 = ObjectId.Null
                        dim1.Dimblk2 = ObjectId.Null
                        dim1.Dimblk = ObjectId.Null
                        dim1.Dimsd1 = True
                        dim1.Dimsd2 = True
                        dim1.Dimse1 = True
                        dim1.Dimse2 = True
                        dim1.ToDatabase
                        AddXdata(dim1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
                        es.Add(dim1)
                    End If
                Next
            End If
        Next
        Return es
    End Function

    ''' <summary>
    ''' Variant that places the note on the longest straight piece of the curve, with the anchor at
    ''' that segment's midpoint and the direction along it. The circle sits before the label start,
    ''' and both go to the v2 side, h1 away, which is below the segment when it runs left to right.
    ''' </summary>
    <Extension()>
    Public Function TaoGhiChu_DUOI(st As SteelInfor, cvs As List(Of Curve), tr As Transaction, btr As BlockTableRecord,
                              Optional len As Boolean = False, Optional rb As ResultBuffer = Nothing,
                              Optional dimleg As Boolean = False, Optional h0 As Double = -1) As List(Of Entity)
        Dim es As New List(Of Entity)
        Dim namekt = "SDIM25"
        Dim ktu = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, namekt, Mat_Bang_Dam.Tbls.TBType.DimStyle)

        For Each cv In cvs
            If Length(cv) <= 5 Then Continue For
            If (st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "") AndAlso st.DAI = "" Then
                '-Khong dien gi
                Continue For
            End If
            '-Thep tron
            Dim segP1 As Point3d, segP2 As Point3d
            ' Fills segP1 and segP2 with the chosen straight segment; see TimDoanDaiNhat_DUOI.
            TimDoanDaiNhat_DUOI(cv, segP1, segP2)
            Dim cvp = MidPointTo(segP1, segP2, 0.5)
            Dim cvsp = segP1
            Dim methep = segP2

            If cvsp.X > methep.X Or Maths.Eq(cvsp.X, methep.X, 0.1) And cvsp.Y > methep.Y Then
                '----Doi cho ---
                cvsp = methep
                methep = segP1
            End If
            ' chuyen huong goc neu ghi chu thep huong len
            Dim v1 = cvsp.GetVectorTo(methep).GetNormal
            If v1.IsCodirectionalTo(-Vector3d.YAxis, New Tolerance(0.1, 0.1)) Then
                v1 = Vector3d.YAxis
            End If
            Dim v2 = v1.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
            Dim h1 As Double = Math.Max(0.001, If(h0 < 0, cao_chu_form_tao_thep(), h0))
            ' Offset multiplier for both the circle and the label in the layout pass; 1 puts them
            ' h1 from the anchor.
            Dim _mul As Double = 1
            Dim ghichuthep = New Circle(cvp + v2 * h1, Vector3d.ZAxis, h1)
            SetLayer(ghichuthep, LA_KHAC)
            AddXdata(ghichuthep, "MIVELIA.TTH.NOTE", "CC", cv.ObjectId)
            'Ve cai nay truoc
            ghichuthep.ToDatabase(tr, btr)
            es.Add(ghichuthep)

            Dim dbt As New DBText
            dbt.Height = h1
            dbt.TextString = If(Not String.IsNullOrWhiteSpace(st.SH), st.SH, "???")
            SetTextStyle(dbt, "STEXT")
            SetLayer(dbt, LA_TEXT)
            dbt.VerticalMode = TextVerticalMode.TextVerticalMid
            dbt.HorizontalMode = TextHorizontalMode.TextCenter
            dbt.Position = ghichuthep.Center
            dbt.AlignmentPoint = ghichuthep.Center
            dbt.Rotation = v1.AngleOnPlane(New Plane)
            dbt.WidthFactor = 0.7
            dbt.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            If IsNN(rb) Then
                dbt.XData = rb
            End If
            AddXdata(dbt, "MIVELIA.TTH.NOTE", "SH", cv.ObjectId)
            dbt.ToDatabase(tr, btr)
            es.Add(dbt)
            Dim dbt_SH As DBText = dbt

            Dim dbtk = DirectCast(dbt.Clone, DBText)
            dbtk.HorizontalMode = TextHorizontalMode.TextCenter
            dbtk.VerticalMode = TextVerticalMode.TextBottom
            ' Length recomputed for TH.14 as in TaoGhiChu, although the layout below has no TH.14
            ' branch.
            If mdl_MongDonNew.Eq(st.Block, "TH.14") Then
                st.DAI = (CDouble(st.L1, 0) * 2 + CDouble(st.L2, 0) * 2 + 2 * CDouble(st.M, 0)).ToString("0")
            End If
            Dim sau_lam_tron = 0
            Try
                If Not Tao_Thep.MyCommands._TaoThepWPF Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL Is Nothing AndAlso Not Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue Is Nothing Then
                    Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, sau_lam_tron)
                End If
            Catch ex As System.Exception
                sau_lam_tron = 0
            End Try
            dbtk.TextString = st.SL1 & "%%c" & st.DK & If(String.IsNullOrEmpty(st.A), "", "a" & st.A) & If(len, "-L=" & If(sau_lam_tron > 0, SteelInfor.Round(CDouble(st.DAI, 0), sau_lam_tron).ToString("0"), CDouble(st.DAI, 0).ToString("0")), "")
            dbtk.AlignmentPoint = cvp
            dbtk.VerticalMode = TextVerticalMode.TextVerticalMid
            dbtk.ColorIndex = If(Not String.IsNullOrWhiteSpace(st.DK) AndAlso Mat_Bang_Dam.Maths.CInt(st.DK, 0) >= 2, 256, 1)
            AddXdata(dbtk, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
            dbtk.ToDatabase(tr, btr)
            es.Add(dbtk)

            If True Then
                Dim dim_vl = DirectCast(dbtk.Clone, DBText)
                dim_vl.Rotation = 0
                Dim wd = dim_vl.Bounds.Value.Width


                Dim dim_sh As DBText = DirectCast(dbt_SH.Clone, DBText)
                dim_sh.Rotation = 0
                Dim wd_sh = If(dim_sh.Bounds.HasValue, dim_sh.Bounds.Value.Width, 2 * ghichuthep.Radius)
                Dim _rmod = Math.Max(ghichuthep.Radius, wd_sh / 2) + 0.5 * h1
                ' Same spacing as the non-TH.14 case of TaoGhiChu (the larger of radius and half
                ' mark width, plus 0.5*h1), but both are moved _mul*h1 toward v2.
                ghichuthep.Center = cvp.Polar(dbtk.Rotation + Math.PI,
                                          wd / 2 + _rmod).Polar(dbtk.Rotation - Math.PI / 2,
                                                                                         _mul * h1)
                dbt_SH.AlignmentPoint = ghichuthep.Center
                dbtk.AlignmentPoint = cvp + v2 * _mul * h1


            End If


            If dimleg AndAlso Mat_Bang_Dam.StringExtensions.Any(st.Block, "th.6", "th.9") Then
                For Each cvi As Curve In Mat_Bang_Dam.Curves.Explode(cv)
                    If Length(cvi) < 5 Then
                        Continue For
                    End If
                    If Maths.Eq(cvi.StartPoint.X, cvi.EndPoint.X, 0.1) Then
                        Dim dim1 = New RotatedDimension(GetAngleTo(cvi.StartPoint, cvi.EndPoint),
                                                        cvi.StartPoint, cvi.EndPoint, cvi.StartPoint, "", ktu)
                        Dim nho_vua_scale = cao_chu_ghi_chu_thep_Form_ve_san()
                        nho_vua_scale = Math.Max(1, nho_vua_scale)
                        If nho_vua_scale > 0.001 Then
                            dim1.Dimtxt = nho_vua_scale
                            If dim1.Dimscale > 0.001 Then
                                nho_vua_scale /= dim1.Dimscale
                                dim1.Dimtxt = nho_vua_scale
                            End If
                        End If
                        SetLayer(dim1, "LA.DIM")
                        dim1.Dimblk1 = ObjectId.Null
                        dim1.Dimblk2 = ObjectId.Null
                        dim1.Dimblk = ObjectId.Null
                        dim1.Dimsd1 = True
                        dim1.Dimsd2 = True
                        dim1.Dimse1 = True
                        dim1.Dimse2 = True
                        dim1.ToDatabase
                        AddXdata(dim1, "MIVELIA.TTH.NOTE", "SL1DK", cv.ObjectId)
                        es.Add(dim1)
                    End If
                Next
            End If
        Next
        Return es
    End Function

    ''' <summary>
    ''' Picks the two points that set the note direction. A Line gives its own endpoints. A polyline
    ''' with two or more vertices gives its longest straight segment, skipping arcs, and ties keep
    ''' the first found. Any other curve gives its midpoint and a point 10 units further, clamped to
    ''' the end.
    ''' </summary>
    Private Sub TimDoanDaiNhat_DUOI(cv As Curve, ByRef segP1 As Point3d, ByRef segP2 As Point3d)
        Dim ln = TryCast(cv, Line)
        If Not ln Is Nothing Then
            segP1 = ln.StartPoint
            segP2 = ln.EndPoint
            Return
        End If

        Dim pl = TryCast(cv, Polyline)
        If Not pl Is Nothing AndAlso pl.NumberOfVertices >= 2 Then
            Dim maxLen = -1.0

            ' Starts from the first segment's ends, so a polyline made only of arcs still yields a
            ' direction.
            segP1 = pl.GetPoint3dAt(0)
            segP2 = pl.GetPoint3dAt(Math.Min(1, pl.NumberOfVertices - 1))

            ' Segments 0 to n-2 are checked, so the closing segment of a closed polyline is not
            ' among them.
            For i As Integer = 0 To pl.NumberOfVertices - 2
                If pl.GetSegmentType(i) = SegmentType.Arc Then Continue For

                Dim segLn = pl.GetLineSegmentAt(i)
                If segLn.Length > maxLen Then
                    maxLen = segLn.Length
                    segP1 = segLn.StartPoint
                    segP2 = segLn.EndPoint
                End If
            Next
            Return
        End If

        segP1 = cv.GetPointAtDist(0.5 * Length(cv))
        segP2 = cv.GetPointAtDist(Math.Min(Length(cv), 0.5 * Length(cv) + 10))
    End Sub

End Module
End Namespace
