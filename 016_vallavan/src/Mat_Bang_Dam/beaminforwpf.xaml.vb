' Shows one beam as a numbered row with a BeamSegmentWPF row for each of its segments, and lets
' the user rebuild those segments from the drawing. The click handler reads each picked
' RotatedDimension into a BeamInfor, keeping those with positive B and H and a curve longer than
' 10. It adds picked support curves to FLS.Boundaries, passes everything with the current Beam to
' TinhGoiDam, and replaces Beam.Items with the result. FLS must be assigned before the click,
' because its Boundaries list is read and extended in place.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports sxcad.mdTinhGoiDam
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Mat_Bang_Dam
Public Class BeamInforWPF
    Public Property Beam As BeamInfor
    Sub New(b As BeamInfor, ind As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        Beam = b
        STT.Content = CStr(ind) & "."
        For Each bi In Beam.Items
            ' The row number is 1-based, so the first segment shows "1.".
            Dim bsw As New BeamSegmentWPF(bi, Beam.Items.IndexOf(bi) + 1)
            Goals.Children.Add(bsw)
        Next
        ' XAML bindings resolve against this control, so they reach the Beam property.
        Me.DataContext = Me
    End Sub
    Friend Property FLS As FloorSumary
    Private Sub lbDoLai_Click(sender As Object, e As RoutedEventArgs)
        Dim dwg = Application.DocumentManager.MdiActiveDocument
        Dim ed = dwg.Editor

        WriteLine("Chọn tim dầm: ...", "")
        Dim beamIDs = EDs.Select(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")
        If beamIDs.Count = 0 Then Exit Sub

        WriteLine("Chọn nét gối dầm: ...", "")
        Dim Bds = FLS.Boundaries
        ' Support lines are only picked when the floor summary has no boundaries yet; otherwise
        ' the existing boundaries are reused and the loop below adds nothing.
        Dim LineIDs = If(Bds.Count = 0, EDs.Select(ed, 0, "*LINE", 8, LA_BT()), New List(Of ObjectId))

        Dim db = dwg.Database
        Using ts = db.TransactionManager.StartTransaction
            Dim rds As New List(Of RotatedDimension)
            Dim beamas As New List(Of BeamInfor)
            For Each beamid In beamIDs
                Dim rd = TryCast(ts.GetObject(beamid, OpenMode.ForRead), RotatedDimension)
                ' Entities that are not rotated dimensions, or that have no extents, are skipped.
                If rd Is Nothing OrElse Not rd.Bounds.HasValue Then Continue For
                Dim ba = BeamInfor.ReadFrom(rd)
                If ba.B > 0 AndAlso ba.H > 0 AndAlso Curves.Length(ba.Curve) > 10 Then
                    beamas.Add(ba)
                    rds.Add(rd)
                End If
            Next
            For Each lineID In LineIDs
                Dim cv = TryCast(ts.GetObject(lineID, OpenMode.ForRead), Curve)
                If cv Is Nothing OrElse Not cv.Bounds.HasValue OrElse Curves.Length(cv) < 10 Then Continue For
                ' Clones are stored, and Bds is FLS.Boundaries itself, so these copies stay on the
                ' floor summary for later calls.
                Bds.Add(DirectCast(cv.Clone(), Curve))
            Next

            Dim newItems = TinhGoiDam(beamas, Beam, Bds)
            Beam.Items = newItems

            ' The old rows are cleared first so the panel lists only the newly computed segments.
            Goals.Children.Clear()
            For Each newBeam In Beam.Items
                Dim ind = Beam.Items.IndexOf(newBeam) + 1
                Dim bsw As New BeamSegmentWPF(newBeam, ind)
                Goals.Children.Add(bsw)
            Next
        End Using
    End Sub

End Class
End Namespace
