' Groups drawing objects into BlockCauKien containers so each "b.bangdauck" block can carry the
' "th." blocks and tagged curves that sit inside its bounds. GetCaukiens first collects the
' container blocks and candidate child blocks from a selection. It then assigns children by
' insertion point, and assigns curves from a drawing-wide search. FitBelowCaukien then moves every
' container stacked in the same column under a given one by one shared matrix.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep
Public Class BlockCauKien
    Public Extents3d As Extents3d
    Public BlockReference As BlockReference

    Public Theps As List(Of BlockReference)
    Public Lines As List(Of Curve)

    Public Sub New(br As BlockReference)
        BlockReference = br
        ' Extents are captured once here and never refreshed by Move, so later containment tests
        ' still use the original box.
        Extents3d = br.Bounds.Value
        Theps = New List(Of BlockReference)
        Lines = New List(Of Curve)
    End Sub

    ''' <summary>
    ''' Children and the block receive the same matrix, so their relative layout is preserved.
    ''' </summary>
    Public Sub Move(m3d As Matrix3d)
        For Each i In Theps
            i.TransformBy(m3d)
        Next
        For Each i In Lines
            i.TransformBy(m3d)
        Next
        BlockReference.TransformBy(m3d)
    End Sub

End Class

Module BlockCauKienExtensions
    ''' <summary>
    '''<para>Move the caukiens below "ck" by m3d</para>
    '''</summary>
    '''
    <Extension()>
    Public Sub FitBelowCaukien(ck As BlockCauKien, caukiens As List(Of BlockCauKien), m3d As Matrix3d)
        ' Candidates share ck's X within the 0.1 tolerance and lie more than 10 units lower, which
        ' also excludes ck itself; sorting by -Y puts the nearest first. With ck at Y=100, blocks
        ' at Y=80 and Y=50 qualify in that order, one at Y=95 does not.
        Dim listcaukiens = caukiens.Where(Function(x) Maths.Eq(x.BlockReference.Position.X, ck.BlockReference.Position.X, 0.1) AndAlso x.BlockReference.Position.Y < ck.BlockReference.Position.Y - 10).OrderBy(Function(x) -x.BlockReference.Position.Y).ToList
        Dim c = listcaukiens.FirstOrDefault
        While c IsNot Nothing
            c.Move(m3d)
            listcaukiens.Remove(c)
            c = listcaukiens.FirstOrDefault
        End While
    End Sub

    ''' <summary>
    '''<para>Return List of BlockReference "b.bangdauck" and its theps, bdcks inside</para>
    '''</summary>
    '''
    <Extension()>
    Public Function GetCaukiens(p0 As Point3d, tr As Transaction) As List(Of BlockCauKien)
        Dim ed = Curs.Editor
        ' Only inserts carrying xdata under an app name matching this pattern are considered; the
        ' overload below then keeps those whose X span covers p0.X.
        Dim psr = ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.Start, "INSERT"), New TypedValue(DxfCode.XDataStart), New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.VHH.TTH*")}))
        Return GetCaukiens(psr, tr, p0, True)
    End Function
    <Extension()>
    Public Function GetCaukiens(psr As PromptSelectionResult, tr As Transaction) As List(Of BlockCauKien)
        Return GetCaukiens(psr, tr, Point3d.Origin, False)
    End Function

    <Extension()>
    Public Function GetCaukiens(psr As PromptSelectionResult, tr As Transaction, p0 As Point3d, Optional matchp0 As Boolean = True) As List(Of BlockCauKien)
        Dim ed = Curs.Editor
        Dim db = Curs.Database
        Dim list As New List(Of BlockReference)
        Dim listck As New List(Of BlockCauKien)

        If psr.Status = PromptStatus.OK Then
            For Each i As SelectedObject In psr.Value
                Dim br = TryCast(tr.GetObject(i.ObjectId, OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For
                Dim brName = br.RealName
                If brName.Any("b.bangdauck") Then
                    If Not matchp0 OrElse Maths.Inside(p0.X, br.Bounds.Value.MinPoint.X, br.Bounds.Value.MaxPoint.X) Then
                        listck.Add(New BlockCauKien(br))
                    End If
                ElseIf brName.Any("th.") Then
                    list.Add(br)
                End If
            Next
            ' Children are assigned top-down, each to the first container whose box holds its
            ' insertion point.
            list = list.OrderBy(Function(x) -x.Position.Y).ToList
            For Each i As BlockReference In list
                ' The Y window is shifted down by 1. A container spanning Y 0..50 accepts a child
                ' at Y=-0.5 but not one at Y=49.5.
                Dim ck = listck.FirstOrDefault(Function(x) Maths.Inside(i.Position.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) AndAlso
                                                           Maths.Inside(i.Position.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1))
                If ck IsNot Nothing Then
                    ck.Theps.Add(i)
                End If
            Next
        End If

        ' Runs even when the first selection failed, but then no containers exist and every curve
        ' is dropped; curves are matched by start point with the same shifted window.
        psr = ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.Start, "*LINE"), New TypedValue(DxfCode.XDataStart), New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.VHH.TTH.BDCK")}))
        If psr.Status = PromptStatus.OK Then
            For Each j As SelectedObject In psr.Value
                Dim line = TryCast(tr.GetObject(j.ObjectId, OpenMode.ForRead), Curve)
                If line Is Nothing Then Continue For
                Dim ck = listck.FirstOrDefault(Function(x) Maths.Inside(line.StartPoint.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) AndAlso
                                                           Maths.Inside(line.StartPoint.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1))
                If ck IsNot Nothing Then
                    ck.Lines.Add(line)
                End If
            Next
        End If

        ' Containers without children are still returned.
        Return listck
    End Function

End Module
End Namespace
