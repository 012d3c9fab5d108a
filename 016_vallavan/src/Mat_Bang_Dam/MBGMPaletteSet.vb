' A palette set with a tab for creating tie beams and a tab for editing them, which keeps its
' visibility across document switches. When the pickfirst selection changes while the palette is
' shown, it finds rotated dimensions tagged with "MIVELIA.MBD.GM" xdata. It then loads one of them
' into the edit tab, passes all their ids to that tab, and switches to it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Namespace Mat_Bang_Dam
Public Class MBGMPaletteSet : Inherits Autodesk.AutoCAD.Windows.PaletteSet
    ''' <summary>
    ''' Shared, so the value saved by the deactivation handler is the one the activation handler
    ''' reads.
    ''' </summary>
    Private Shared wasVisible As Boolean = False  ' Static flag to remember last visibility

    ''' <summary>
    ''' The panel of VGM_VALLAVAN: tab 0 draws tie beams, tab 1 edits the ones picked in the drawing.
    ''' </summary>
    Sub New()
        MyBase.New("Giằng móng")
        AddVisual("Tạo giằng móng", MyCommands._TaoGMWPF)
        AddVisual("Sửa giằng móng", MyCommands._EditGMWPF)
        AddHandler Core.Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        ' Shows the palette again only if it was visible when the previous document lost focus; it
        ' stays hidden when no document is active.
        AddHandler Core.Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
        PaletteUtils.OnImpliedSelection(AddressOf Doc_ImpliedSelectionChanged)
    End Sub
    Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        If MyCommands._MBGMPaletteSet Is Nothing Then Exit Sub
        If Not MyCommands._MBGMPaletteSet.Visible Then Exit Sub
        Try
            Dim doc = TryCast(sender, Document)
            If doc Is Nothing Then Princ("doc=null") : Exit Sub
            Dim res As PromptSelectionResult = doc.Editor.SelectImplied
            Dim MongBang1 As New MongBang
            Dim GiangMong1 As New GiangMong
            If res IsNot Nothing Then
                If res.Status <> PromptStatus.OK Then Exit Sub
                ' Selections of 2000 or more objects are skipped without opening any of them.
                If res.Value.Count >= 2000 Then Exit Sub
                Dim selectedIds As New List(Of ObjectId)
                Using tr = Curs.Start
                    For Each selId In res.Value.GetObjectIds
                        Dim ent As Entity = TryCast(tr.GetObject(selId, OpenMode.ForRead), Entity)
                        Dim gm As RotatedDimension = TryCast(ent, RotatedDimension)
                        If gm IsNot Nothing Then
                            If gm.GetXDataForApplication("MIVELIA.MBD.GM") IsNot Nothing Then
                                selectedIds.Add(gm.ObjectId)
                                ' Each match overwrites GiangMong1, so the edit tab shows the last
                                ' tagged dimension in selection order.
                                GiangMong1 = GiangMong.ReadFrom(gm)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
                If Not selectedIds.Count > 0 Then Exit Sub
                ' Index 1 is the edit tab, following the order of the AddVisual calls.
                MyCommands._MBGMPaletteSet.Activate(1)
                MyCommands._EditGMWPF.ReadSteel(GiangMong1)
                MyCommands._EditGMWPF.SelectedSet = selectedIds
                MyCommands._MBGMPaletteSet.Visible = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message)
        End Try
    End Sub
End Class
End Namespace
