' Helpers that turn entities or points into MarkupOverrides graphics and keep track of them so
' they can be removed later. Each helper first writes the shared MarkupOverrides.Color or ColorCC
' from an ACI index. It then builds a MarkupOverrides, which copies that shared colour while it is
' being constructed, and calls Draw to show it. Most overloads also append the markup to
' AllMarkups, and ClearMarkup clears each listed markup before starting a fresh list.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal

Namespace Mat_Bang_Dam
Module MarkupExtensions1

    ''' <summary>
    ''' Registry that ClearMarkup walks; a markup that is not added here can only be removed by its
    ''' own Clear or by its command-start handler.
    ''' </summary>
    Property AllMarkups As New List(Of MarkupOverrides)

    Public Sub ClearMarkup(ed As Editor)
        For Each marku In AllMarkups
            marku.Clear()
        Next
        ' Replacing the list drops the cleared markups, so a later ClearMarkup cannot clear them a
        ' second time.
        AllMarkups = New List(Of MarkupOverrides)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub MarkupColor(Of T As DatabaseServices.Entity)(ents As List(Of T), sht As Short, Optional mkh As MarkupOverrides.MarkupHow = MarkupOverrides.MarkupHow.Highlight, Optional clear As MarkupOverrides.ClearWhen = MarkupOverrides.ClearWhen.AnyCommand)
        ' The colour must be set before the constructor runs, because MarkupOverrides copies the
        ' shared Color onto each rectangle or clone it builds; for example, sht = 1 gives red.
        MarkupOverrides.Color = Color.FromColorIndex(ColorMethod.ByAci, sht)

        Dim markups As New MarkupOverrides(ents.Cast(Of DatabaseServices.Entity).ToList, mkh)
        markups.Draw()

        AllMarkups.Add(markups)
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub MarkupColor(Of T As DatabaseServices.Entity)(ents As T, sht As Short, Optional mkh As MarkupOverrides.MarkupHow = MarkupOverrides.MarkupHow.Highlight, Optional clear As MarkupOverrides.ClearWhen = MarkupOverrides.ClearWhen.AnyCommand)
        MarkupOverrides.Color = Color.FromColorIndex(ColorMethod.ByAci, sht)
        ' ConvertToList wraps the single entity so that the list-based constructor can be reused.
        Dim markups As New MarkupOverrides(ents.ConvertToList.Cast(Of DatabaseServices.Entity).ToList, mkh)

        markups.Draw()
        AllMarkups.Add(markups)
    End Sub

    Public Sub Markup(Of T As DatabaseServices.Entity)(ents As List(Of T), sht As Short, Optional mkh As MarkupOverrides.MarkupHow = MarkupOverrides.MarkupHow.Highlight, Optional clear As MarkupOverrides.ClearWhen = MarkupOverrides.ClearWhen.AnyCommand)
        MarkupOverrides.Color = Color.FromColorIndex(ColorMethod.ByAci, sht)
        Dim markups As New MarkupOverrides(ents.Cast(Of DatabaseServices.Entity).ToList, mkh)
        markups.Draw()
        AllMarkups.Add(markups)
    End Sub
    Public Sub Markup(Of T As DatabaseServices.Entity)(ents As T, sht As Short, Optional mkh As MarkupOverrides.MarkupHow = MarkupOverrides.MarkupHow.Highlight, Optional clear As MarkupOverrides.ClearWhen = MarkupOverrides.ClearWhen.AnyCommand)
        MarkupOverrides.Color = Color.FromColorIndex(ColorMethod.ByAci, sht)
        Dim markups As New MarkupOverrides(ents.ConvertToList.Cast(Of DatabaseServices.Entity).ToList, mkh)
        markups.Draw()
    End Sub

    Public Sub Markup(pts As Geometry.Point3dCollection, Optional viewscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1)
        MarkupOverrides.ColorCC = Color.FromColorIndex(ColorMethod.ByAci, 1)
        ' Points always get ACI 1 here, and the MarkupColor point overload is the way to choose
        ' another colour; viewscale, min and max set the circle radius from the view size.
        Dim markups As New MarkupOverrides(pts.OfType(Of Point3d).ToList, viewscale, min, max)
        markups.Draw()
        AllMarkups.Add(markups)
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub MarkupColor(pts As Point3d, sht As Short, Optional viewscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1)
        MarkupOverrides.ColorCC = Color.FromColorIndex(ColorMethod.ByAci, sht)
        Dim markups As New MarkupOverrides(New List(Of Point3d) From {pts}, viewscale, min, max)
        markups.Draw()
        AllMarkups.Add(markups)
    End Sub
End Module
End Namespace
