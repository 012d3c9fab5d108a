Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Dam
Public Class THKLCDSPalette
    Inherits PaletteSet

    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The panel of XTL_VALLAVAN: column, beam and slab quantities by floor; beams picked in the drawing
    ''' fill the beam view.
    ''' </summary>
    Sub New()
        MyBase.New("Khối lượng cột dầm sàn")
        AddVisual("Khối lượng", MyCommands.thklcdswpf)
        AddHandler Core.Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        AddHandler Core.Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
        PaletteUtils.OnImpliedSelection(AddressOf Doc_ImpliedSelectionChanged)
    End Sub
    Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        Try
            ' Lấy tài liệu đang hoạt động (Document Manager) từ object sender
            Dim activeDoc As Document = TryCast(sender, Document)
            If activeDoc Is Nothing Then Return
            ' Lấy tập hợp các đối tượng được chọn (nếu có)
            Dim selectionRes As PromptSelectionResult = Nothing
            Try
                ' A runtime exception here leaves selectionRes as Nothing, so nothing is read into
                ' the window.
                selectionRes = activeDoc.Editor.SelectImplied()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message, "")
            End Try
            Dim beam = New BeamInfor()
            If selectionRes IsNot Nothing Then
                If selectionRes.Status = PromptStatus.OK Then

                    Dim ds As New List(Of ObjectId)
                    Using tr As Transaction = Curs.Start(Nothing)
                        For Each objId As ObjectId In selectionRes.Value.GetObjectIds()
                            ' Mở đối tượng (ở chế độ đọc duy nhất)
                            Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                            Dim rotate = TryCast(ent, RotatedDimension)
                            If rotate Is Nothing Then Continue For
                            ' Only rotated dimensions carrying XData for "MIVELIA.MBD.BEA" count as
                            ' beam annotations.
                            If rotate.GetXDataForApplication("MIVELIA.MBD.BEA") Is Nothing Then Continue For
                            ds.Add(rotate.ObjectId)
                            ' Each match overwrites beam, so with several selected the window
                            ' shows the last one while SelectedSet holds them all.
                            beam = BeamInfor.ReadFrom(rotate)

                        Next
                        tr.Commit()
                    End Using
                    If ds.Count > 0 Then
                        ' The window is created only when at least one beam annotation is
                        ' selected.
                        If MyCommands.taodamwpf Is Nothing Then MyCommands.taodamwpf = New TaoDamWPF
                        MyCommands.taodamwpf.ReadSteel(beam)
                        MyCommands.taodamwpf.SelectedSet = ds
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
