' Extends a floor panel into a summary of a whole floor, gathering its panels, beams, columns,
' boundary curves and grids along with elevation and height.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Public Class FloorSumary
    Inherits FloorInfor
    Public Property Region As Region
    Public LTS As New List(Of Rectangle)
    Public Floors As New List(Of FloorInfor)
    Public Beams As New List(Of BeamInfor)
    Public Columns As New List(Of ColumnInfor)
    Public ColumnSumary As New List(Of List(Of String))
    Public Boundaries As New List(Of Curve)
    Public ThickAddress As String = ""
    Public HeightAddress As String = ""

    Public ReadOnly Property Thickm As Double
        Get
            ' Values above 10 are taken as millimetres, so 120 gives 0.12, while 0.15 is returned
            ' unchanged.
            Return If(Thick > 10, 0.001 * Thick, Thick)
        End Get
    End Property

    Public Property Grids As List(Of BeamInfor)

    Public Property Elevation As Double
    Public Property Height As Double
End Class
End Namespace
