Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
''' <summary>
''' Rain over the game view: short transient lines that fall through the view rectangle and start
''' again at its top.
''' </summary>
Public Class WeatherManager
    Private ReadOnly _doc As Document
    Private ReadOnly _drops As New List(Of Line)
    Private ReadOnly _ids As New IntegerCollection()
    Private ReadOnly _rng As New Random()
    Private _shown As Boolean
    Private Const DropCount As Integer = 40
    Private Const DropLength As Double = 4
    Private Const FallSpeed As Double = 120

    Public Sub New(doc As Document)
        _doc = doc
    End Sub

    ''' <summary>Moves the drops by dt seconds inside the rectangle (x, y) - (x + w, y + h).</summary>
    Public Sub Update(dt As Double, x As Double, y As Double, w As Double, h As Double)
        If _drops.Count = 0 Then
            For i As Integer = 1 To DropCount
                Dim px = x + _rng.NextDouble() * w
                Dim py = y + _rng.NextDouble() * h
                Dim drop As New Line(New Point3d(px, py, 0), New Point3d(px - 1, py - DropLength, 0))
                drop.ColorIndex = 5
                _drops.Add(drop)
            Next
        End If
        For Each drop In _drops
            Dim move = -FallSpeed * dt
            If drop.EndPoint.Y + move < y Then
                Dim px = x + _rng.NextDouble() * w
                drop.StartPoint = New Point3d(px, y + h, 0)
                drop.EndPoint = New Point3d(px - 1, y + h - DropLength, 0)
            Else
                drop.TransformBy(Matrix3d.Displacement(New Vector3d(0, move, 0)))
            End If
        Next
    End Sub

    Public Sub Draw(tm As TransientManager)
        For Each drop In _drops
            If _shown Then
                tm.UpdateTransient(drop, _ids)
            Else
                tm.AddTransient(drop, TransientDrawingMode.DirectShortTerm, 128, _ids)
            End If
        Next
        _shown = _drops.Count > 0
    End Sub

    Public Sub Cleanup(tm As TransientManager)
        If _shown Then
            For Each drop In _drops
                tm.EraseTransient(drop, _ids)
            Next
        End If
        For Each drop In _drops
            drop.Dispose()
        Next
        _drops.Clear()
        _shown = False
    End Sub
End Class
