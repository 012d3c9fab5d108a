' Lets the user place a column of floor plans and measures a floor's drawing extents.
' GetLocationForDraw calls GetExtends first, which resets the module-wide spacing dy to 10000 plus
' the extents height, and that spacing then stacks one outline per floor downward during the drag.
' ePoint's Location keeps only X and Y.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_bang_dam.Agents
Namespace Mat_Bang_Dam
Module DrawItems
    ''' <summary>
    ''' Vertical spacing between stacked plans, overwritten by every GetExtends call.
    ''' </summary>
    Public dy As Double = 15000
    Function GetLocationForDraw(fls As List(Of SanEtabsWPF)) As List(Of Point3d)

        If fls Is Nothing OrElse fls.Count = 0 Then Return Nothing
        Dim ed As Editor = Curs.Editor
        Dim ex As Extents3d = GetExtends(fls(0))
        ' One rectangle the size of the first floor's extents, anchored at the origin, is cloned
        ' per floor, and copy i is shifted down by dy·i.
        Dim l As Polyline = Curves.FromExtents(Point3d.Origin, ex.MaxPoint - ex.MinPoint.GetAsVector)
        Dim cvs As New DBObjectCollection
        For i As Integer = 0 To fls.Count - 1
            Dim cv As Curve = TryCast(l.Clone, Curve)
            cv.TransformBy(Matrix3d.Displacement(New Vector3d(0, -dy * i, 0)))
            cvs.Add(cv)
        Next
        Dim pt0 As Point3d = Point3d.Origin
        Dim str As String = ""
        ' The temporary outlines are disposed whatever the drag returns; on cancel Nothing is
        ' returned.
        Dim res As PromptStatus = JigTranslation(cvs, pt0, "", str, vbLf & "Specify a location: ")
        l.Dispose()
        For Each o As DBObject In cvs
            o.Dispose()
        Next
        If res <> PromptStatus.OK Then Return Nothing
        Return pt0.ConvertToList()

    End Function
    Function GetExtends(wpf As SanEtabsWPF) As Extents3d
        GetExtends = New Extents3d
        Dim started As Boolean = False

        If Not wpf.FLS.Grids Is Nothing AndAlso wpf.FLS.Grids.Any Then
            For Each bo In wpf.FLS.Grids
                AddExt(GetExtends, started, bo.P01)
                AddExt(GetExtends, started, bo.P02)
            Next
        End If
        ' When grids alone give zero width or height within 0.1, as when all grids are parallel,
        ' beam ends and column locations are added.
        If Maths.Eq(GetExtends.Height, 0, 0.1) OrElse Maths.Eq(GetExtends.Width, 0, 0.1) Then
            EDs.Princ("GetExtends: e3d=" & GetExtends.ToString & " - W/H=" & GetExtends.Width & "/" & GetExtends.Height, "")
            If Not wpf.FLS.Beams Is Nothing Then
                For Each bo In wpf.FLS.Beams
                    AddExt(GetExtends, started, bo.P01)
                    AddExt(GetExtends, started, bo.P02)
                Next
            End If
            If Not wpf.FLS.Columns Is Nothing Then
                For Each bo In wpf.FLS.Columns
                    AddExt(GetExtends, started, bo.Location)
                Next
            End If
        End If
        dy = 10000 + GetExtends.Height

    End Function
    ''' <summary>
    ''' The first point replaces the initial extents rather than being added to them.
    ''' </summary>
    Private Sub AddExt(ByRef e3d As Extents3d, ByRef started As Boolean, p As Point3d)
        If started Then
            e3d.AddPoint(p)
        Else
            e3d = New Extents3d(p, p)
            started = True
        End If
    End Sub
End Module
Public Class ePoint
    Public Property UniqueName As String
    Public Property Story As String
    Public Property PointBay As String
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property DZ As Double
    Public ReadOnly Property Location As Point3d
        Get
            Return New Point3d(X, Y, 0)
        End Get
    End Property
End Class
End Namespace
