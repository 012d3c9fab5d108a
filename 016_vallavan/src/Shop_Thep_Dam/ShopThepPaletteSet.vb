' Builds a dockable palette set of seven WPF views and keeps it in step with the drawing. Its
' visibility follows document switches through a shared flag. Whenever the active document's
' implied selection changes, tagged entities are read and the first match is passed to the beam
' shop view. The constructor takes view instances from MyCommands, so they must already exist when
' it runs.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.ComponentModel
Imports System.Windows
Namespace Shop_Thep_Dam
Public Class ShopThepPaletteSet
    Inherits PaletteSet
    ''' <summary>
    ''' Shared across instances: it holds whether the palette was shown before the last document
    ''' switch, so that state can be restored when another document opens or activates.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        Try
            Dim doc As Document = TryCast(sender, Document)
            If doc Is Nothing Then Return
            Dim selectedIds As New List(Of ObjectId)()
            Dim itemSelectedIds As New List(Of ObjectId)()
            ' Empty lists are handed to an existing view before any reading; these same list
            ' objects are then filled in the loop below.
            If MyCommands._ShopThepWPF IsNot Nothing Then
                MyCommands._ShopThepWPF.SelectedSet = selectedIds
                MyCommands._ShopThepWPF.ItemSelectedSet = itemSelectedIds
            End If
            Dim psr As PromptSelectionResult = Nothing
            Try
                ' SelectImplied can throw; the message is printed, psr stays Nothing, and no
                ' entities are read.
                psr = doc.Editor.SelectImplied()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message, "")
            End Try
            Dim wallInfors As New List(Of WallInfor)()
            Dim itemSegments As New List(Of Mat_Bang_Dam.ItemSegment)()
            ' A failed selection, or one of 100 or more objects, is not read at all.
            If psr IsNot Nothing AndAlso psr.Status = PromptStatus.OK AndAlso psr.Value.Count < 100 Then
                Using tr As Transaction = Curs.Start(Nothing)
                    For Each id As ObjectId In psr.Value.GetObjectIds()
                        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        Dim wi As WallInfor = WallInfor.ReadFrom(ent)
                        Dim rd As RotatedDimension = TryCast(ent, RotatedDimension)

                        ' Entities with the BEA xdata split two ways. Rotated dimensions go to
                        ' wallInfors and selectedIds, while other entities become ItemSegments
                        ' built from B, Name and H. Both branches need H above 1.
                        If ent.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then
                            If rd IsNot Nothing Then
                                If wi.H > 1 Then
                                    selectedIds.Add(id)
                                    wallInfors.Add(wi)
                                End If
                            Else
                                If wi.H > 1 Then
                                    Dim seg As New Mat_Bang_Dam.ItemSegment()
                                    seg.B = wi.B
                                    seg.Name = wi.Name
                                    seg.H = wi.H
                                    itemSegments.Add(seg)
                                    itemSelectedIds.Add(id)
                                End If
                            End If

                        End If
                        ' This check is independent of the BEA tag, so an entity carrying both
                        ' xdata sets can be added to itemSegments twice. A segment passes when any
                        ' of B, H or T exceeds 1; for example, B=0, H=0, T=5 is accepted.
                        If (ent.GetXDataForApplication("sxCAD.ItemSegment") IsNot Nothing) Then
                            Dim seg As Mat_Bang_Dam.ItemSegment = Mat_Bang_Dam.ItemSegment.ReadFrom(ent)
                            If (seg.B > 1 OrElse seg.H > 1) OrElse seg.T > 1 Then
                                itemSelectedIds.Add(id)
                                itemSegments.Add(seg)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
                If wallInfors.Count > 0 OrElse itemSegments.Count > 0 Then
                    ' --- BẮT ĐẦU LOGIC MỚI ĐỂ MỞ PALETTE ---
                    If (MyCommands._ShopThepWPF Is Nothing) Then
                        MyCommands.ShopThep_VALLAVAN_cmd()
                        MyCommands._ShopThepWPF.SelectedSet = selectedIds
                        MyCommands._ShopThepWPF.ItemSelectedSet = itemSelectedIds
                    End If
                    ' Only the first item of each kind is passed. When both kinds are present,
                    ' ReadSteel runs twice, with the wall first and then the segment.
                    If (wallInfors.Count > 0) Then
                        MyCommands._ShopThepWPF.ReadSteel(wallInfors.FirstOrDefault())
                    End If
                    If (itemSegments.Count > 0) Then
                        MyCommands._ShopThepWPF.ReadSteel(itemSegments.FirstOrDefault())
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return
        End Try
    End Sub

    Sub New()
        MyBase.New("Shop Thép Dầm")
        ' ShopThep_VALLAVAN makes the views first, in this order; the cutting-options buttons open the settings (tab 3).
        AddVisual("Khối lượng dầm", MyCommands._KLDamWPF)
        AddVisual("Shop thép sàn", MyCommands._ShopThepSanWPF)
        AddVisual("Thép đai", MyCommands._ThepDaiWPF)
        AddVisual("Cài đặt", MyCommands._ShopThepSettingsWPF)
        AddVisual("Shop thép dầm", MyCommands._ShopThepWPF)
        AddVisual("Shop thép giằng", MyCommands._ShopGiangWPF)
        AddVisual("Thống kê thép bất kỳ", MyCommands._TkThepBatKyWPF)
        ' dm and dc both refer to the same DocumentManager, so handlers added through either
        ' respond to the same events.
        Dim dm As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim dc As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        AddHandler dc.DocumentActivated, Sub(s, e)
                                             ' 1. Ẩn/hiện theo document
                                             Visible = e.Document IsNot Nothing AndAlso wasVisible
                                         End Sub
        AddHandler dc.DocumentCreated, Sub(s, e)
                                           Visible = wasVisible
                                       End Sub
        AddHandler dc.DocumentToBeDeactivated, Sub(s, e)
                                                   ' lưu trạng thái trước khi deactivate document
                                                   wasVisible = Visible
                                               End Sub

        AddHandler dc.DocumentActivated, Sub(s, e)
                                             wasVisible = Visible
                                             ' With only one document open, activation hides the
                                             ' palette.
                                             If dc.Count = 1 Then
                                                 Visible = False
                                             End If
                                         End Sub
        AddHandler dm.DocumentActivated, Sub(s, e)
                                             Dim dmm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                                             If dmm IsNot Nothing Then
                                                 If dmm.MdiActiveDocument IsNot Nothing Then
                                                     ' Khi document được kích hoạt, đăng ký lại sự kiện ImpliedSelectionChanged
                                                     RemoveHandler dc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
                                                     AddHandler dc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
                                                 End If
                                             End If
                                         End Sub
    End Sub
End Class
End Namespace
