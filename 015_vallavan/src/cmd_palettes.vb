' Defines the AutoCAD palette set that hosts the rebar-cutting panel. The parameterless
' constructor sets the style, fixes the width, and adds a CatThepWPF instance of its own. The
' document-taking constructor instead wires document events that hide and restore the palette,
' using a shared wasVisible flag.
Imports System.Drawing
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices

Public Class cmd_palettes
    Inherits PaletteSet

    Public Sub New()
        MyBase.New("Cắt thép tường:")
        Style = PaletteSetStyles.ShowAutoHideButton
        Style = Style Or PaletteSetStyles.Snappable
        Style = Style Or PaletteSetStyles.ShowPropertiesMenu
        MinimumSize = New Size(320, 200)
        ' The width is locked at 320 and only the height can grow.
        MaximumSize = New Size(320, Integer.MaxValue)
        AddVisual("Create", New CatThepWPF)
    End Sub
    Private Shared wasVisible As Boolean = False

    Public Sub New(doc As Document)
        MyBase.New("Cắt thép tường:")
        Dim Docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

        ' The handler records visibility before any hiding and hides the palette when only one
        ' document remains.
        AddHandler Docs.DocumentCreated, Function(s, e)
                                             wasVisible = Visible
                                             ' If only one document is open,
                                             ' hide this modeless dialog
                                             If Docs.Count = 1 Then
                                                 Visible = False
                                             End If
                                             Return True
                                         End Function

        AddHandler Docs.DocumentDestroyed, Function(s, e)
                                               ' Restores the visibility remembered by the close or
                                               ' create handlers, but only when the event carries a
                                               ' document.
                                               Visible = (e.Document IsNot Nothing AndAlso wasVisible)
                                               Return True
                                           End Function

        ' Snapshots visibility at the start of a close so that DocumentDestroyed can restore it.
        AddHandler doc.BeginDocumentClose, Function(s, e)
                                               wasVisible = Visible
                                               Return True
                                           End Function
    End Sub
End Class
