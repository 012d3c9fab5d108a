' Code-behind for a WPF user control that keeps named layer profiles, fills layer and spacing
' fields, and queues AutoCAD commands from its buttons. On load it reads user profiles from the VB
' registry settings and merges their names with the built-in Shop_Thep_Dam.Defs.LayerProfiles in
' one combo box. Selecting a profile copies its layer names into the five layer text boxes. The
' cutting buttons write limits into the shared CutSteelJig values before sending their command
' string, so those values are set when the queued command runs. The add and remove buttons keep
' the registry and the in-memory LayerProfiles dictionary in step.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam
Imports vallavan.ShopThep
Imports vallavan.sxBasic

Namespace Shop_Thep_Giang


	Partial Public Class ShopGiangWPF

		Public SelectedSet As New List(Of ObjectId)
		Public ItemSelectedSet As New List(Of ObjectId)

		''' <summary>
		''' Spacing choices shared as the item source of both KhoangBoTri and KhoangBoTriBottom.
		''' </summary>
		Public KhoangBoTris As New List(Of String) From {"3", "4", "5", "6", "7", "8"}


		''' <summary>
		''' Snapshot of the built-in profile names, taken at construction and used by the selection
		''' handler to decide whether to collapse the layer grid.
		''' </summary>
		Private key0 As List(Of String) = Shop_Thep_Dam.Defs.LayerProfiles.Keys.ToList

		''' <summary>
		''' User-saved profiles: name to layer list in the order LayerBT, LayerSteel, LayerText,
		''' LayerGhiChu, LayerSH, as written by bAddProfile_Click.
		''' </summary>
		Public LayerProfiles As New Dictionary(Of String, List(Of String))

		Private Const GiangAppSection As String = "ShopGiangWPF"

		Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

			' The registry section is the constant plus the combo box's control name, so load,
			' save and delete all target "ShopGiangWPF.<name of LayerProfile>"; each row of the
			' returned array holds a key in column 0 and a value in column 1.
			Dim all = GetAllSettings("VALLAVAN.STD", GiangAppSection & "." & LayerProfile.Name)
			If sxBasic.VbLanguageExts.IsNN(all) Then
				For i = 0 To all.GetUpperBound(0)
					' The first row wins for a repeated key, and empty values are skipped.
					If LayerProfiles.ContainsKey(all(i, 0)) = False AndAlso Not String.IsNullOrEmpty(all(i, 1)) Then
						Dim value = all(i, 1).Split("|")
						Dim lst4 = value.ToList
						' Only values that split into at least five parts are kept, the five layer
						' fields that bAddProfile_Click joins; shorter entries are ignored.
						If lst4.Count > 4 Then
							LayerProfiles.Add(all(i, 0), lst4)
						End If
					End If
				Next
			End If

			' Union already drops names found in both sets, so a user profile named like a
			' built-in one is listed once.
			LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).Distinct.ToList
			LayerProfile.SelectedIndex = 0

			KhoangBoTri.ItemsSource = KhoangBoTris
			KhoangBoTri.SelectedIndex = 0
			KhoangBoTriBottom.ItemsSource = KhoangBoTris
			KhoangBoTriBottom.SelectedIndex = 0

			' Attached after SelectedIndex is set to 0, so that initial selection does not run the
			' handler.
			AddHandler LayerProfile.SelectionChanged, Sub(s As Object, e1 As SelectionChangedEventArgs)
														  bAppLyLayerProfile_Click(Nothing, Nothing)
														  ' The layer grid collapses only when the name
														  ' matches "Auto" and one of the built-in names, as
														  ' judged by the Any string extension; any other
														  ' profile shows the 150-high grid.
														  If LayerProfile.SelectedItem IsNot Nothing AndAlso LayerProfile.SelectedItem.ToString.Any("Auto") AndAlso LayerProfile.SelectedItem.ToString.Any(key0.ToArray) Then
															  GrProfileLayers.Height = 0
														  Else
															  GrProfileLayers.Height = 150
														  End If
													  End Sub

			' Initial visibility is set here because the handler above has not run yet: hidden
			' unless the first profile matches "Manual".
			GrProfileLayers.Height = 0
			If LayerProfile.SelectedItem.ToString.Any("Manual") Then
				GrProfileLayers.Height = 150
			End If

			SoluongCK.ItemsSource = New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
			SoluongCK.SelectedIndex = 0

			' These controls are passed to AssignSaveAndGetSettings with the same registry
			' application name and section constant used for the profiles.
			AssignSaveAndGetSettings(New List(Of UIElement) From {LayerBT, LayerText, LayerGhiChu, LayerSteel, LayerSH,
																  KhoangBoTri, KhoangBoTriBottom, KhoangNoiChong, KhoangNEO,
																  TenCK, SoluongCK, LayerProfile, cb_neo_thiet_ke, cb_tinh_lai_neo}, "VALLAVAN.STD", GiangAppSection)
		End Sub


		Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
			Dim docs As DocumentCollection = Core.Application.DocumentManager
			Dim curDoc As Document = docs.MdiActiveDocument
			If (curDoc Is Nothing) Then Return
			' The trailing space ends the command as Enter would; nothing is sent when no drawing
			' is active.
			curDoc.SendStringToExecute("_.XTK_SXCAD ", False, False, False)
		End Sub

		''' <summary>
		''' Sets only CutSteelJig.MaxGoi before sending the analysis command: the settings palette
		''' value with a floor of 100, so "80" becomes 100, or 500 when the palette or its combo box
		''' is missing or an exception occurs.
		''' </summary>
		Private Sub bAnalyzerLayers_Click(sender As Object, e As RoutedEventArgs)

			Try
				Dim settingsWPF = Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF
				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbMaxGoi IsNot Nothing Then
					CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(settingsWPF.cbMaxGoi.Text, 0))
				Else
					CutSteelJig.MaxGoi = 500
				End If
			Catch
				CutSteelJig.MaxGoi = 500
			End Try
			DOC.SendStringToExecute("AnalyzerLayerGiang_VALLAVAN ", False, True, False)
		End Sub

		''' <summary>
		''' Each pick button puts the layer name returned by PickLayer into its text box.
		''' </summary>
		Private Sub bPickLayerBT_Click(sender As Object, e As RoutedEventArgs)
			LayerBT.Text = PickLayer(Core.Application.DocumentManager.MdiActiveDocument.Editor)
		End Sub

		Private Sub bPickLayerSteel_Click(sender As Object, e As RoutedEventArgs)
			LayerSteel.Text = PickLayer(Core.Application.DocumentManager.MdiActiveDocument.Editor)
		End Sub

		Private Sub bPickLayerText_Click(sender As Object, e As RoutedEventArgs)
			LayerText.Text = PickLayer(Core.Application.DocumentManager.MdiActiveDocument.Editor)
		End Sub

		Private Sub bPickLayerGhiChu_Click(sender As Object, e As RoutedEventArgs)
			LayerGhiChu.Text = PickLayer(Core.Application.DocumentManager.MdiActiveDocument.Editor)
		End Sub

		Private Sub bPickLayerSH_Click(sender As Object, e As RoutedEventArgs)
			LayerSH.Text = PickLayer(Core.Application.DocumentManager.MdiActiveDocument.Editor)
		End Sub

		''' <summary>
		''' Built-in profiles are checked first and skipped if the name matches "auto" or "manual";
		''' user profiles are used next unless the name matches "auto". The fifth layer is copied
		''' only when the list has more than four entries.
		''' </summary>
		Private Sub bAppLyLayerProfile_Click(sender As Object, e As RoutedEventArgs)
			If Not String.IsNullOrEmpty(LayerProfile.SelectedItem) Then
				Dim n = LayerProfile.SelectedItem.ToString

				If Shop_Thep_Dam.Defs.LayerProfiles.ContainsKey(n) AndAlso Not Mat_Bang_Dam.StringExtensions.Any(n, "auto", "manual") Then
					Dim vs = Shop_Thep_Dam.Defs.LayerProfiles(n)
					LayerBT.Text = vs(0)
					LayerSteel.Text = vs(1)
					LayerText.Text = vs(2)
					LayerGhiChu.Text = vs(3)
					If vs.Count > 4 Then
						LayerSH.Text = vs(4)
					End If

				ElseIf LayerProfiles.ContainsKey(n) AndAlso Not Mat_Bang_Dam.StringExtensions.Any(n, "auto") Then

					Dim vs = LayerProfiles(n)
					LayerBT.Text = vs(0)
					LayerSteel.Text = vs(1)
					LayerText.Text = vs(2)
					LayerGhiChu.Text = vs(3)
					If vs.Count > 4 Then
						LayerSH.Text = vs(4)
					End If
				End If

			End If

		End Sub

		''' <summary>
		''' Loads CutSteelJig limits before queuing the automatic cut; on any exception the catch
		''' restores fixed defaults (11700, 500, style 1) and recomputes the overlap.
		''' </summary>
		Private Sub bCutSteelAuto_Click(sender As Object, e As RoutedEventArgs)
			Try
				Dim settingsWPF = Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF
				CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))


				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbSteelMax IsNot Nothing Then
					CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(settingsWPF.cbSteelMax.Text, 0))
				Else
					CutSteelJig.MaxSteel = 11700
				End If

				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbMaxGoi IsNot Nothing Then
					CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(settingsWPF.cbMaxGoi.Text, 0))
				Else
					CutSteelJig.MaxGoi = 500
				End If

				' A maximum length below 1000 is scaled by 1000, so 11.7 becomes 11700; a zero or
				' blank entry is first raised to 1 and so becomes 1000.
				If CutSteelJig.MaxSteel < 1000 Then
					CutSteelJig.MaxSteel *= 1000
				End If


				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbCutStyle IsNot Nothing Then
					' Cut style is the palette value as an integer, floored at 1.
					CutSteelJig.CutStyle = Math.Max(1, settingsWPF.cbCutStyle.Text.ToInt(0))
				Else
					CutSteelJig.CutStyle = 1
				End If
			Catch
				CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))


				CutSteelJig.MaxSteel = 11700
				CutSteelJig.MaxGoi = 500
				CutSteelJig.CutStyle = 1

			End Try
			DOC.SendStringToExecute("CutSteelAutoGiang_vallaVan ", False, True, False)
		End Sub

		''' <summary>
		''' Same set-up as the automatic cut, except the overlap is floored at 1 instead of 0, so a
		''' blank KhoangNoiChong gives 1.
		''' </summary>
		Private Sub bCutSteelManual_Click(sender As Object, e As RoutedEventArgs)

			Try
				Dim settingsWPF = Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF
				CutSteelJig.OverLapSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))


				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbSteelMax IsNot Nothing Then
					CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(settingsWPF.cbSteelMax.Text, 0))
				Else
					CutSteelJig.MaxSteel = 11700
				End If

				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbMaxGoi IsNot Nothing Then
					CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(settingsWPF.cbMaxGoi.Text, 0))
				Else
					CutSteelJig.MaxGoi = 500
				End If

				If CutSteelJig.MaxSteel < 1000 Then
					CutSteelJig.MaxSteel *= 1000
				End If

				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbCutStyle IsNot Nothing Then
					CutSteelJig.CutStyle = Math.Max(1, settingsWPF.cbCutStyle.Text.ToInt(0))
				Else
					CutSteelJig.CutStyle = 1
				End If


			Catch
				CutSteelJig.OverLapSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))


				CutSteelJig.MaxSteel = 11700
				CutSteelJig.MaxGoi = 500
				CutSteelJig.CutStyle = 1
			End Try
			DOC.SendStringToExecute("CutSteelManual_vallaVan ", False, True, False)
		End Sub

		Private Sub bNewSteelManual_Click(sender As Object, e As RoutedEventArgs)
			' When Kiem_Tra_Ban_Quyen99 on a new Active_main returns False, that object is shown
			' as a modal dialog and no command is sent.
			Dim act As New Active_main()

			If act.Kiem_Tra_Ban_Quyen99 = False Then
				Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
				Return
			End If
			DOC.SendStringToExecute("STVeThep_VALLAVAN ", False, True, False)
		End Sub

		Private Sub bConvertSteel_Click(sender As Object, e As RoutedEventArgs)
			Dim act As New Active_main()

			If act.Kiem_Tra_Ban_Quyen99 = False Then
				Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
				Return
			End If

			DOC.SendStringToExecute("STCDThep_VALLAVAN ", False, True, False)
		End Sub

		''' <summary>
		''' Joins the five layer fields with "|" and saves them under the text typed in the profile
		''' box; an empty name does nothing.
		''' </summary>
		Private Sub bAddProfile_Click(sender As Object, e As RoutedEventArgs)
			If String.IsNullOrEmpty(LayerProfile.Text) Then
				Return
			End If
			Dim val = {LayerBT.Text, LayerSteel.Text, LayerText.Text, LayerGhiChu.Text, LayerSH.Text}
			Dim value = String.Join("|", val)
			SaveSetting("VALLAVAN.STD", GiangAppSection & "." & LayerProfile.Name, LayerProfile.Text, value)
			Dim lst = value.Split("|").ToList
			' The list is rebuilt only for a new name; an existing name is just overwritten by the
			' assignment below.
			If LayerProfiles.ContainsKey(LayerProfile.Text) = False Then
				LayerProfiles.Add(LayerProfile.Text, lst)
				LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).ToList
			End If
			LayerProfiles(LayerProfile.Text) = lst
		End Sub

		''' <summary>
		''' DeleteSetting throws when the key was never saved, for example for a built-in profile
		''' name; the exception is swallowed before the dictionary or list changes, so memory
		''' changes only after a successful delete.
		''' </summary>
		Private Sub bRemoveProfile_Click(sender As Object, e As RoutedEventArgs)
			If String.IsNullOrEmpty(LayerProfile.Text) Then
				Return
			End If
			Try
				DeleteSetting("VALLAVAN.STD", GiangAppSection & "." & LayerProfile.Name, LayerProfile.Text)
				If LayerProfiles.ContainsKey(LayerProfile.Text) Then
					LayerProfiles.Remove(LayerProfile.Text)
					LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).ToList
					' Selecting index 1 after rebuilding the list fires the selection handler,
					' which applies that profile's layers.
					LayerProfile.SelectedIndex = 1
				End If
			Catch ex As System.Exception

			End Try
		End Sub

		''' <summary>
		''' Uses the pickfirst selection: when it exists and its first object's class name contains
		''' "Text", every selected object goes to ShowObjects; with no selection LayOn runs. A
		''' selection whose first object is not text does nothing.
		''' </summary>
		Private Sub BShowInfor_OnClick(sender As Object, e As RoutedEventArgs)
			Dim pickedIds = New List(Of ObjectId)


			Dim psr As PromptSelectionResult = ED.SelectImplied()
			If psr.Status = PromptStatus.OK Then
				pickedIds = psr.Value.GetObjectIds().ToList
				If pickedIds.Count > 0 Then
					Dim item As ObjectId = pickedIds(0)
					Dim cLayerName = item.ObjectClass.Name
					If cLayerName.Contains("Text") Then
						Mat_Bang_Tuong.ShowHideItemsMdls.ShowObjects(pickedIds)
					End If
				End If
			Else
				Mat_Bang_Tuong.ShowHideItemsMdls.LayOn()
			End If

		End Sub

		''' <summary>
		''' With a pickfirst selection the chosen objects go to LayOff; with none HideObjects runs.
		''' </summary>
		Private Sub BHideInfor_OnClick(sender As Object, e As RoutedEventArgs)

			Dim psr As PromptSelectionResult = ED.SelectImplied()
			If psr.Status = PromptStatus.OK Then
				Dim pickedIds = psr.Value.GetObjectIds().ToList
				If pickedIds.Count > 0 Then
					Mat_Bang_Tuong.ShowHideItemsMdls.LayOff(pickedIds)
				End If
			Else
				Mat_Bang_Tuong.ShowHideItemsMdls.HideObjects()
			End If

		End Sub

#Region "Commands"
		Private Sub bTuyChonCatThep_Click(sender As Object, e As RoutedEventArgs)

			' Activates the last palette in the shared palette set, when that set exists.
			If Shop_Thep_Dam.MyCommands._ShopThepPaletteSet IsNot Nothing Then
				Shop_Thep_Dam.MyCommands._ShopThepPaletteSet.Activate(Shop_Thep_Dam.MyCommands._ShopThepPaletteSet.Count - 1)
			End If


		End Sub

		Private Sub bPickGetTenCKText_Click(sender As Object, e As RoutedEventArgs)

		End Sub

		Private Sub BAnalyzerLayersManual_OnClick(sender As Object, e As RoutedEventArgs)
			DOC.SendStringToExecute("DrawBearing_VALLAVAN ", False, True, False)
		End Sub

		Private Sub BNhanThep_OnClick(sender As Object, e As RoutedEventArgs)
			Dim docs As DocumentCollection = Core.Application.DocumentManager
			Dim curDoc As Document = docs.MdiActiveDocument
			If (curDoc Is Nothing) Then Return
			curDoc.SendStringToExecute("_.BeThep_vallaVan ", False, False, False)
		End Sub

		Private Sub bTHDTMBTuong_Click(sender As Object, e As RoutedEventArgs)
			DOC.SendStringToExecute("CatThep_VALLAVAN ", False, True, False)
		End Sub

		Private Sub ThongKeThepAuto_OnClick(sender As Object, e As RoutedEventArgs)
			Dim docs As DocumentCollection = Core.Application.DocumentManager
			Dim curDoc As Document = docs.MdiActiveDocument
			If (curDoc Is Nothing) Then Return
			curDoc.SendStringToExecute("_.BocThep_vallaVan ", False, False, False)
		End Sub

		Private Sub SaoChepThuocTinhThep_OnClick(sender As Object, e As RoutedEventArgs)
			Dim docs As DocumentCollection = Core.Application.DocumentManager
			Dim curDoc As Document = docs.MdiActiveDocument
			If (curDoc Is Nothing) Then Return
			curDoc.SendStringToExecute("_.MPS_SXCAD ", False, False, False)
		End Sub

		Private Sub BBrust_OnClick(sender As Object, e As RoutedEventArgs)
			Dim docs As DocumentCollection = Core.Application.DocumentManager
			Dim curDoc As Document = docs.MdiActiveDocument
			If (curDoc Is Nothing) Then Return
			curDoc.SendStringToExecute("_.BRU_VALLAVAN ", False, False, False)
		End Sub

		''' <summary>
		''' Same limits as the automatic cut but CutStyle is not assigned, so the command uses
		''' whatever value CutSteelJig last held.
		''' </summary>
		Private Sub CatNoiThepGiangLienTuc_OnClick(sender As Object, e As RoutedEventArgs)

			Try
				Dim settingsWPF = Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF
				CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))


				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbSteelMax IsNot Nothing Then
					CutSteelJig.MaxSteel = Math.Max(1, mdl_MatBangLuoi.ToDouble(settingsWPF.cbSteelMax.Text, 0))
				Else
					CutSteelJig.MaxSteel = 11700
				End If

				If settingsWPF IsNot Nothing AndAlso settingsWPF.cbMaxGoi IsNot Nothing Then
					CutSteelJig.MaxGoi = Math.Max(100, mdl_MatBangLuoi.ToDouble(settingsWPF.cbMaxGoi.Text, 0))
				Else
					CutSteelJig.MaxGoi = 500
				End If

				If CutSteelJig.MaxSteel < 1000 Then
					CutSteelJig.MaxSteel *= 1000
				End If
			Catch
				CutSteelJig.OverLapSteel = Math.Max(0, mdl_MatBangLuoi.ToDouble(KhoangNoiChong.Text, 0))

				CutSteelJig.MaxSteel = 11700
				CutSteelJig.MaxGoi = 500
			End Try
			DOC.SendStringToExecute("CutSteelLienTuc_VALLAVAN ", False, True, False)
		End Sub

#End Region

	End Class
End Namespace
