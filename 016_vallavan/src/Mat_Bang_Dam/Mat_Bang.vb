' Stores slab (floor) records as XData on AutoCAD text or curve entities, and groups many such
' records into per-level summaries. FloorInfor reads its fields back through one of two
' constructors and writes them with the matching SaveTo overload. The text form and the curve form
' use different XData index layouts, so each constructor must stay in step with its own SaveTo.
' IsMatchTo decides whether two floors are the same type, first by thickness and then by shape.
' FloorSumary extends FloorInfor with lists that gather the floors, beams, columns, walls and
' doors of one level.
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports acare = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Internal.PropertyInspector
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Internal.DatabaseServices
Imports System.Runtime.InteropServices
Imports vallavan.Constants
Imports vallavan.XDatas
Imports vallavan.sxBasic
Imports vallavan.ExcelHelpers
Imports Microsoft.Office.Interop

Namespace Mat_Bang_Dam
Public Class FloorInfor
    ''' <summary>
    ''' XData application name that both constructors read and both SaveTo overloads write.
    ''' </summary>
    Public Const XName As String = "MIVELIA.CDS.FLO"
    Public ObjectId As ObjectId
    Public Property Region As Region
    Public Function isRectangle() As Boolean
        ' True only when a Rectangle is set and either no Region exists or the Region area equals
        ' the curve area within 1.
        Return Rectangle.HasValue AndAlso (Region Is Nothing OrElse Maths.Eq(Region.Area, Curve.Area, 1))
    End Function
    Public ColumnInfor As ColumnInfor
    Public Curve As Curve
    Public DBText As DBText
    Public HasWall As Boolean = False
    Public Name As String = "S"
    Public Prefix As String = "S"
    Public Note As String = ""
    Public Coordinates As New List(Of Point3d)
    Public Centroid As Point3d = Point3d.Origin
    Public Thickness As Double = 0
    Public Level As Double = 0
    Public Count As Integer = 1

    Public Sub New()
    End Sub

    Public Sub New(ByVal txt As DBText)

        DBText = txt
        ObjectId = txt.ObjectId
        Name = txt.TextString

        Dim rb As ResultBuffer = txt.GetXDataForApplication(XName)
        If rb IsNot Nothing Then
            Dim vals As TypedValue() = rb.AsArray()
            ' At least one coordinate must follow the seven leading entries; otherwise every field
            ' keeps its default.
            If vals.Length > 7 Then
                ' Name is taken from the text string, so only Prefix and Note are read from this
                ' layout.
                Prefix = vals(2).Value
                Note = vals(3).Value
                Coordinates = New List(Of Point3d)
                ' Every entry from index 7 (after the three place holders SaveTo writes) to the
                ' end is cast to Point3d, so a non-point value there throws.
                For i As Integer = 7 To vals.Length - 1
                    Coordinates.Add(CType(vals(i).Value, Point3d))
                Next
                Curve = Curves.FromVertexs(Coordinates.ToArray)
            End If
        End If
    End Sub

    Sub SaveTo(ByVal txt As DBText)
        txt.TextString = Name
        ' Text layout is 1 Thickness, 2 Prefix, 3 Note and 4 to 6 placeholders, with points from
        ' index 7.
        Dim rb As ResultBuffer = InitXdata(XName, Thickness, Prefix, Note, "A", "B", "C")
        For Each pt In Coordinates
            ' Each vertex is written as an XCoordinate point, which the constructors cast back to
            ' Point3d.
            rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, pt))
        Next
        txt.XData = rb
    End Sub

    Public Sub New(ByVal txt As Curve)
        ' When valid XData is present, this curve is later replaced by one rebuilt from the stored
        ' coordinates.
        Curve = txt
        ObjectId = txt.ObjectId

        Dim rb As ResultBuffer = txt.GetXDataForApplication(XName)
        If rb IsNot Nothing Then
            Dim vals As TypedValue() = rb.AsArray()
            If vals.Length > 7 Then
                Name = vals(1).Value
                Prefix = vals(2).Value
                Note = vals(3).Value
                Thickness = vals(4).Value
                Level = vals(5).Value
                Coordinates = New List(Of Point3d)
                For i As Integer = 7 To vals.Length - 1
                    Coordinates.Add(CType(vals(i).Value, Point3d))
                Next
                Curve = Curves.FromVertexs(Coordinates.ToArray)
                ' The wall flag is stored as 1 or 0 by SaveTo and is parsed back from its text
                ' form.
                HasWall = vals(6).Value.ToString().IsTrue
            End If
        End If
    End Sub

    Sub SaveTo(ByVal txt As Curve)
        ' Curve layout is 1 Name, 2 Prefix, 3 Note, 4 Thickness, 5 Level and 6 wall flag; the
        ' constructor reads these same indices.
        Dim rb As ResultBuffer = InitXdata(XName, Name, Prefix, Note, Thickness, Level, If(HasWall, 1, 0))
        For Each pt In Coordinates
            rb.Add(New TypedValue(DxfCode.ExtendedDataXCoordinate, pt))
        Next
        txt.XData = rb
    End Sub

    Friend Property Rectangle As Rectangle

    Public Property Area As Double
    Public Property LTArea As Double
    Public Property ObjectIdCollection As New ObjectIdCollection
    Public Property ItemSegment As ItemSegment

    Public Drawn As Boolean = False
    Public IsCount As Boolean = False
    Public S As Double = 0
    Public P As Double = 0

    ''' <summary>
    ''' Checks run from cheapest to costliest. Thickness must agree within 0.1, so 200 and 200.05
    ''' pass the first check.
    ''' </summary>
    Public Function IsMatchTo(ByVal that As FloorInfor) As Boolean
        If Me Is that Then
            Return True
        ElseIf Not Maths.Eq(Thickness, that.Thickness, 0.1) Then
            Return False
        ElseIf Region IsNot Nothing AndAlso Region.Area > 1 Then
            If that.Region Is Nothing OrElse Not Maths.Eq(that.Region.Area, Region.Area, 1) Then
                Return False
            Else
                ' Clones are compared so the original regions are not moved or merged.
                Dim clone1 As Region = Region.Clone
                Dim clone2 As Region = that.Region.Clone
                Dim a As Double = clone1.Area
                ' After their middle centers are aligned, the union of two equal shapes keeps the
                ' original area. Two 10x10 squares give 100, but rotating one by 45 degrees
                ' enlarges the union, so they do not match.
                clone2.TransformBy(Matrix3d.Displacement(clone2.MiddleCenter.GetVectorTo(clone1.MiddleCenter)))
                clone1.BooleanOperation(BooleanOperationType.BoolUnite, clone2)
                Return Maths.Eq(clone1.Area, a, 1)
            End If
        Else
            If Not Maths.Eq(Curve.Area, that.Curve.Area, 0.1) OrElse Not Maths.Eq(Curves.Length(Curve), Curves.Length(that.Curve), 0.1) Then Return False
            ' Area and length must first agree within 0.1. Then every vertex of the other floor,
            ' shifted by the centroid offset, must lie within 1 of this curve.
            If Not that.Coordinates.Any(Function(x) TimGiaoCat.MinDist(Me.Curve, x.TransformBy(Matrix3d.Displacement(that.Centroid.GetVectorTo(Me.Centroid))), False) > 1) Then
                Return True
            End If
            Return False
        End If
    End Function
End Class

Public Class FloorSumary
    Inherits FloorInfor
    Public Sub New()

    End Sub
    Public Const SOLID As String = "MIVELIA.MBD.BeamInfor.3DSOLID"
    Public Const Line3d As String = "MIVELIA.MBD.BeamInfor.3DLINE"
    ''' <summary>
    ''' Shadows the base Region, so code that holds this object as a FloorInfor sees the base
    ''' property instead.
    ''' </summary>
    Public Shadows Property Region As Region

    Public ReadOnly Property Thickm As Double
        Get
            ' Returns 0 when Beams is Nothing or empty. Otherwise the first beam's Thick is scaled
            ' by 0.001, so 250 becomes 0.25.
            If sxBasic.VbLanguageExts.IsNN(Beams) AndAlso Beams.Count > 0 Then
                Return Beams.FirstOrDefault().Thick * 0.001
            Else
                Return 0
            End If
        End Get
    End Property
    Public LTS As New List(Of Rectangle)
    Public Floors As New List(Of FloorInfor)
    Public Ceilings As New List(Of FloorInfor)
    Public FBeams As New List(Of FloorInfor)
    Public LanhTos As New List(Of FloorInfor)
    Public Sans As New List(Of FloorInfor)
    Public FHoles As New List(Of FloorInfor)
    Public Beams As New List(Of BeamInfor)
    Public FColumns As New List(Of FloorInfor)
    Public Columns As New List(Of ColumnInfor)
    Public ColumnSumary As New List(Of List(Of String))
    Public Boundaries As New List(Of Curve)
    Public Layers As New List(Of ItemSegment)
    Public Doors As New List(Of ItemSegment)
    Public Walls As New List(Of ItemSegment)
    Public OutSides As New List(Of ItemSegment)
    Public ThickAddress As String = ""
    Public HeightAddress As String = ""
    ''' <summary>
    ''' These properties have no initializer and stay Nothing until assigned, unlike the list fields
    ''' above.
    ''' </summary>
    Public Property Grids As List(Of BeamInfor)
    Public Property Elevation As Double
    Public Property Height As Double
    Public Property FloorAll As List(Of FloorInfor)
    Public Property FullDoors As List(Of ItemSegment)
    Public Property FullWalls As List(Of ItemSegment)
    Public Property FullColumns As New List(Of FloorInfor)
    Public Property Mias As New List(Of Curve)
End Class
End Namespace
