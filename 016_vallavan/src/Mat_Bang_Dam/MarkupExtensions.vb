' Extension methods that wrap entities, points or a labelled point in a MarkupItem, draw it at
' once and keep it in the shared MarkupItem.Markups list. The single-entity overload forwards to
' the entity-list overload, which is the only path that sets a ClearWhen mode. The point overloads
' pass a view scale and min/max values to MarkupItem, and the single-point overload reuses the
' point-list constructor.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports vallaVan.UnitsFormater
Imports vallavan.Services
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
Public Module MarkupExtensions

    <Extension()>
    Public Sub MarkupSimple(e3d As Extents3d, Optional color As Integer = 1, Optional trm As Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode = 3, Optional mkh As MarkupHow = MarkupHow.Highlight, Optional clear As ClearWhen = ClearWhen.AnyCommand)
    End Sub

    <Extension()>
    Public Sub Markup(Of T As Entity)(ent As T,
                                      Optional trm As Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode = 3,
                                      Optional mkh As MarkupHow = MarkupHow.Highlight,
                                      Optional clear As ClearWhen = ClearWhen.AnyCommand)
        ' Wraps the one entity in a list so it follows the same draw-and-register path as a
        ' collection.
        Markup(ent.ConvertToList, trm, mkh, clear)
    End Sub

    <Extension()>
    Public Sub Markup(Of T As Entity)(ents As IEnumerable(Of T),
                                      Optional trm As Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode = 3,
                                      Optional mkh As MarkupHow = MarkupHow.Highlight,
                                      Optional clear As ClearWhen = ClearWhen.AnyCommand)
        ' Cast widens T to Entity because MarkupItem takes a List(Of Entity), and ToList builds
        ' that list from whatever sequence was passed.
        Dim mk As New MarkupItem(ents.Cast(Of Entity).ToList, mkh, trm)
        ' Only entity markups get a ClearWhenMode here; point and leader markups keep whatever
        ' MarkupItem sets by default.
        mk.ClearWhenMode = clear
        mk.Draw()
        ' Registered only after Draw, so the shared list holds markups that have already been
        ' drawn and keeps a reference to each after this call returns.
        MarkupItem.Markups.Add(mk)
    End Sub

    <Extension()>
    Public Sub Markup(ByVal pts As List(Of Point3d), Optional viewscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1, Optional color As Short = 1)
        ' viewscale, min and max go to MarkupItem unchanged, so the -1 defaults reach its
        ' constructor as they are.
        Dim mk As New MarkupItem(pts, viewscale, min, max)
        mk.Draw()
        MarkupItem.Markups.Add(mk)
    End Sub

    <Extension()>
    Public Sub Markup(ByVal p As Point3d, Optional viewscale As Double = 0.02, Optional min As Double = -1, Optional max As Double = -1)
        ' Wrapping the point in a list reuses the point-list constructor, but the default
        ' viewscale here is 0.02 against 0.01 for a point list.
        Dim mk As New MarkupItem(p.ConvertToList, viewscale, min, max)
        mk.Draw()
        MarkupItem.Markups.Add(mk)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub MarkupLeader(ByVal p As Point3d, strs As String, Optional tst As String = "", Optional viewscale As Double = 0.02, Optional min As Double = -1, Optional max As Double = -1)
        ' Builds a leader markup at p with the text strs and the optional tst string, then draws
        ' and registers it like the other overloads.
        Dim mk As New MarkupItem(p, strs, viewscale, tst, min, max)
        mk.Draw()
        MarkupItem.Markups.Add(mk)
    End Sub

    <Extension()>
    Public Sub MarkupLeader(Of T As Entity)(ByVal ents As List(Of T), pts As List(Of Point3d), Optional color As Short = 1, Optional viewscale As Double = 0.02, Optional min As Double = -1, Optional max As Double = -1)


    End Sub

End Module
End Namespace
