' Reacts to changes in the drawing's pickfirst selection by loading beam and column data into two
' palette panels held on MyCommands. The handler makes two read-only passes over the same selected
' ids. The first pass collects tagged rotated dimensions and gives the beam panel the last one's
' BeamInfor plus all their ids. The second pass rebuilds the column panel's list from tagged
' curves and copies the first column's sizes into its text fields.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Namespace Mat_bang_dam

    Public Class BKMPalette
        Inherits PaletteSet

        ''' <summary>
        ''' Fills the beam and column panels from the pickfirst set. Only dimensions tagged
        ''' "MIVELIA.MBD.BEA" and curves tagged "MIVELIA.VHH.COL" are read.
        ''' </summary>
        Private Sub Doc_ImpliedSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim doc As Document = TryCast(sender, Document)

            If doc Is Nothing Then
                EDs.Princ("doc=null", "")
                Return
            End If

            Dim psr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = Nothing
            Try
                ' SelectImplied can throw. The exception is only reported, psr stays Nothing, and
                ' the whole update is skipped.
                psr = doc.Editor.SelectImplied()
            Catch ee As Autodesk.AutoCAD.Runtime.Exception
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ee.Message, "")
            End Try
            Dim beamInfor As New BeamInfor
            Dim dbs As RotatedDimension = Nothing
            If psr IsNot Nothing Then
                If psr.Status = PromptStatus.OK Then
                    ' Selections of 100 or more objects are ignored, so neither panel changes for
                    ' them.
                    If psr.Value.Count < 100 Then
                        Dim ids As New List(Of ObjectId)
                        Using tr As Transaction = Curs.Start(Nothing)
                            For Each id As ObjectId In psr.Value.GetObjectIds()
                                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                                dbs = TryCast(ent, RotatedDimension)
                                If dbs IsNot Nothing Then
                                    If dbs.GetXDataForApplication("MIVELIA.MBD.BEA") IsNot Nothing Then
                                        ids.Add(dbs.ObjectId)
                                        ' Each tagged dimension overwrites beamInfor, so with
                                        ' several selected the panel shows the last one read,
                                        ' while ids keeps every one of them.
                                        beamInfor = BeamInfor.ReadFrom(dbs)
                                    End If
                                End If
                            Next
                            tr.Commit()
                        End Using
                        ' With no tagged dimension the beam panel keeps its previous data and
                        ' selected set.
                        If ids.Count > 0 Then
                            If MyCommands.taodamwpf IsNot Nothing Then
                                MyCommands.taodamwpf.ReadSteel(beamInfor)
                                MyCommands.taodamwpf.SelectedSet = ids
                            End If
                        End If

                        ' The column list is replaced on every pass, so columns from an earlier
                        ' selection are dropped even when this selection holds none.
                        MyCommands.taocotwpf.CLS = New List(Of ColumnInfor)
                        Using tr As Transaction = Curs.Start(Nothing)
                            For Each id As ObjectId In psr.Value.GetObjectIds()
                                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                                Dim cv = TryCast(ent, Curve)
                                If cv IsNot Nothing Then
                                    If cv.GetXDataForApplication("MIVELIA.VHH.COL") IsNot Nothing Then
                                        Dim objCOL As New ColumnInfor(cv)
                                        ' Columns whose Name comes back empty are not listed.
                                        If objCOL.Name <> "" Then
                                            MyCommands.taocotwpf.CLS.Add(objCOL)
                                        End If
                                    End If
                                End If
                            Next
                            tr.Commit()
                        End Using
                        ' Only the first listed column fills the fields, and when none were found
                        ' the fields keep their old text. The "0.#" format drops a zero fraction,
                        ' so 300 shows as "300" and 250.5 as "250.5".
                        If MyCommands.taocotwpf.CLS.Count > 0 Then
                            Dim col = MyCommands.taocotwpf.CLS.FirstOrDefault
                            MyCommands.taocotwpf.BxKhac.Text = col.B.ToString("0.#")
                            MyCommands.taocotwpf.HyKhac.Text = col.H.ToString("0.#")
                            MyCommands.taocotwpf.tbLeftKhac.Text = col.Left.ToString("0.#")
                            MyCommands.taocotwpf.tbBottomKhac.Text = col.Bottom.ToString("0.#")
                            MyCommands.taocotwpf.tbTienToKhac.Text = col.Name
                        End If
                    End If
                End If
            End If
        End Sub

        Private Shared wasVisible As Boolean = False
    End Class
End Namespace
