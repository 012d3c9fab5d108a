' Extension methods that collapse or reveal the parent Grid row holding a control or nested Grid
' by setting that row's height, plus a search for the nearest visual-tree ancestor of a given
' type. Boolean overloads choose a height and call the height-setting overloads; the Control
' versions catch errors, the Grid versions let them propagate.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports vallavan.sxBasic

Module WPFsExts

	<System.Runtime.CompilerServices.Extension()>
	Public Sub HideThisRow(ByVal obj As Control)
		' The literal 0 widens to Double, so this resolves to the height overload and gives the
		' row zero height.
		ShowThisRow(obj, 0)
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub ShowThisRow(ByVal obj As Control, ByVal dk As Boolean)
		' True gives a fixed 25-pixel row, False collapses it to 0.
		ShowThisRow(obj, If(dk, 25, 0))
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub ShowThisRow(ByVal obj As Control, Optional ByVal height As Double = 25)
		Try
			Dim m As Grid = TryCast(obj.Parent, Grid)
			If obj.IsNN AndAlso m.IsNN Then m.RowDefinitions(Grid.GetRow(obj)).Height = New GridLength(height)
		Catch ex As Exception
			EDs.Princ("ShowThisRow: " & ex.Message, "")
		End Try
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub HideThisRow(ByVal obj As Grid)
		Dim m As Grid = TryCast(obj.Parent, Grid)
		' Acts only when the parent is a Grid; it must have a row at this index.
		If m IsNot Nothing Then m.RowDefinitions(Grid.GetRow(obj)).Height = New GridLength(0)
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub ShowThisRow(ByVal obj As Grid, ByVal height As Double)
		Dim m As Grid = TryCast(obj.Parent, Grid)
		' Sets the Grid's own height even when it has no Grid parent.
		obj.Height = height
		If m IsNot Nothing Then m.RowDefinitions(Grid.GetRow(obj)).Height = New GridLength(obj.Height)
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub ShowThisRow(ByVal obj As Grid, ByVal dk As Boolean)

		If Not dk Then
			HideThisRow(obj)
		Else
			Dim m As Grid = TryCast(obj.Parent, Grid)
			' Auto sizes the row to its content instead of a fixed height.
			If m IsNot Nothing Then m.RowDefinitions(Grid.GetRow(obj)).Height = New GridLength(1, GridUnitType.Auto)
		End If

	End Sub

	''' <summary>
	'''	Encontra el control padre del tipo especificado
	''' </summary>
	''' <typeparam name="T">Tipo de control padre a buscar</typeparam>
	''' <param name="child"></param>
	''' <returns>Control del tipo o nothing</returns>
	<System.Runtime.CompilerServices.Extension()>
	Function GetParent(Of T As DependencyObject)(ByVal child As DependencyObject) As T
		Dim parentObject As DependencyObject = VisualTreeHelper.GetParent(child)

		If parentObject Is Nothing Then
			Return Nothing
		End If

		' The start object itself is never tested; only its ancestors are, and Nothing comes back
		' at the root.
		Dim parent = TryCast(parentObject, T)

		If parent IsNot Nothing Then
			Return parent
		Else
			Return GetParent(Of T)(parentObject)
		End If

	End Function

End Module
