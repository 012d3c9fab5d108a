' Builds a parameterized 3D block as a set of 2D drawings and reads such drawings back. GetKhoi
' asks for a shape type and its parameters and remembers the answers in user settings. The insert
' commands ask the resulting Khoi3d for its drawings, lay them out from the origin, let the user
' place them with a jig, then tag each with xdata, store the shape's data on it through SaveTo and
' add it to the drawing. Khoi3dGet goes the other way: it finds tagged polylines, pairs each with
' a profile curve by position, rebuilds the Khoi3d and prints its parameters and volume.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.MIVELIA_Clone
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace HinhKhoi3d
Public Class TestKhoi3dcmd
	''' <summary>
	''' Keeps the last chosen type name between commands so it becomes the keyword default next
	''' time.
	''' </summary>
	Private Shared Property hinhKhoi As String = Khoi3dType.HinhHopChuNhat.ToString

	<CommandMethod("Khoi3d")>
	Public Shared Sub Cmd_Chen_khoi3d_mb()
		Dim mCurrentsheelMB As Khoi3d = GetKhoi()
		If mCurrentsheelMB Is Nothing Then Return
		Dim ents As New DBObjectCollection()
		Dim brp As Point3d = Point3d.Origin
		Dim MBMidBB As New Extents3d(Point3d.Origin, New Point3d(200, 200, 0))
		Dim mElement = mCurrentsheelMB.DrawMBMC()
		If mElement IsNot Nothing Then
			' Moves the first drawing so its lower-left bound sits on the origin; MBMidBB then
			' keeps its extents so the other drawings can be placed relative to it, or
			' (0,0)-(200,200) if there is no first drawing.
			mElement.TransformBy(Matrix3d.Displacement(-mElement.Bounds.Value.MinPoint.GetAsVector()))
			AddXdata(mElement, "MIVELIA.HK3.TCT.MD", 1)
			MBMidBB = mElement.Bounds.Value
			ents.Add(mElement)
		End If
		mElement = mCurrentsheelMB.DrawMBMC(False)
		If mElement IsNot Nothing Then
			mElement.TransformBy(Matrix3d.Displacement(-mElement.Bounds.Value.MinPoint.GetAsVector()))
			' Normalised to the origin, then moved to MBMidBB.BottomRight and a further 200 units
			' along X, leaving a gap beside the first drawing.
			mElement.TransformBy(Matrix3d.Displacement(MBMidBB.BottomRight.GetAsVector()))
			mElement.TransformBy(Matrix3d.Displacement(New Vector3d(200, 0, 0)))
			AddXdata(mElement, "MIVELIA.HK3.TCT.MC", 1)
			ents.Add(mElement)
		End If
		Dim profile As Curve = Nothing
		Dim lstCurve = mCurrentsheelMB.DrawCurve()
		mElement = lstCurve.FirstOrDefault
		If mElement IsNot Nothing Then
			' Shifts by MBMidBB's min point plus (0, -200 - height); with min (0,0) and a curve
			' 150 high this is (0,-350), so a curve whose lowest point was at y=0 ends with its
			' top 200 below the first drawing. The optional second curve gets the same shift so it
			' stays aligned with the first.
			Dim dispile = MBMidBB.MinPoint.GetAsVector + New Vector3d(0, -200 - mElement.Bounds.Value.Height, 0)
			mElement.TransformBy(Matrix3d.Displacement(dispile))
			AddXdata(mElement, "MIVELIA.HK3.TCT.MB", 1)
			ents.Add(mElement)
			If lstCurve.Count > 1 Then
				profile = lstCurve(1)
				profile.TransformBy(Matrix3d.Displacement(dispile))
				ents.Add(profile)
			End If
		End If

		If ents.Count > 0 Then
			Dim mBasePoint As String = ""
			' The jig moves the whole set together and returns the picked point in brp; the set
			' was built around the origin, so brp becomes the displacement applied below.
			Dim pStatus = Tao_Thep.Jigs.JigTranslationWithoutBasePoint(ents, brp, "", mBasePoint, "Chon diem dat: ")
			' Any status other than 5100 abandons the command, and the entities are disposed
			' because none of them was added to the database.
			If pStatus <> 5100 Then
				For Each obj As DBObject In ents
					obj.Dispose()
				Next
				Return
			End If
			Dim activeDocument As Document = Core.Application.DocumentManager.MdiActiveDocument
			Using activeDocument.LockDocument
				For Each ent As Entity In ents
					ent.TransformBy(Matrix3d.Displacement(brp.GetAsVector))
					' The profile curve is added untagged and without shape data; only the other
					' entities get SaveTo. When there is no profile, profile is Nothing and no
					' entity matches it.
					If ent <> profile Then
						mCurrentsheelMB.SaveTo(ent)
					End If
					ent.ToDatabase
				Next
			End Using
		End If
	End Sub
	<CommandMethod("Khoi3dGet", CommandFlags.Session)>
	Public Shared Sub Cmd_Chen_khoi3d_md_LayThongTin()
		' The filters use DXF codes: 0 for entity type (any polyline), -3 to require xdata and
		' 1001 for the registered application name.
		Dim list = Mat_Bang_Dam.EDs.Select(ED, New Object() {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH"})
		If list.Count = 0 Then Return
		Dim lstNzpro = SelectAll(ED, New Object() {0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT"})
		Dim activeDocument As Document = Core.Application.DocumentManager.MdiActiveDocument
		Using activeDocument.LockDocument
			Using tr = StartTransaction(list(0).Database)
				Dim lstProfile = MIVELIA.Clone(Of Curve)(lstNzpro)
				For Each item In list
					Dim mco = TryCast(tr.GetObject(item, OpenMode.ForRead, False, True), Polyline)
					If mco.IsNN Then
						' Pairs a polyline with the first cloned curve whose bounds centre lies
						' inside the polyline's bounds; profile is Nothing if none qualifies.
						Dim profile = lstProfile.FirstOrDefault(Function(x) x.Bounds.Value.MiddleCenter.Inside(mco.Bounds.Value))
						Dim currentSteel = Khoi3d.ReadFrom(mco, profile, True, True)
						EDs.WriteLine("st=" & currentSteel.ToString & currentSteel.LoaiKhoi.ToString & ": ")
						For Each fprop In Khoi3d.BlockTH(currentSteel.LoaiKhoi)
							' Reads each parameter by reflection using the names that BlockTH
							' lists for this type.
							ed().WriteMessage(vbTab & fprop & "=" & currentSteel.GetType.GetProperty(fprop).GetValue(currentSteel))
						Next
						' Scales the volume by 1e-9 before printing; for example 2,500,000,000
						' prints as 2.5.
						EDs.WriteLine("Volumn=" & (currentSteel.Volumn * 0.000000001).ToString("0.##"))
					End If
				Next
			End Using
		End Using
	End Sub
	Public Shared Sub Cmd_Chen_khoi3d_md()
		Dim mCurrentsheel As Khoi3d = GetKhoi()
		If mCurrentsheel Is Nothing Then Return
		Dim brp As Point3d = Point3d.Origin
		Dim mElement = mCurrentsheel.DrawMBMC
		If mElement IsNot Nothing Then
			' Same flow as the main command but for a single drawing, normalised so its lower-left
			' corner is the jig's base point.
			mElement.TransformBy(Matrix3d.Displacement(-mElement.Bounds.Value.MinPoint.GetAsVector()))
			If brp.Dist2d(Point3d.Origin) < 1 Then
				Dim ents As New DBObjectCollection()
				ents.Add(mElement)
				Dim mBasePoint As String = ""
				Dim pStatus = Tao_Thep.Jigs.JigTranslationWithoutBasePoint(ents, brp, "", mBasePoint, "Chon diem dat: ")
				If pStatus <> 5100 Then Return
			End If
			mElement.TransformBy(Matrix3d.Displacement(brp.GetAsVector))
			Dim activeDocument As Document = Core.Application.DocumentManager.MdiActiveDocument
			Using activeDocument.LockDocument
				AddXdata(mElement, "MIVELIA.HK3.TCT.MD", 1)
				mCurrentsheel.SaveTo(mElement)
				mElement.ToDatabase
			End Using
		End If
	End Sub
	Public Shared Sub Cmd_Chen_khoi3d_mC()
		Dim mCurrentsheel As Khoi3d = GetKhoi()
		If mCurrentsheel Is Nothing Then Return
		Dim brp As Point3d = Point3d.Origin
		Dim mElement = mCurrentsheel.DrawMBMC(False)
		If mElement IsNot Nothing Then
			mElement.TransformBy(Matrix3d.Displacement(-mElement.Bounds.Value.MinPoint.GetAsVector()))
			If brp.Dist2d(Point3d.Origin) < 1 Then
				Dim ents As New DBObjectCollection()
				ents.Add(mElement)
				Dim mBasePoint As String = ""
				Dim pStatus = Tao_Thep.Jigs.JigTranslationWithoutBasePoint(ents, brp, "", mBasePoint, "Chon diem dat: ")
				If pStatus <> 5100 Then Return
			End If
			mElement.TransformBy(Matrix3d.Displacement(brp.GetAsVector))
			Dim activeDocument As Document = Core.Application.DocumentManager.MdiActiveDocument
			Using activeDocument.LockDocument
				AddXdata(mElement, "MIVELIA.HK3.TCT.MC", 1)
				mCurrentsheel.SaveTo(mElement)
				mElement.ToDatabase
			End Using
		End If
	End Sub
	Private Shared Function GetKhoi() As Khoi3d
		Dim options As New PromptKeywordOptions("Chon loai khoi")
		For Each khoiType In Khoi3d.SupportSteelDrawing
			options.Keywords.Add(khoiType.ToString)
		Next
		' Keywords come from SupportSteelDrawing; the default is the previous choice, stored back
		' after a successful prompt.
		options.Keywords.Default = hinhKhoi
		Dim res = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetKeywords(options)
		If res.Status <> PromptStatus.OK Then
			Return Nothing
		Else
			hinhKhoi = res.StringResult
			Dim t = res.StringResult.ToEnum(Of Khoi3dType)
			' Rejects a string that converts to KhongXacDinh or to a type outside the supported
			' list.
			If t = Khoi3dType.KhongXacDinh OrElse Not Khoi3d.SupportSteelDrawing.Contains(t) Then Return Nothing
			Dim lstPrm = Khoi3d.BlockTH(t)

			Dim mCurrentsheel As New Khoi3d With {.LoaiKhoi = t}
			Dim i As Integer = 0
			Dim mSkipAll As Boolean = False
			For Each prm In lstPrm
				i += 1
				' Starting value when the prompt is skipped or cancelled: the stored setting, or
				' 100 times the parameter's position if none exists, so the third parameter falls
				' back to 300.
				Dim val As Double = GetSetting("SXCAD.MBD", GetType(Khoi3d).Name, prm, CStr(i * 100))
				Dim mKeywordOptions As PromptDoubleOptions = New PromptDoubleOptions("Nhap gia tri cho " & prm)
				mKeywordOptions.Keywords.Add("Skip")
				mKeywordOptions.Keywords.Default = "Skip"
				mKeywordOptions.AllowNegative = False
				mKeywordOptions.AllowZero = False
				' The value offered at the prompt falls back to 100, not to the positional value
				' used when skipping.
				mKeywordOptions.DefaultValue = GetSetting("SXCAD.MBD", GetType(Khoi3d).Name, prm, CStr(100))
				mKeywordOptions.UseDefaultValue = True
				If Not mSkipAll Then
					Dim str = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetDouble(mKeywordOptions)
					' Choosing Skip stops prompting for this and all later parameters, which keep
					' their stored or positional values; a cancel keeps the value for this
					' parameter only and prompting goes on.
					If str.Status = PromptStatus.Keyword Then
						mSkipAll = True
					ElseIf str.Status = PromptStatus.OK Then
						SaveSetting("SXCAD.MBD", GetType(Khoi3d).Name, prm, str.Value)
						val = Mat_Bang_Dam.Maths.CDouble(str.Value)
					End If
				End If
				SetProperty(mCurrentsheel, prm, val)
			Next

			Return mCurrentsheel
		End If
	End Function


	''' <summary>
	''' Finds the property by exact name and sets it; an unknown name leaves the object unchanged.
	''' </summary>
	Private Shared Sub SetProperty(currentsteel As Khoi3d, par As String, value As Object)
		Dim lstPro = currentsteel.GetType.GetProperties
		For Each pro As PropertyInfo In lstPro
			If pro.Name = par Then
				pro.SetValue(currentsteel, value)
				Return
			End If
		Next
	End Sub

End Class
End Namespace
