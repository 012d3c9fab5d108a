' Plan holds the curves of one floor plan, such as boundaries, grids, edges, holes, lower floors
' and centre lines, which callers fill in. GenerateEdgeBoundaries turns the loose Edges curves
' into closed outlines in EdgeBoundaries. Boundary must be set before that call because each
' region's area is compared with it.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports System.Linq

Namespace Mat_bang_dam
Public Class Plan
  Public Property Boundary() As Curve
  Public Property CenterLinesBoundary() As Curve
  Public Grids As New List(Of Curve)
  Public Edges As New List(Of Curve)
  Public EdgeBoundaries As New List(Of Curve)
  Public Holes As New List(Of Curve)
  Public HolesAndLowers As New List(Of Curve)
  Public LowerFloors As New List(Of Curve)

  Public CenterLines As New List(Of Curve)
  Public Property Boundary50() As Curve
  Public Property Boundaries50() As List(Of Curve)
  Public Property Coordinates() As Point3dCollection
  Public Property Coordinates50() As Point3dCollection
  Public Xname As String = ""
  Public BoundId As ObjectId = ObjectId.Null

  Public Sub GenerateEdgeBoundaries()
    Dim eb As Curve = Nothing
    If Edges.Any Then
      Try
        ' Regions are built from all edges and sorted by ascending area, so smaller enclosed areas
        ' are handled first.
        Dim Regions = Region.CreateFromCurves(Edges.ToCollection).ToList.ToList(Of Region)().OrderBy(Function(x) x.Area).ToList
        For Each reg As Region In Regions
          ' A region whose area is within 5% of Boundary's area is skipped as the outer outline.
          ' For example, with a Boundary area of 1000 and a region of 980, the tolerance is 49 and
          ' the difference is 20, so that region is skipped.
          If reg.Area.Eq(Boundary.Area, reg.Area * 0.05) Then
            Continue For
          End If
          Dim cvs As DBObjectCollection = reg.Explode.TryCombine(False)
          eb = TryCast(cvs(0), Curve)
          If cvs.Count > 0 AndAlso eb IsNot Nothing Then
            EdgeBoundaries.Add(eb)
          End If
          ' Only the first combined curve is kept; the remaining pieces are disposed here.
          For i As Integer = 1 To cvs.Count - 1
            cvs(i).Dispose()
          Next
        Next
        For Each r As Region In Regions
          r.Dispose()
        Next
      Catch ex As System.Exception
        ' If anything fails, the whole list is replaced by curves combined directly from Edges
        ' that have a positive Area, and any outlines added earlier in the loop are dropped.
        EdgeBoundaries = Edges.ToCollection.TryCombine(False).ToList.ToList(Of Curve)().Where(Function(x) x.Area > 0).ToList()
      End Try
    End If
  End Sub
End Class
End Namespace
