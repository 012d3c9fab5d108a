' Holds the curves of one floor plan (boundary, grids, edges, holes, lower floors, center lines)
' together with derived outlines and the thickness and level of each region.
' GenerateEdgeBoundaries turns the Edges curves into closed EdgeBoundaries. It then pairs each
' outline with a PlanRegion whose thickness and level come from a nearby entry in
' EdgeBoundariesAndThicknessAnhLevels, or from the slab thickness box. Contains relies on
' Coordinates having been filled beforehand.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Namespace Mat_Bang_Dam
Public Class Plan
    Public Property Boundary As Curve
    Public Grids As New List(Of Curve)
    Public Edges As New List(Of Curve)
    ''' <summary>
    ''' Nhóm lại từ Edges
    ''' </summary>
    ''' <remarks></remarks>
    Public EdgeBoundaries As New List(Of Curve)
    ''' <summary>
    ''' Lỗ thủng (Khoét lõm)
    ''' </summary>
    ''' <remarks></remarks>
    Public Holes As New List(Of Curve)
    Public HolesAndLowers As New List(Of Curve)
    Public LowerFloors As New List(Of Curve)
    Public CenterLines As New List(Of Curve)
    Public Xname As String = ""
    Public Property CenterLinesBoundary As Curve
    Public Property Boundary50 As Curve
    Public Property Boundaries50 As List(Of Curve)
    Public Property Coordinates As Point3dCollection
    Public Property Coordinates50 As Point3dCollection
    Public Property IsUp As Boolean
    Public Property IsDown As Boolean
    Public Property GridsAndName As List(Of GridInfor)
    ''' <summary>
    ''' Lookup source for GenerateEdgeBoundaries: an entry is matched to a new outline by the
    ''' distance between their bounding-box centers.
    ''' </summary>
    Public Property EdgeBoundariesAndThicknessAnhLevels As New List(Of PlanRegion)
    ''' <summary>
    ''' Stays Nothing until GenerateEdgeBoundaries produces at least one outline.
    ''' </summary>
    Public Property EdgeBoundariesAndThicknessAnhLevel As List(Of PlanRegion)
    Public Property Extents As Extents3d
    ''' <summary>
    ''' Direct
    ''' </summary>
    ''' <remarks></remarks>
    Public BoundId As ObjectId = ObjectId.Null
    Public OriginId As ObjectId = ObjectId.Null
    ''' <summary>
    ''' A wall (vách) plan and the plan's level, which CmdTaoMatCatDams orders the plans by; nothing
    ''' sets them yet, so every plan reads False and 0.
    ''' </summary>
    Public Property IsVT As Boolean
    Public Property Level As Double
    ''' <summary>
    ''' True when pt lies inside the plan's boundary.
    ''' </summary>
    Function Contains(pt As Point3d) As Boolean
        ' With no Coordinates set, every point counts as outside.
        Return Coordinates IsNot Nothing AndAlso Coords.Inside(pt, Coordinates)
    End Function
    Shared Function ChieuDaySan() As Double
        ' Read from the text box on each call, so later edits apply to regions built afterwards.
        Return ToDouble(MyCommands.taodamwpf.tbChieuDaySan.Text, 100)
    End Function
    Sub GenerateEdgeBoundaries()
        Dim edgeCurve As Curve = Nothing
        If Edges.Any Then
            Try
                'Curve => Region => Curve
                Dim list As List(Of Region) = DBObjectCollections.ToList(Of Region)(DBObjectCollections.ToList(Region.CreateFromCurves(DBObjectCollections.ToCollection(Edges))), Nothing) ' Region
                ' Smallest regions come first, so EdgeBoundaries is filled in ascending order of
                ' area.
                list = list.OrderBy(Function(x) x.Area).ToList
                For Each reg In list
                    ' The tolerance is 5% of the region's own area. For example, a region of 1000
                    ' gives a tolerance of 50, so a Boundary of 1030 causes that region to be
                    ' skipped.
                    If Maths.Eq(reg.Area, Boundary.Area, 0.05 * reg.Area) Then Continue For ' Bỏ các vật thể lớn bằng Boundary
                    ' The region is exploded and rejoined with a 0.01 tolerance. Only the first
                    ' joined curve is kept; the remainder are disposed below.
                    Dim col As DBObjectCollection = TryCombine(Curves.Explode(reg), False, 0.01)
                    edgeCurve = TryCast(col(0), Curve)
                    If col.Count > 0 AndAlso edgeCurve IsNot Nothing Then
                        EdgeBoundaries.Add(edgeCurve)
                    End If
                    For i As Integer = 1 To col.Count - 1
                        col(i).Dispose()
                    Next
                Next
                ' The regions are only temporary, so they are disposed once their outlines have
                ' been extracted.
                For Each r As Region In list
                    r.Dispose()
                Next
            Catch ex As Exception
                ' On any failure, the edges are joined directly and only curves with positive area
                ' are kept. This replaces whatever the region path had already added.
                EdgeBoundaries = DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(TryCombine(DBObjectCollections.ToCollection(Edges), False, 0.01)), Nothing).Where(Function(x) x.Area > 0).ToList
            End Try
            If EdgeBoundaries.Count > 0 Then
                EdgeBoundariesAndThicknessAnhLevel = New List(Of PlanRegion)
                For Each objBoundary In EdgeBoundaries
                    ' The first entry whose center lies strictly less than 10 units away wins. For
                    ' example, centers at (0,0) and (6,8) are exactly 10 apart, so they do not
                    ' match.
                    Dim item = EdgeBoundariesAndThicknessAnhLevels.FirstOrDefault(Function(x) Point3dExtensions.Dist2d(x.Boundary.Bounds.Value.MiddleCenter, objBoundary.Bounds.Value.MiddleCenter) < 10)
                    If item IsNot Nothing Then
                        EdgeBoundariesAndThicknessAnhLevel.Add(New PlanRegion(objBoundary, item.Thickness, item.Level, ""))
                    Else
                        ' An unmatched outline gets the current slab thickness and level 0.
                        EdgeBoundariesAndThicknessAnhLevel.Add(New PlanRegion(objBoundary, ChieuDaySan(), 0, ""))
                    End If
                Next
            End If
        End If
    End Sub
End Class
End Namespace
