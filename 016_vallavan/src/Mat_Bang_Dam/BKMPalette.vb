' Hosts five WPF views held in MyCommands inside one AutoCAD palette set, and feeds them from
' whatever the user has pre-selected in the drawing. The constructor docks the views, keeps the
' palette's visibility across document switches through the shared wasVisible flag, and hooks
' Doc_ImpliedSelectionChanged to implied selection. That handler makes two read passes over the
' selection. Beam dimensions go to taodamwpf and column curves go to taocotwpf.
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Windows
Imports System.Windows.Forms
Namespace Mat_Bang_Dam
Public Class BKMPalette
    Inherits Autodesk.AutoCAD.Windows.PaletteSet
    ''' <summary>
    ''' Shared rather than per instance; it is written when a document is deactivated and read back
    ''' when the next one is activated.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The plan palette: MBD_VALLAVAN opens tab 1 (beams), VTS_VALLAVAN tab 4 (slab steel). Beams and
    ''' columns picked in the drawing fill their views.
    ''' </summary>
    Sub New()
        MyBase.New("Mặt bằng")
        AddVisual("Cột", MyCommands.taocotwpf)
        AddVisual("Dầm", MyCommands.taodamwpf)
        AddVisual("Thép lớp", MyCommands.theplop)
        AddVisual("Thép miền", MyCommands.thepmien)
        AddVisual("Thép sàn", MyCommands.thepsan)
        AddHandler Core.Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        ' The palette reappears only when a document exists and the palette was visible when the
        ' previous document lost focus.
        AddHandler Core.Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
        PaletteUtils.OnImpliedSelection(AddressOf Doc_ImpliedSelectionChanged)
    End Sub
    Private Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        Try
            ' Any sender that is not a Document ends the handler without touching the views.
            Dim doc As Document = TryCast(sender, Document)
            If doc Is Nothing Then Return
            Dim res As PromptSelectionResult = Nothing
            Try
                ' If SelectImplied throws, the message is printed and res stays Nothing, so both
                ' passes below are skipped.
                res = doc.Editor.SelectImplied()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message, "")
            End Try
            Dim fo = New BeamInfor()
            Dim choseDim As RotatedDimension = Nothing
            ' A selection of 100 or more objects is ignored entirely, and so is a failed or
            ' cancelled one.
            If Not res Is Nothing AndAlso res.Status = PromptStatus.OK AndAlso res.Value.Count < 100 Then
                Dim ids = New List(Of ObjectId)
                Using tr = Curs.Start(Nothing)
                    For Each id In res.Value.GetObjectIds
                        Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        choseDim = TryCast(ent, RotatedDimension)
                        If Not choseDim Is Nothing AndAlso Not choseDim.GetXDataForApplication("MIVELIA.MBD.BEA") Is Nothing Then
                            ids.Add(choseDim.ObjectId)
                            ' fo is overwritten for each tagged dimension, so the last one in
                            ' selection order decides the steel shown in the beam view.
                            fo = BeamInfor.ReadFrom(choseDim)
                        End If
                    Next
                    tr.Commit()
                End Using
                ' The beam view is updated only when at least one tagged dimension was found and
                ' taodamwpf exists.
                If ids.Count > 0 Then
                    If Not MyCommands.taodamwpf Is Nothing Then
                        MyCommands.taodamwpf.ReadSteel(fo)
                        MyCommands.taodamwpf.SelectedSet = ids
                    End If
                End If
                ' CLS is replaced on every qualifying selection change, so columns from an earlier
                ' selection are dropped even when no column is picked now.
                MyCommands.taocotwpf.CLS = New List(Of ColumnInfor)
                Using tr = Curs.Start(Nothing)
                    For Each id In res.Value.GetObjectIds
                        Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        Dim cv = TryCast(ent, Curve)
                        If Not cv Is Nothing AndAlso Not cv.GetXDataForApplication("MIVELIA.VHH.COL") Is Nothing Then
                            Dim lc = New ColumnInfor(cv)
                            ' Columns whose Name is empty are left out of CLS.
                            If lc.Name <> "" Then
                                MyCommands.taocotwpf.CLS.Add(lc)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
                If MyCommands.taocotwpf.CLS.Count > 0 Then
                    ' Only the first column fills the text boxes. With "0.#", a B of 250 shows as
                    ' "250" and 250.46 shows as "250.5".
                    Dim kieu = MyCommands.taocotwpf.CLS.FirstOrDefault()
                    MyCommands.taocotwpf.BxKhac.Text = kieu.B.ToString("0.#")
                    MyCommands.taocotwpf.HyKhac.Text = kieu.H.ToString("0.#")
                    MyCommands.taocotwpf.tbLeftKhac.Text = kieu.Left.ToString("0.#")
                    MyCommands.taocotwpf.tbBottomKhac.Text = kieu.Bottom.ToString("0.#")
                    MyCommands.taocotwpf.tbTienToKhac.Text = kieu.Name
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub
End Class
End Namespace
