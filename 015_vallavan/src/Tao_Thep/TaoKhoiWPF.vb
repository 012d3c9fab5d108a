' A WPF palette control for choosing a 3D block shape (Khoi3d), editing its dimensions, and
' drawing or tagging AutoCAD curves with it. Loading restores the last chosen shape from saved
' settings and MyPlugin.KhoiInfos into CurrentSteel. SetImage then shows the shape's preview and
' decides which dimension textboxes are visible and editable for the shape type and its
' LoaiMatCat. ReadSteel copies a Khoi3d into the fields and WriteSteel copies the fields back, and
' every draw or save button calls WriteSteel first so CurrentSteel holds what the form shows.
' Other buttons summarize tagged polylines in the drawing and send view commands to the active
' document.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.HinhKhoi3d
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep
''' <summary>
''' Code-behind for the XAML control; the named controls (TenCK, LoaiKhoi, L1…V4, bChonThep and so
''' on) come from the markup that InitializeComponent loads.
''' </summary>
Public Class TaoKhoiWPF
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Section name passed to every GetSetting call here; the key is the display name of
    ''' Khoi3dType.KhongXacDinh, so the remembered shape is stored under that label.
    ''' </summary>
    Public Const K3D As String = "K3D"
    ''' <summary>
    ''' Shape being edited; SetImage, Calculate, WriteSteel, the save and draw buttons all read or
    ''' mutate this one object, and Loaded or ReadSteel replace it.
    ''' </summary>
    Public Property CurrentSteel As New Khoi3d
    ''' <summary>
    ''' Dimension textboxes that SetImage shows, hides and enables and that Calculate sums; it is
    ''' filled in UserControl_Initialized.
    ''' </summary>
    Private VisibleTextbox As New List(Of TextBox)
    ''' <summary>
    ''' Fills the quantity combo with 1 to 20 and hooks TextChanged on each dimension box to
    ''' Calculate, whose returned total is discarded by the handler.
    ''' </summary>
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)

        SoluongCK.ItemsSource = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20}

        VisibleTextbox = New List(Of TextBox) From {L1, L2, L3, H, H1, H2, H3, B1, B2, B3, D, S, V, V1, V2, V3, V4}
        For Each txt In VisibleTextbox
            AddHandler txt.TextChanged, Function(s1 As Object, e1 As TextChangedEventArgs) Calculate()
        Next
    End Sub
    ''' <summary>
    ''' Reverse of GetRealName over SupportSteelDrawing; an unknown label gives the enum's default
    ''' value rather than Nothing.
    ''' </summary>
    Function GetRealType(lk As String) As Khoi3dType
        Return Khoi3d.SupportSteelDrawing.FirstOrDefault(Function(x) lk = GetRealName(x))
    End Function
    ''' <summary>
    ''' These Vietnamese labels are the combo items, the values stored in settings and the keys
    ''' GetRealType matches, so changing one breaks the round trip; any unlisted type, KhongXacDinh
    ''' included, maps to the "Không xác định" label.
    ''' </summary>
    Function GetRealName(lk As Khoi3dType) As String
        Select Case lk
            Case Khoi3dType.Hinh5Canh
                Return "Hình 5 cạnh"
            Case Khoi3dType.Hinh6Canh
                Return "Hình 6 cạnh"
            Case Khoi3dType.HinhMong
                Return "Hình móng"
            Case Khoi3dType.HinhHopChuNhat
                Return "Hình hộp chữ nhật"
            Case Khoi3dType.HinhMongDon
                Return "Hình móng đơn"
            Case Khoi3dType.HinhTruTron
                Return "Hình trụ tròn"
            Case Else
                Return "Không xác định"
        End Select


    End Function
    ''' <summary>
    ''' One label per supported type in SupportSteelDrawing order; SetImage selects the combo item
    ''' with IndexOf on this list, so it must stay the combo's ItemsSource.
    ''' </summary>
    Public Property CacLoaiKhoi As List(Of String) = (Khoi3d.SupportSteelDrawing.Select(Function(x) GetRealName(x))).ToList
#Region "Form utils"

    ''' <summary>
    ''' Binds the shape list, registers the listed controls with PaletteUtils for persisted values,
    ''' then chooses CurrentSteel from the remembered shape name.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        LoaiKhoi.ItemsSource = CacLoaiKhoi


        PaletteUtils.AssignSaveAndGetSettings(
        New List(Of UIElement) From {TenCK, SoluongCK, LoaiKhoi, SH, SL1, Volumn, L1, L2, L3, H, H1, H2, H3, B1, B2, B3, D, S, V, V1, V2, V3, V4,
        CcoHienthikhoi}, "SXCAD.TKT", Me.GetType().Name
        )
        ' dts is the remembered display name; it is compared against GetRealName of each KhoiInfos
        ' entry.
        Dim dts = GetSetting("ObveRia\IXSATOR\TaoThep", K3D, GetRealName(Khoi3dType.KhongXacDinh), "")
        ' A matching KhoiInfos entry is used by reference, so later edits to CurrentSteel change
        ' that shared entry; only the fallback first entry is cloned.
        CurrentSteel =
        If(MyPlugin.KhoiInfos.Any(Function(x) GetRealName(x.LoaiKhoi) = dts),
        MyPlugin.KhoiInfos.FirstOrDefault(Function(x) GetRealName(x.LoaiKhoi) = dts),
       CloneObjects.CloneObj(MyPlugin.KhoiInfos.FirstOrDefault())
       )
        ' Covers the case where the chosen or cloned entry is Nothing, giving a bare Khoi3d whose
        ' Block comes from the same setting.
        If CurrentSteel Is Nothing Then
            CurrentSteel = New Khoi3d With {.Block = GetSetting("ObveRia\IXSATOR\TaoThep", K3D, GetRealName(Khoi3dType.KhongXacDinh), "")}
        End If

        ' Runs before the SelectionChanged handler is attached, so the SelectedIndex it sets does
        ' not overwrite CurrentSteel.Block with an enum name.
        SetImage()
        ' On a user pick, the label is turned back into a type; Block becomes the enum's name,
        ' e.g. choosing "Hình móng" sets LoaiKhoi = HinhMong and Block = "HinhMong", then SetImage
        ' refreshes the preview and fields.
        AddHandler LoaiKhoi.SelectionChanged,
                              Sub(s As Object, e1 As Controls.SelectionChangedEventArgs)
                                  ' Only Autodesk.AutoCAD.Runtime.Exception is caught here; other
                                  ' exception types propagate out of the handler.
                                  Try
                                      Dim lkName = LoaiKhoi.SelectedItem.ToString(), lk = GetRealType(lkName)
                                      CurrentSteel.LoaiKhoi = lk
                                      CurrentSteel.Block = lk.ToString

                                      SetImage()
                                  Catch ex As Autodesk.AutoCAD.Runtime.Exception

                                  End Try

                              End Sub
        ' Second refresh after the handler is attached; it selects the same index, so no
        ' SelectionChanged is raised by it.
        SetImage()

    End Sub
    ''' <summary>
    ''' Loads a shape into the form; FreeCalculate makes each TextChanged-triggered Calculate return
    ''' 0 at once while the many fields are assigned.
    ''' </summary>
    Public Sub ReadSteel(steel As Khoi3d)
        FreeCalculate = True
        TenCK.Text = steel.CauKien
        SoluongCK.Text = steel.SLCauKien
        SH.Text = steel.SH
        ' Stored volume is scaled by 1e-9 and rounded to 3 places, e.g. 1,234,567,890 shows as
        ' 1.235; WriteSteel multiplies back by 1e9, so a round trip stores 1,235,000,000.
        Volumn.Text = Math.Round(steel.Volumn * 0.000000001, 3)
        ' Formwork value is scaled by 1e-6 and rounded to 3 places, the inverse of WriteSteel's
        ' 1e6 factor.
        VanKhuon.Text = Math.Round(steel.VanKhuon * 0.000001, 3)
        SL1.Text = steel.SL1
        L1.Text = steel.L1
        L2.Text = steel.L2
        L3.Text = steel.L3
        H.Text = steel.H
        H1.Text = steel.H1
        H2.Text = steel.H2
        H3.Text = steel.H3
        D.Text = steel.D
        S.Text = steel.S

        B1.Text = steel.B1
        B2.Text = steel.B2
        B3.Text = steel.B3

        V.Text = steel.V
        V1.Text = steel.V1
        V2.Text = steel.V2
        V3.Text = steel.V3
        V4.Text = steel.V4

        ' Assigned after the fields so SetImage works on the loaded shape; the caller's object
        ' becomes CurrentSteel itself.
        CurrentSteel = steel
        If MyPlugin.KhoiInfos.Any(Function(x) x.Block = GetSetting("ObveRia\IXSATOR\TaoThep",
            K3D, GetRealName(Khoi3dType.KhongXacDinh), "")) Then
        End If
        ' Reapplies preview, combo selection and field visibility for the new shape before
        ' calculation is allowed again.
        SetImage()
        FreeCalculate = False
    End Sub
    ''' <summary>
    ''' Copies form text into steel; unparsable numbers become 0 through the CDouble and ToInt
    ''' fallbacks, and every shown caller passes CurrentSteel.
    ''' </summary>
    Sub WriteSteel(steel As Khoi3d)
        If CurrentSteel Is Nothing Then
            CurrentSteel = New Khoi3d With {.Block = GetSetting("ObveRia\IXSATOR\TaoThep",
            K3D, GetRealName(Khoi3dType.KhongXacDinh), "")}
        End If
        If steel Is Nothing Then
            steel = New Khoi3d With {.Block = GetSetting("ObveRia\IXSATOR\TaoThep",
            K3D, GetRealName(Khoi3dType.KhongXacDinh), "")}
        End If
        ' When steel is CurrentSteel this reassigns the same Block; for another object it copies
        ' the form's current block name.
        If CurrentSteel IsNot Nothing Then steel.Block = CurrentSteel.Block
        steel.CauKien = TenCK.Text
        steel.SH = SH.Text
        steel.SL1 = SL1.Text
        ' Total count is per-part count times part quantity, e.g. SL1 "3" and quantity "4" give
        ' "12"; a non-numeric value in either gives "0".
        steel.SLA = (Maths.ToInt(SL1.Text, 0) * Maths.ToInt(SoluongCK.Text, 0)).ToString()
        ' Inverse of ReadSteel's display scaling: 2.5 in the box is stored as 2,500,000,000.
        steel.Volumn =
                            Maths.CDouble(Volumn.Text, 0) * 1000000000.0

        steel.VanKhuon = Maths.CDouble(VanKhuon.Text, 0) * 1000000.0
        steel.L1 = Maths.CDouble(L1.Text, 0)
        steel.L2 = Maths.CDouble(L2.Text, 0)
        steel.L3 = Maths.CDouble(L3.Text, 0)
        steel.H = Maths.CDouble(H.Text, 0)
        steel.H1 = Maths.CDouble(H1.Text, 0)
        steel.H2 = Maths.CDouble(H2.Text, 0)
        steel.H3 = Maths.CDouble(H3.Text, 0)

        steel.B1 = Maths.CDouble(B1.Text, 0)
        steel.B2 = Maths.CDouble(B2.Text, 0)
        steel.B3 = Maths.CDouble(B3.Text, 0)

        steel.V = Maths.CDouble(V.Text, 0)
        steel.V1 = Maths.CDouble(V1.Text, 0)
        steel.V2 = Maths.CDouble(V2.Text, 0)
        steel.V3 = Maths.CDouble(V3.Text, 0)
        steel.V4 = Maths.CDouble(V4.Text, 0)

        steel.D = (Maths.CDouble(D.Text, 0))
        steel.S = (Maths.CDouble(S.Text, 0))

    End Sub
    ''' <summary>
    ''' Refreshes the form from CurrentSteel: normalizes Block, takes the preview image from
    ''' KhoiInfos, selects the combo entry, then sets visibility and editability of each dimension
    ''' box.
    ''' </summary>
    Private Sub SetImage()
        If CurrentSteel Is Nothing Then
            EDs.WriteLine("CurrentSteel=null", "")
            Exit Sub
        End If

        If String.IsNullOrEmpty(CurrentSteel.Block) = False Then
            ' Dots are turned into underscores before matching KhoiInfos by Block, e.g. "A.B"
            ' becomes "A_B".
            CurrentSteel.Block = CurrentSteel.Block.Replace(".", "_")
        End If
        ' The image is replaced only when some KhoiInfos entry has the same Block; otherwise the
        ' existing image is kept.
        If MyPlugin.KhoiInfos.Any(Function(x) x.Block = CurrentSteel.Block) Then CurrentSteel.Image = MyPlugin.KhoiInfos.FirstOrDefault(Function(x) x.Block = CurrentSteel.Block).Image

        ' The button content is replaced only when IsNN holds for the image; otherwise the
        ' previous preview stays.
        If CurrentSteel.Image.IsNN() Then
            Dim img = New System.Windows.Controls.Image
            img.Source = Tao_Thep.Extras.ToImageSource(CurrentSteel.Image)
            img.Stretch = Media.Stretch.Fill
            bChonThep.Content = img
        End If
        If CurrentSteel IsNot Nothing Then
            EDs.WriteLine("CurrentSteel.LoaiKhoi=" & CurrentSteel.LoaiKhoi, "")
            ' IndexOf gives -1 for a type not in CacLoaiKhoi, which clears the selection; once the
            ' Loaded handler is attached, a changed index raises SelectionChanged, which rewrites
            ' LoaiKhoi and Block and calls SetImage again.
            LoaiKhoi.SelectedIndex = CacLoaiKhoi.IndexOf(GetRealName(CurrentSteel.LoaiKhoi))
            ' Only types with a BlockTH entry get visibility rules; for others every textbox keeps
            ' its previous state.
            If Khoi3d.BlockTH.ContainsKey(CurrentSteel.LoaiKhoi) Then
                Dim alowProps = Khoi3d.BlockTH.Item(CurrentSteel.LoaiKhoi)
                For Each ctrl In VisibleTextbox
                    ' Boxes whose Name is listed in BlockTH for the type are shown; the rest are
                    ' Hidden, which keeps their layout space.
                    ctrl.Visibility =
                        If(alowProps.Contains(ctrl.Name), System.Windows.Visibility.Visible, System.Windows.Visibility.Hidden)

                    ' Reset first so a disable from the previous shape or section does not carry
                    ' over; visible boxes then stay enabled unless a rule below applies.
                    ctrl.IsEnabled = True
                    If ctrl.Visibility = System.Windows.Visibility.Visible Then

                        ' The shape type and LoaiMatCat (MB, MD or MC) together decide which
                        ' visible boxes stay editable, through the names passed to Name.Any; a
                        ' type or section not listed here leaves them all enabled.
                        If CurrentSteel.LoaiKhoi = Khoi3dType.HinhHopChuNhat Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ctrl.IsEnabled = ctrl.Name.Any("L1")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled = ctrl.Name.Any("L2")
                            End If
                        ElseIf CurrentSteel.LoaiKhoi = Khoi3dType.HinhMong Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H1") OrElse ctrl.Name.Any("H2")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("B1") OrElse ctrl.Name.Any("B2") OrElse ctrl.Name.Any("B3")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("L1") OrElse ctrl.Name.Any("L2") OrElse ctrl.Name.Any("L3")
                            End If
                        ElseIf CurrentSteel.LoaiKhoi = Khoi3dType.HinhMongDon Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H1") OrElse ctrl.Name.Any("H2") OrElse ctrl.Name.Any("H3")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ctrl.IsEnabled = ctrl.Name.Any("B1") OrElse ctrl.Name.Any("B2") OrElse ctrl.Name.Any("B3") OrElse ctrl.Name.Any("V3") OrElse ctrl.Name.Any("V4")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled = ctrl.Name.Any("L1") OrElse ctrl.Name.Any("L2") OrElse ctrl.Name.Any("L3") OrElse ctrl.Name.Any("V2") OrElse ctrl.Name.Any("V1")
                            End If
                        ElseIf CurrentSteel.LoaiKhoi = Khoi3dType.HinhTruTron Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ' For the cylinder in the MD or MC section every visible box is
                                ' read-only.
                                ctrl.IsEnabled = False
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled = False
                            End If
                        ElseIf CurrentSteel.LoaiKhoi = Khoi3dType.Hinh5Canh Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("L1") OrElse ctrl.Name.Any("V2") OrElse ctrl.Name.Any("V1")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("L2") OrElse ctrl.Name.Any("V2") OrElse ctrl.Name.Any("V1")
                            End If
                        ElseIf CurrentSteel.LoaiKhoi = Khoi3dType.Hinh6Canh Then
                            If CurrentSteel.LoaiMatCat = MBMDMC.MB Then
                                ctrl.IsEnabled = ctrl.Name.Any("H")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MD Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("L1") OrElse ctrl.Name.Any("V1") OrElse ctrl.Name.Any("V2") OrElse ctrl.Name.Any("V3") OrElse ctrl.Name.Any("V4")
                            End If
                            If CurrentSteel.LoaiMatCat = MBMDMC.MC Then
                                ctrl.IsEnabled =
                                    ctrl.Name.Any("L2") OrElse ctrl.Name.Any("V1") OrElse ctrl.Name.Any("V2") OrElse ctrl.Name.Any("V3") OrElse ctrl.Name.Any("V4")
                            End If
                        End If

                    End If

                Next
            End If
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Set only by ReadSteel while it fills the fields, so Calculate skips work during bulk
    ''' assignment.
    ''' </summary>
    Dim FreeCalculate As Boolean = False
#Region "Form function"
    ''' <summary>
    ''' Tinh tong so
    ''' </summary>
    ''' <returns></returns>
    Function Calculate() As Double
        ' Returns 0 while ReadSteel runs or without a shape; otherwise Defs.SumVis totals over the
        ' block name and the textboxes, and a total of 0 or less is echoed to the editor.
        If FreeCalculate Then Return 0
        If CurrentSteel Is Nothing Then Return 0
        Dim bl = CurrentSteel.Block
        Dim t = Defs.SumVis(bl, VisibleTextbox)
        If t > 0 Then
        Else
            EDs.WriteLine("t=" & t, "")
        End If

        Return t
    End Function
    ''' <summary>
    ''' Sends the Khoi3d command to the active document; nothing happens when no document is open.
    ''' </summary>
    Private Sub bChonThep_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument

        If doc Is Nothing Then
            Exit Sub
        End If
        ' The trailing space acts as Enter; the three False flags leave the document unactivated,
        ' do not wrap up an inactive document and do not echo the command.
        doc.SendStringToExecute("_.Khoi3d ", False, False, False)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Re-enables every visible dimension box, undoing the section-based disabling from SetImage;
    ''' hidden boxes are left untouched.
    ''' </summary>
    Private Sub bThongKe_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        For Each txt In VisibleTextbox
            If txt.Visibility = System.Windows.Visibility.Visible Then txt.IsEnabled = True
        Next
    End Sub

#Region "bSaveSteel_Click"
    ''' <summary>
    ''' Ghi len cac thep duoc chon 
    ''' </summary>
    ''' <remarks></remarks>
    Public IDS As New List(Of ObjectId)

    ''' <summary>
    ''' Writes the form into CurrentSteel, then in a single transaction under a document lock opens
    ''' each entry of IDS for write and stores the shape on it with SaveTo; null or erased ids are
    ''' skipped and an empty IDS does nothing.
    ''' </summary>
    Private Sub bSaveSteel_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If IDS Is Nothing OrElse IDS.Count = 0 Then Exit Sub
        WriteSteel(CurrentSteel)
        Using EDs.DOC().LockDocument()
            Using t As Transaction = Curs.Start(Nothing)
                For Each id In IDS
                    If id.IsNull OrElse id.IsErased Then Continue For
                    Dim ent = TryCast(t.GetObject(id, OpenMode.ForWrite, False, True), Curve)
                    CurrentSteel.SaveTo(ent)
                Next
                ' Committed once after the loop, so every entity is updated together.
                t.Commit()
            End Using
        End Using
    End Sub
#End Region


    ''' <summary>
    ''' Draws the plan-view curves: DrawCurve's first curve is shifted so its bounding-box minimum
    ''' lands at the origin and tagged MB, the second is shifted by the opposite vector, the jig
    ''' picks a placement and both are moved there and added to the drawing.
    ''' </summary>
    Private Sub bDrawThep_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        WriteSteel(CurrentSteel)

        ' The unsupported-type message is informational only; drawing still proceeds afterwards.
        If HinhKhoi3d.Khoi3d.SupportSteelDrawing.Contains(CurrentSteel.LoaiKhoi) = False Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block,
           MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
           "sxCAD | Thống kê thép | www.cadtools.example")
        End If
        If CurrentSteel Is Nothing Then Return
        Using EDs.DOC().LockDocument()
            Dim dbs As New DBObjectCollection
            Dim c2 As Curve = Nothing
            Dim curves = CurrentSteel.DrawCurve()
            Dim c1 = curves.FirstOrDefault()
            If c1 IsNot Nothing Then
                Dim S As Vector3d = c1.Bounds.Value.MinPoint.GetAsVector
                ' Example: a first curve with minimum point (100, 50) is moved to start at (0, 0),
                ' and the second curve is then moved by +(100, 50).
                c1.TransformBy(Matrix3d.Displacement(-S))
                Xdatas.AddXdata(c1, "MIVELIA.HK3.TCT.MB", 1)
                dbs.Add(c1)
                If curves.Count > 1 Then
                    c2 = curves(1)
                    c2.TransformBy(Matrix3d.Displacement(S))
                    dbs.Add(c2)
                End If
            End If

            If dbs.Count > 0 Then

                Dim ref As String = ""
                Dim pbp As Point3d = Point3d.Origin
                ' pbp starts at the origin and is then used as the placement offset for every
                ' collected curve; any status other than OK stops without adding anything.
                Dim rc = Jigs.JigTranslationWithoutBasePoint(dbs, pbp, "", ref, "Chon diem dat: ")
                If rc <> PromptStatus.OK Then
                    Exit Sub
                End If

                Dim acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                For Each c1 In dbs
                    c1.TransformBy(Matrix3d.Displacement(pbp.GetAsVector))

                    ' Only curves other than the second one get the shape data through SaveTo, so
                    ' the tagged first curve carries the Khoi3d values.
                    If c1 IsNot c2 Then CurrentSteel.SaveTo(c1)
                    c1.ToDatabase(Nothing, Nothing)
                Next

            End If

        End Using
        Exit Sub

    End Sub
    ''' <summary>
    ''' Draws a single section entity from DrawMBMC(True), tags it MD, stores the shape on it and
    ''' adds it to the drawing after the user places it.
    ''' </summary>
    Private Sub bDrawThep1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        WriteSteel(CurrentSteel)

        If HinhKhoi3d.Khoi3d.SupportSteelDrawing.Contains(CurrentSteel.LoaiKhoi) = False Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block,
           MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
           "sxCAD | Thống kê thép | www.cadtools.example")
        End If
        If CurrentSteel Is Nothing Then Return
        Dim bPoint = Point3d.Origin
        Dim ent = CurrentSteel.DrawMBMC(True)

        If ent IsNot Nothing Then
            ent.TransformBy(Matrix3d.Displacement(-ent.Bounds.Value.MinPoint.GetAsVector))

            ' bPoint starts at the origin, so this distance test holds and the placement jig runs
            ' on each click.
            If bPoint.Dist2d(Point3d.Origin) < 1 Then
                Dim dbs As New DBObjectCollection From {ent}
                Dim ref As String = ""
                Dim rc = Jigs.JigTranslationWithoutBasePoint(dbs, bPoint, "", ref, "Chon diem dat: ")
                If rc <> PromptStatus.OK Then
                    Return
                End If
            End If

            ' Moves the entity from its origin-aligned position to the picked point.
            ent.TransformBy(Matrix3d.Displacement(bPoint.GetAsVector))


            Dim acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using acDoc.LockDocument
                Xdatas.AddXdata(ent, "MIVELIA.HK3.TCT.MD", 1)
                CurrentSteel.SaveTo(ent)
                ent.ToDatabase(Nothing, Nothing)
            End Using
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same flow as bDrawThep1_Click but with DrawMBMC(False) and the MC xdata tag.
    ''' </summary>
    Private Sub bDrawThep2_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        WriteSteel(CurrentSteel)
        If HinhKhoi3d.Khoi3d.SupportSteelDrawing.Contains(CurrentSteel.LoaiKhoi) = False Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block,
           MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
           "sxCAD | Thống kê thép | www.cadtools.example")
        End If
        If CurrentSteel Is Nothing Then Return
        Dim bPoint = Point3d.Origin
        Dim ent = CurrentSteel.DrawMBMC(False)

        If ent IsNot Nothing Then
            ent.TransformBy(Matrix3d.Displacement(-ent.Bounds.Value.MinPoint.GetAsVector))

            If bPoint.Dist2d(Point3d.Origin) < 1 Then
                Dim dbs As New DBObjectCollection From {ent}
                Dim ref As String = ""
                Dim rc = Jigs.JigTranslationWithoutBasePoint(dbs, bPoint, "", ref, "Chon diem dat: ")
                If rc <> PromptStatus.OK Then
                    Return
                End If
            End If

            ent.TransformBy(Matrix3d.Displacement(bPoint.GetAsVector))


            Dim acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using acDoc.LockDocument
                Xdatas.AddXdata(ent, "MIVELIA.HK3.TCT.MC", 1)
                CurrentSteel.SaveTo(ent)
                ent.ToDatabase(Nothing, Nothing)
            End Using
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Summarizes shapes from the drawing: the user selects polylines carrying the HK3.TTH xdata
    ''' app, every polyline carrying HK3.TCT is cloned as a curve, and each selection is paired with
    ''' a clone whose bounds centre lies inside it before Khoi3d.ReadFrom rebuilds the shape.
    ''' </summary>
    Private Sub bLayThongTinKhoi_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' Filter pairs are DXF group codes: 0 entity type, -3 extended data present, 1001
        ' registered application name.
        Dim IDSTT = EDs.Select(EDs.ED(), New Object() {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH"})
        If IDSTT.Count = 0 Then Exit Sub
        Dim tctIds = EDs.SelectAll(EDs.ED(), New Object() {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT"})

        Dim acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Using acDoc.LockDocument
            Using t = Curs.StartTransaction(IDSTT(0).Database)
                Dim curves = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(tctIds, Nothing)

                Dim Khois As New List(Of Khoi3d)
                For Each id In IDSTT

                    Dim pl = TryCast(t.GetObject(id, OpenMode.ForRead, False, True), Polyline)
                    If pl.IsNN Then
                        ' The first clone whose bounding-box centre is inside the polyline's box
                        ' is chosen; when none is, c1 is Nothing and ReadFrom receives Nothing.
                        Dim c1 = curves.FirstOrDefault(Function(x) x.Bounds.Value.MiddleCenter.Inside(pl.Bounds.Value))
                        Dim khoi = Khoi3d.ReadFrom(pl, c1, True, True)
                        ' Kept only with a non-empty Block and a type in SupportSteelDrawing; each
                        ' kept shape is echoed with its BlockTH properties.
                        If khoi IsNot Nothing AndAlso Not String.IsNullOrEmpty(khoi.Block) AndAlso Khoi3d.SupportSteelDrawing.Contains(khoi.LoaiKhoi) Then
                            Khois.Add(khoi)
                            EDs.ED().WriteMessage(khoi.ToString)
                            EDs.ED().WriteMessage(vbNewLine)
                            For Each prop In Khoi3d.BlockTH(khoi.LoaiKhoi)
                                ' Properties are read by name through reflection, so every name
                                ' listed in BlockTH for the type must be a property of Khoi3d.
                                EDs.ED().WriteMessage(vbTab & prop & "=" & khoi.GetType.GetProperty(prop).GetValue(khoi))

                            Next
                            EDs.ED().WriteMessage(vbNewLine)

                        End If
                    End If
                Next
                If Khois.Count > 0 Then
                    Dim realKhois As New List(Of Khoi3d)
                    For Each khoi In Khois
                        ' Shapes equal by Eq and sharing a CauKien are merged into the first one
                        ' found, whose SL1 and SLA take the others' values through +=.
                        Dim key = realKhois.FirstOrDefault(Function(x) x.Eq(khoi) AndAlso CStr(khoi.CauKien).Eq(x.CauKien))
                        If key Is Nothing Then
                            realKhois.Add(khoi)
                        Else
                            key.SL1 += khoi.SL1
                            key.SLA += khoi.SLA

                        End If
                    Next
                    ' One message box per merged shape, giving its counts under the type's label.
                    For Each khoi In realKhois
                        Select Case khoi.LoaiKhoi
                            Case Khoi3dType.HinhHopChuNhat
                                MsgBox("Hình chữ nhật (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.HinhMong
                                MsgBox("Hình móng (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.HinhMongDon
                                MsgBox("Hình Móng đơn (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.HinhTruTron
                                MsgBox("Hình trụ tròn (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.KhongXacDinh
                                MsgBox("Hình không xác định (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.Hinh5Canh
                                MsgBox("Hình 5 cạnh (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)
                            Case Khoi3dType.Hinh6Canh
                                MsgBox("Hình 6 cạnh (SL1=" & khoi.SL1 & ", SLA=" & khoi.SLA & ")" & vbNewLine)

                        End Select
                    Next
                End If

                ' Commits the transaction whose objects were only opened for read.
                t.Commit()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Handler with no action; it returns immediately.
    ''' </summary>
    Private Sub bChuaCo_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Exit Sub
    End Sub
#End Region

#Region "Buttons views"


    ''' <summary>
    ''' Uses the pickfirst selection if there is one; otherwise all 3DSOLID and line entities with
    ''' the MongDonInfor xdata apps become the implied selection, and then a command string switches
    ''' to the south-west isometric view and zooms.
    ''' </summary>
    Private Sub ISOVIEW_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim acEd = Curs.Editor
        Dim pm = acEd.SelectImplied()
        Dim slected As New List(Of ObjectId)
        Dim selected2 As New List(Of ObjectId)
        If pm.Status = PromptStatus.OK Then
            slected = pm.Value.GetObjectIds().ToList
        Else

            selected2 = EDs.SelectAll(acEd, New Object() {0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongDonInfor.3DSOLID,MIVELIA.MBD.MongDonInfor.3DLINE"})
            If selected2.Any Then
                selected2.SetImpiled()
            End If

        End If
        Global.vallavan.EDs.RunCmdAsync(Nothing, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
    End Sub

    ''' <summary>
    ''' Shared across every instance of the control, so the isometric cycle continues between
    ''' palettes.
    ''' </summary>
    Shared iso As Integer = 0
    Shared viewIsos As New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}

    Private Sub ISOVIEWChange_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If iso > 3 Then iso = 0
        ' Increment runs before iso - 1 is read, so Min yields the old index: iso 3 runs the NW
        ' view and becomes 4, and the next click resets it to 0 for the SE view.
        Global.vallavan.EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(iso), iso - 1)))
    End Sub
    ''' <summary>
    ''' Sends a top view with the current visual style switched to 2D.
    ''' </summary>
    Private Sub TOPVIEW_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Global.vallavan.EDs.RunCmdAsync(Nothing, "_-view _TOP _vscurrent _2d ")
    End Sub
#End Region

    ''' <summary>
    ''' Sends the Vek command to the active document.
    ''' </summary>
    Private Sub bMake3d_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Global.vallavan.EDs.RunCmdAsync(Nothing, "_Vek ")
    End Sub

    ''' <summary>
    ''' Delegates to Mat_Bang_Dam.MyCommands.Del3d_Mong_don_Solid.
    ''' </summary>
    Private Sub cb_PRCDel3dcmd_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Mat_Bang_Dam.MyCommands.Del3d_Mong_don_Solid()
    End Sub

End Class

End Namespace
