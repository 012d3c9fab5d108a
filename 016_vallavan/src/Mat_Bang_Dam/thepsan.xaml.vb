' Code-behind for an AutoCAD palette that sets up slab reinforcement drawing, bar schedules and
' support-chair placement. On load it restores saved settings and fills the bar-diameter lists.
' Each draw button follows the same order: save settings, copy field values into the shared
' SYS_Work_Log and SYS_Config_SAN state, write SYS_Work_Log to a random-access file, lock the
' document, initialise, and then queue a drawing command with SendStringToExecute. The two chair
' commands read their inputs from the palette instance held in MyCommands.thepsan. They collect a
' region and optional hole polylines, then pass them to ConKe_mdl.RaiConKe2Phuong.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows
Imports System.Windows.Controls

#Disable Warning IDE1006 ' Naming Styles
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
#Enable Warning IDE1006 ' Naming Styles
Imports ExcelDataReader
Imports vallavan.sxBasic

Namespace Mat_Bang_Dam
    ''' <summary>
    ''' The file is the code-behind of a XAML control, so names such as tBar_Fi, ptSelected and
    ''' DK_ConKe are controls declared in the markup rather than in this class.
    ''' </summary>
    Public Class ThepSan

        ''' <summary>
        ''' Bar diameters, kept as strings so they can be bound directly as ItemsSource. One list
        ''' object is shared by both tBar_Fi and DK_ConKe.
        ''' </summary>
        Public DKTheps As New List(Of String) From {
                    "6", "8", "10", "12", "14",
                    "16", "18", "20", "22", "25", "28"}

        ''' <summary>
        ''' Runs when the palette appears. The order matters: the explicit registry reads come
        ''' first, then AssignSaveAndGetSettings, then the list setup. Whatever the helper does to
        ''' the same controls therefore happens after the explicit reads.
        ''' </summary>
        Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs)
            Dim lcontrols As New List(Of UIElement) From
                    {tSoHieu,
                    tTyLeBanVe,
                    tBar_Fi,
                    tBar_A,
                    tL1, tL3,
                    AnHien_KhoangRai,
                    tTextHeight, tASymbol, tAo,
                    tChieuDaiNoi, tKhoang_Cach_Thep_Cau_Tao,
                    RaiThepPlineXeo, cVeThepX, cVeThepY}

            'GetSettings
            tSoHieu.Text = GetSetting("SXCAD.MBD", GetType(Main_san).Name, "SoHieuThep", tSoHieu.Text)
            ' GetSetting returns a string, and its default here is True. CBool therefore turns the
            ' stored text "True" or "False" back into the checkbox state. A box with no saved
            ' value starts checked.
            cVeThepX.IsChecked = CBool(GetSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepX.Name, True))
            cVeThepY.IsChecked = CBool(GetSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepY.Name, True))
            RaiThepPlineXeo.IsChecked = CBool(GetSetting("SXCAD.MBD", GetType(Main_san).Name, RaiThepPlineXeo.Name, True))

            ' Every control in lcontrols is handed to the helper under this class's own name. The
            ' three checkboxes above are read under Main_san's name instead.
            PaletteUtils.AssignSaveAndGetSettings(lcontrols, "SXCAD.MBD", Me.GetType().Name)

            tBar_Fi.ItemsSource = DKTheps
            ' Index 2 of DKTheps is "10", so the main bar diameter starts at 10.
            tBar_Fi.SelectedIndex = 2

            DK_ConKe.ItemsSource = DKTheps
            ' Index 3 of DKTheps is "12". This matches the fallback diameter of 12 that the chair
            ' commands use for DK_ConKe.
            DK_ConKe.SelectedIndex = 3

            SYS_Work_Log.D_BarType = 1
            ' The handler is called with the Thep_moc_tron button as sender. This shows that
            ' button's image in ptSelected and leaves D_BarType at 1, so the preview and the bar
            ' type agree from the start.
            SelectImageButton_OnClick(Thep_moc_tron, Nothing)
        End Sub

        ''' <summary>
        ''' Draw button for ordinary slab bars. The UI values must all be copied into global state
        ''' before the command is queued, because the queued command runs later and reads that state
        ''' rather than the controls.
        ''' </summary>
        Private Sub BVeThepSan_OnClick(sender As Object, e As RoutedEventArgs)
            SaveSetting("SXCAD.MBD", Me.GetType().Name, tSoHieu.Name, tSoHieu.Text)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepX.Name, cVeThepX.IsChecked)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepY.Name, cVeThepY.IsChecked)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, RaiThepPlineXeo.Name, RaiThepPlineXeo.IsChecked)

            ' Each field goes through Maths.CDouble with the number paired to it as the second
            ' argument. The drawing scale here is paired with 1.
            SYS_Work_Log.A_Draw_Scale_SAN = Maths.CDouble(tTyLeBanVe.Text, 1)
            SYS_Work_Log.B_FI = Maths.CDouble(tBar_Fi.Text, 10)
            SYS_Work_Log.C_A = Maths.CDouble(tBar_A.Text, 150)
            SYS_Work_Log.E_L1 = Maths.CDouble(tL1.Text, 100)
            SYS_Work_Log.F_L3 = Maths.CDouble(tL3.Text, 100)
            ' The spacing-visibility flag is stored as the text "ON" or "OFF". These are the same
            ' strings the show and hide buttons pass to AnHienTatCaKhoangRai.
            SYS_DynProp_KhoangRai = If(AnHien_KhoangRai.IsChecked, "ON", "OFF")

            SYS_Config_SAN.A_TextHeight = Maths.CDouble(tTextHeight.Text, 150)
            SYS_Config_SAN.B_A_Symbol = tASymbol.Text
            SYS_Config_SAN.D_Lop_norlazo_ve = Maths.CDouble(tAo.Text, 25)

            ' These globals mirror the config values just set, so code reading either copy sees
            ' the same text height, symbol and cover.
            SYS_Text_Height = Maths.CDouble(tTextHeight.Text, 150)
            SYS_A_Symbol = SYS_Config_SAN.B_A_Symbol
            SYS_SLAB_Ao = SYS_Config_SAN.D_Lop_norlazo_ve

            SYS_Config_SAN.C_Chieu_dai_noi_chong = Maths.CDouble(tChieuDaiNoi.Text, 30)
            SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = Maths.CDouble(tKhoang_Cach_Thep_Cau_Tao.Text, 200)

            'luu file log
            Try
                ' Any existing file is deleted first. The new file then holds only the single
                ' record written below.
                Dim lfn As String = Return_App_Path_SAN() & "Data\" & "csd3.arx"
                If IO.File.Exists(lfn) Then IO.File.Delete(lfn)
                Dim F As Integer
                F = FreeFile()
                ' Random mode with the record length set to Len(SYS_Work_Log) lets FilePut store
                ' the whole structure as record 1. IO and AutoCAD runtime exceptions from this
                ' block are swallowed, so drawing still goes ahead when the file cannot be
                ' written.
                FileOpen(F, lfn, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(SYS_Work_Log))
                FilePut(F, SYS_Work_Log, 1)
                FileClose(F)
            Catch ex As IO.IOException
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

            ' A palette click runs outside any command, so the document must be locked before
            ' Khoi_Tao_sxcad and the style and table setup change the database.
            Using EDs.DOC().LockDocument()
                'init
                Khoi_Tao_sxcad()
                Tbls.InitContents()
                Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)

                Dim Ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
                Ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
                ' The flag is set before the command is queued, so the queued command can tell
                ' that it was started from the palette.
                SYS_VeTheoPalette = True
                Dim doc = acApp.DocumentManager.MdiActiveDocument
                ' SendStringToExecute only queues the command. It runs after this handler returns
                ' and the document lock is released. The trailing space acts as Enter.
                doc.SendStringToExecute("vethepsan_sxcad ", True, False, False)
            End Using
        End Sub

        ''' <summary>
        ''' Bar schedule button. When the Active_main check fails, the dialog is shown and no
        ''' schedule is produced.
        ''' </summary>
        Private Sub BThongKeThepSan_OnClick(sender As Object, e As RoutedEventArgs)
            Dim Active As New Active_main

            If Active.Kiem_Tra_Ban_Quyen99 = False Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Active)
                Exit Sub
            End If

            Dim T As MessageBoxResult = MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?",
                                                        "Thống kê thép sàn",
                                                        MessageBoxButton.YesNo, MessageBoxImage.Question)
            ' Answering Yes asks ThongKeThepSanNew to renumber the bar marks. Answering No keeps
            ' them.
            Dim DanhLai As Boolean = (T = MessageBoxResult.Yes)

            ' The component name and quantity come from the text boxes of the other palette held
            ' in MyCommands.taodamwpf, not from this control.
            Dim alistinfor As List(Of CauKienInfor) = clsThepCoKhoangRai.ThongKeThepSanNew(MyCommands.taodamwpf.TenCK.Text,
                                                                                    MyCommands.taodamwpf.SoluongCK.Text,
                                                                                    DanhLai)
            ' A table is drawn only when at least one component entry came back.
            If alistinfor.Any() Then TongHopBlockSteels.DrawTable(alistinfor)
        End Sub

        ''' <summary>
        ''' This handler follows BVeThepSan_OnClick, but it also calls CONFIG_Save and updates the
        ''' dimension style, then runs vethepsans_sxcad for a closed outline with holes.
        ''' </summary>
        Private Sub BChonVungKin_OnClick(sender As Object, e As RoutedEventArgs)
            SaveSetting("SXCAD.MBD", Me.GetType().Name, tSoHieu.Name, tSoHieu.Text)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepX.Name, cVeThepX.IsChecked)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, cVeThepY.Name, cVeThepY.IsChecked)
            SaveSetting("SXCAD.MBD", GetType(Main_san).Name, RaiThepPlineXeo.Name, RaiThepPlineXeo.IsChecked)

            ' This handler's scale falls back to 50, while the plain draw button pairs it with 1.
            SYS_Work_Log.A_Draw_Scale_SAN = Maths.CDouble(tTyLeBanVe.Text, 50)
            SYS_Work_Log.B_FI = Maths.CDouble(tBar_Fi.Text, 10)
            SYS_Work_Log.C_A = Maths.CDouble(tBar_A.Text, 150)
            SYS_Work_Log.E_L1 = Maths.CDouble(tL1.Text, 100)
            SYS_Work_Log.F_L3 = Maths.CDouble(tL3.Text, 100)
            SYS_DynProp_KhoangRai = If(AnHien_KhoangRai.IsChecked, "ON", "OFF")

            SYS_Config_SAN.A_TextHeight = Maths.CDouble(tTextHeight.Text, 150)
            SYS_Config_SAN.B_A_Symbol = tASymbol.Text
            SYS_Config_SAN.D_Lop_norlazo_ve = Maths.CDouble(tAo.Text, 25)

            SYS_Text_Height = Maths.CDouble(tTextHeight.Text, 150)
            SYS_A_Symbol = SYS_Config_SAN.B_A_Symbol
            SYS_SLAB_Ao = SYS_Config_SAN.D_Lop_norlazo_ve

            SYS_Config_SAN.C_Chieu_dai_noi_chong = Maths.CDouble(tChieuDaiNoi.Text, 30)
            SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = Maths.CDouble(tKhoang_Cach_Thep_Cau_Tao.Text, 200)

            'luu file log
            Try
                Dim lfn As String = Return_App_Path_SAN() & "Data\" & "csd3.arx"
                If IO.File.Exists(lfn) Then IO.File.Delete(lfn)
                Dim F As Integer
                F = FreeFile()
                FileOpen(F, lfn, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(SYS_Work_Log))
                FilePut(F, SYS_Work_Log, 1)
                FileClose(F)
            Catch ex As IO.IOException
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

            ' CONFIG_Save runs before the document is locked, after all config fields above have
            ' been updated.
            CONFIG_Save()
            Using EDs.DOC().LockDocument()
                'init
                Khoi_Tao_sxcad()
                Tbls.InitContents()
                Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)
                ' This runs after Create_Dim_Style_SAN, so it adjusts the freshly created style
                ' using the text height set earlier.
                Update_Dim_Style_Theo_Chieu_Cao_Chu_Co_So()

                Dim Ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
                Ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
                SYS_VeTheoPalette = True
                Dim doc = acApp.DocumentManager.MdiActiveDocument
                doc.SendStringToExecute("vethepsans_sxcad ", True, False, False)

            End Using
        End Sub


        ''' <summary>
        ''' Bar-shape picker. The sender must be a Button whose Content is an Image with a Source.
        ''' Otherwise neither the preview nor the bar type changes.
        ''' </summary>
        Private Sub SelectImageButton_OnClick(sender As Object, e As RoutedEventArgs)
            Dim TargetButton As Button = TryCast(sender, Button)
            If sxBasic.VbLanguageExts.IsNN(TargetButton) Then
                Dim selectedImage As Image = TryCast(TargetButton.Content, Image)
                If sxBasic.VbLanguageExts.IsNN(selectedImage) AndAlso sxBasic.VbLanguageExts.IsNN(selectedImage.Source) Then
                    ptSelected.Source = selectedImage.Source
                    Dim bname As String = TargetButton.Name
                    ' The tests are not exclusive, and later ones overwrite earlier ones, so the
                    ' last matching name wins. For example, Thep_tren_lech and Thep_tren_bien both
                    ' give 7, and Thep_Mu gives 5.
                    If bname.Any("Thep_moc_tron") Then SYS_Work_Log.D_BarType = 1
                    If bname.Any("Thep_tren_lech") Then SYS_Work_Log.D_BarType = 7
                    If bname.Any("Thep_tren_bien") Then SYS_Work_Log.D_BarType = 7
                    If bname.Any("Thep_Mu") Then SYS_Work_Log.D_BarType = 5
                    If bname.Any("Thep_tren_giua") Then SYS_Work_Log.D_BarType = 8
                    If bname.Any("thep_thang") Then SYS_Work_Log.D_BarType = 2
                End If
            End If

        End Sub

        Private Sub bOnKhoangRai_Click(sender As Object, e As RoutedEventArgs)
            ' This switches the spacing display of all placed bars at once. The "OFF" button below
            ' uses the same call.
            clsThepCoKhoangRai.AnHienTatCaKhoangRai("ON")
        End Sub

        Private Sub bOffKhoangRai_Click(sender As Object, e As RoutedEventArgs)
            clsThepCoKhoangRai.AnHienTatCaKhoangRai("OFF")
        End Sub

        ''' <summary>
        ''' The button only queues the command by name. The command itself reads the palette fields
        ''' through MyCommands.thepsan.
        ''' </summary>
        Private Sub bRaiConKe_Click(sender As Object, e As RoutedEventArgs)
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("RAICONKE_VALLAVAN ", True, False, False)
        End Sub

        Private Sub bRaiConKeP_Click(sender As Object, e As RoutedEventArgs)
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("RAICONKEP_VALLAVAN ", True, False, False)
        End Sub

        ' Lệnh chọn Polyline rồi rải thép kê
        <CommandMethod("RAICONKE_VALLAVAN")>
        Public Sub RaiConKe_Pline()
            ' AutoCAD creates its own instance of the class to run an instance CommandMethod. The
            ' fields are therefore read from the palette instance in MyCommands.thepsan, and the
            ' command stops when the palette has not been opened.
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor

            Dim ui As ThepSan = MyCommands.thepsan
            If ui Is Nothing Then
                ed.WriteMessage(vbLf & "Vui lòng mở palette Thép Sàn trước.")
                Exit Sub
            End If

            ' Chair bar diameter falls back to 12, and chair spacing falls back to 500.
            Dim da As Double = Maths.CDouble(ui.DK_ConKe.Text, 12)
            Dim doDai As Double = Maths.CDouble(ui.tConKe_KhoangRai.Text, 500)
            Dim kichThuocStr As String = ui.tConKe_KichThuocThep.Text

            ' Parse kích thước thép con kê: "L1xL2xL3" (vd: 100x150x100)
            Dim kc1, kc2, kc3 As Double
            ' The size text "L1xL2xL3" fills kc1, kc2 and kc3. An invalid size stops the command
            ' before any prompt is shown.
            If Not ConKe_mdl.ParseKichThuocConKe(kichThuocStr, kc1, kc2, kc3) Then
                ed.WriteMessage(vbLf & "Kích thước thép con kê không hợp lệ. Nhập dạng: L1xL2xL3 (vd: 100x150x100)")
                Exit Sub
            End If

            ' Chọn Polyline biên ngoài
            Dim peo As New PromptEntityOptions(vbLf & "Chọn Polyline biên ngoài: ")
            peo.SetRejectMessage(vbLf & "Đối tượng phải là Polyline.")
            ' With exactMatch True, only lightweight Polyline entities can be picked, not
            ' Polyline2d or Polyline3d.
            peo.AddAllowedClass(GetType(Polyline), True)
            Dim per = ed.GetEntity(peo)
            If per.Status <> PromptStatus.OK Then Exit Sub

            Using doc.LockDocument()
                Using tr = doc.Database.TransactionManager.StartTransaction()
                    Dim plineBound As Polyline = TryCast(tr.GetObject(per.ObjectId, OpenMode.ForRead), Polyline)
                    ' An open polyline still counts as closed when its first and last vertices are
                    ' less than 1 unit apart. For example, ends at (0,0) and (0.5,0) pass.
                    Dim isClosed As Boolean = plineBound.Closed OrElse
                                 plineBound.GetPoint3dAt(0).DistanceTo(plineBound.GetPoint3dAt(plineBound.NumberOfVertices - 1)) < 1
                    If plineBound Is Nothing OrElse Not isClosed Then
                        ed.WriteMessage(vbLf & "Polyline phải kín.")
                        ' The transaction only read objects, so committing here just ends it
                        ' before the command exits.
                        tr.Commit()
                        Exit Sub
                    End If
                    Dim cnBound As Point3dCollection = Curves.Coordinates(plineBound)

                    ' Chọn Polyline lỗ thủng (tùy chọn)
                    Dim lstHoleCn As New List(Of Point3dCollection)
                    ed.WriteMessage(vbLf & "Chọn các Polyline lỗ thủng (Enter để bỏ qua):")
                    ' Holes are collected until the prompt returns anything other than OK.
                    ' AllowNone lets Enter finish, and Esc also ends the loop. An open hole
                    ' polyline is reported and skipped.
                    Do
                        Dim peoInner As New PromptEntityOptions(vbLf & "Chọn Polyline lỗ thủng (Enter = xong): ")
                        peoInner.SetRejectMessage(vbLf & "Đối tượng phải là Polyline.")
                        peoInner.AddAllowedClass(GetType(Polyline), True)
                        peoInner.AllowNone = True
                        Dim perInner = ed.GetEntity(peoInner)
                        If perInner.Status <> PromptStatus.OK Then Exit Do

                        Dim plineInner As Polyline = TryCast(tr.GetObject(perInner.ObjectId, OpenMode.ForRead), Polyline)
                        Dim isClosedInner As Boolean = plineInner IsNot Nothing AndAlso
                                          (plineInner.Closed OrElse
                                          plineInner.GetPoint3dAt(0).DistanceTo(plineInner.GetPoint3dAt(plineInner.NumberOfVertices - 1)) < 1)
                        If isClosedInner Then
                            lstHoleCn.Add(Curves.Coordinates(plineInner))
                            ed.WriteMessage(vbLf & $"Đã thêm lỗ thủng #{lstHoleCn.Count}.")
                        Else
                            ed.WriteMessage(vbLf & "Polyline lỗ phải kín, bỏ qua.")
                        End If
                    Loop

                    ' Rải thép kê bằng thuật toán 2 phương song song
                    Dim ext = plineBound.Bounds.Value
                    ' The boundary's bounding box gives the grid limits. The boundary points and
                    ' hole outlines are passed along with it, so RaiConKe2Phuong can work inside
                    ' the real outline.
                    Dim xMin = ext.MinPoint.X
                    Dim yMin = ext.MinPoint.Y
                    Dim xMax = ext.MaxPoint.X
                    Dim yMax = ext.MaxPoint.Y

                    Dim numKe As Integer = ConKe_mdl.RaiConKe2Phuong(
                        xMin, yMin, xMax, yMax,
                        doDai, da, kc1, kc2, kc3,
                        cnBound, lstHoleCn)

                    ed.WriteMessage(vbLf & $"Đã rải {numKe} con kê.")
                    ' The placement call runs inside this lock and transaction, which are
                    ' committed only after it has finished.
                    tr.Commit()
                End Using
            End Using
        End Sub

        ' Lệnh chọn điểm rồi rải thép kê
        <CommandMethod("RAICONKEP_VALLAVAN")>
        Public Sub RaiConKe_PickDiem()
            ' Rectangle variant of the chair command. It has the same palette lookup and size
            ' parsing, but the outer region comes from two picked corners instead of a polyline.
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor

            Dim ui As ThepSan = MyCommands.thepsan
            If ui Is Nothing Then
                ed.WriteMessage(vbLf & "Vui lòng mở palette Thép Sàn trước.")
                Exit Sub
            End If

            Dim da As Double = Maths.CDouble(ui.DK_ConKe.Text, 12)
            Dim doDai As Double = Maths.CDouble(ui.tConKe_KhoangRai.Text, 500)
            Dim kichThuocStr As String = ui.tConKe_KichThuocThep.Text

            ' Parse kích thước thép con kê: "L1xL2xL3" (vd: 100x150x100)
            Dim kc1, kc2, kc3 As Double
            If Not ConKe_mdl.ParseKichThuocConKe(kichThuocStr, kc1, kc2, kc3) Then
                ed.WriteMessage(vbLf & "Kích thước thép con kê không hợp lệ. Nhập dạng: L1xL2xL3 (vd: 100x150x100)")
                Exit Sub
            End If

            ' Chọn điểm góc thứ nhất
            Dim ptStart As Point3d = Get_Point_SAN("Chọn điểm góc thứ nhất: ")
            ' Get_Point_SAN reports a cancelled pick through SYS_GET_OUT_SAN, which is checked
            ' right away.
            If SYS_GET_OUT_SAN Then Exit Sub

            ' Chọn điểm góc đối diện
            Dim pco As New PromptCornerOptions(vbLf & "Chọn điểm góc đối diện: ", ptStart)
            ' GetCorner with ptStart as the base point draws a rubber-band rectangle while the
            ' opposite corner is picked.
            Dim pcr = ed.GetCorner(pco)
            If pcr.Status <> PromptStatus.OK Then Exit Sub

            Dim ptEnd As Point3d = pcr.Value
            ' Min and Max make the box independent of pick order. For example, picking (500,800)
            ' and then (100,200) gives xMin 100, yMin 200, xMax 500 and yMax 800.
            Dim xMin As Double = Math.Min(ptStart.X, ptEnd.X)
            Dim yMin As Double = Math.Min(ptStart.Y, ptEnd.Y)
            Dim xMax As Double = Math.Max(ptStart.X, ptEnd.X)
            Dim yMax As Double = Math.Max(ptStart.Y, ptEnd.Y)

            ' Both sides must be at least 100 units. A 600 by 50 pick is rejected.
            If xMax - xMin < 100 OrElse yMax - yMin < 100 Then
                ed.WriteMessage(vbLf & "Vùng chọn quá nhỏ.")
                Exit Sub
            End If

            ' Chọn các lỗ thủng (tùy chọn)
            Dim lstHoleCn As New List(Of Point3dCollection)

            Using doc.LockDocument()
                Using tr = doc.Database.TransactionManager.StartTransaction()
                    ed.WriteMessage(vbLf & "Chọn các Polyline lỗ thủng (Enter để bỏ qua):")
                    Do
                        Dim peoHole As New PromptEntityOptions(vbLf & "Chọn Polyline lỗ thủng (Enter = xong): ")
                        peoHole.SetRejectMessage(vbLf & "Đối tượng phải là Polyline.")
                        peoHole.AddAllowedClass(GetType(Polyline), True)
                        peoHole.AllowNone = True
                        Dim perHole = ed.GetEntity(peoHole)
                        If perHole.Status <> PromptStatus.OK Then Exit Do

                        Dim plineHole As Polyline = TryCast(tr.GetObject(perHole.ObjectId, OpenMode.ForRead), Polyline)
                        Dim isClosedHole As Boolean = plineHole IsNot Nothing AndAlso
                                          (plineHole.Closed OrElse
                                          plineHole.GetPoint3dAt(0).DistanceTo(plineHole.GetPoint3dAt(plineHole.NumberOfVertices - 1)) < 1)
                        ' Unlike the polyline command, an open hole here is skipped without a
                        ' message.
                        If isClosedHole Then
                            lstHoleCn.Add(Curves.Coordinates(plineHole))
                            ed.WriteMessage(vbLf & $"Đã thêm lỗ thủng #{lstHoleCn.Count}.")
                        End If
                    Loop

                    ' The transaction only served to read the hole polylines. Their points are
                    ' already copied into lstHoleCn, so it is committed before placement while the
                    ' document stays locked.
                    tr.Commit()
                End Using

                ' Rải thép kê theo thuật toán 2 phương song song (vùng không kín)
                Dim numKe As Integer = ConKe_mdl.RaiConKe2Phuong(
                    xMin, yMin, xMax, yMax,
                    doDai, da, kc1, kc2, kc3,
                    Nothing, lstHoleCn)

                ' numKe is the count returned by RaiConKe2Phuong. That call received Nothing where
                ' the polyline command passes boundary points.
                ed.WriteMessage(vbLf & $"Đã rải {numKe} con kê.")
            End Using
        End Sub

        ''' <summary>
        ''' This queues DOT_VALLAVAN by name. The trailing space submits it like Enter.
        ''' </summary>
        Private Sub bDoiText_Click(sender As Object, e As RoutedEventArgs)
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("DOT_VALLAVAN ", True, False, False)
        End Sub

        ''' <summary>
        ''' This queues CTS_VALLAVAN in the same way.
        ''' </summary>
        Private Sub bDoiHtext_Click(sender As Object, e As RoutedEventArgs)
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("CTS_VALLAVAN ", True, False, False)
        End Sub
    End Class
End Namespace
