' Hosts the WPF strip-footing panel in a palette set and loads it from the drawing's pickfirst
' selection. The shared wasVisible flag is written when a document is deactivated and read when
' one is activated, so the palette keeps its visibility across document switches. When the implied
' selection changes, selected rotated dimensions carrying footing XData are collected. The last of
' them is read into the panel together with all their ids, and the palette is shown.
Imports System.Collections.Generic
Imports Acad = Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports System
Namespace Mat_Bang_Dam
Public Class MBMBPaletteSet
    Inherits Autodesk.AutoCAD.Windows.PaletteSet
    ''' <summary>
    ''' Shared by all instances. It is set in the deactivation handler and read in the activation
    ''' handler, so it carries visibility from one document to the next.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The panel of MBB_VALLAVAN: the strip-footing plan view, filled from the footings picked in the drawing.
    ''' </summary>
    Sub New()
        MyBase.New("Móng băng")
        AddVisual("Móng băng", MyCommands._TaoMBWPF)
        AddHandler Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        ' With no active document the palette is hidden, whatever the flag holds.
        AddHandler Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
        PaletteUtils.OnImpliedSelection(AddressOf Doc_ImpliedSelectionChanged)
    End Sub
    ''' <summary>
    ''' The sender must be an AutoCAD Document; any other sender ends the handler quietly.
    ''' </summary>
    Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        Try
            Dim doc = TryCast(sender, Acad.Document)
            If doc Is Nothing Then Exit Sub

            ' get current selection
            Dim selection As PromptSelectionResult = Nothing

            Try
                ' A runtime exception here is only logged, leaving selection Nothing, so the panel
                ' is left untouched.
                selection = doc.Editor.SelectImplied()
            Catch ee As Autodesk.AutoCAD.Runtime.Exception
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ee.Message, "")
            End Try

            Dim mb As New MongBang

            If selection IsNot Nothing AndAlso selection.Status = PromptStatus.OK Then
                Dim ColIDs As New List(Of ObjectId)
                Using tr As Transaction = Curs.Start(Nothing)
                    For Each id In selection.Value.GetObjectIds
                        Dim en = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        Dim d = TryCast(en, RotatedDimension)
                        If d Is Nothing Then Continue For
                        If d.GetXDataForApplication("MIVELIA.MBD.FOU") Is Nothing Then Continue For
                        ColIDs.Add(d.ObjectId)
                        ' Each matching dimension overwrites mb, so the last footing in selection
                        ' order is loaded, while ColIDs keeps every match.
                        mb = MongBang.ReadFrom(d) ''rec IMPORTANT !!!!!!!
                    Next
                    tr.Commit()
                End Using
                ' The panel is filled and shown only when at least one footing dimension was
                ' found. The control is created on demand if the palette has not built it yet.
                If ColIDs.Count > 0 Then
                    If MyCommands._TaoMBWPF Is Nothing Then MyCommands._TaoMBWPF = New TaoMBWPF()
                    MyCommands._TaoMBWPF.ReadSteel(mb)
                    MyCommands._TaoMBWPF.SelectedSet = ColIDs
                    MyCommands.Show_MBMB_PaletteSet()
                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ex" & ex.Message, "")
        End Try
    End Sub
End Class
End Namespace
