' Finds where to place stacked floor plans and computes a floor's plan extents. GetLocationForDraw
' sizes a preview rectangle from the first floor's extents and stacks one copy per floor.
' GetExtends also sets the module-level spacing dy, which the stacking then uses. ePoint holds a
' point record whose Location drops Z.
Imports ETABSv1
Imports System.Windows.Media
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Color = System.Windows.Media.Color

Namespace Mat_Bang_Dam
    Module DrawItems

        ''' <summary>
        ''' Vertical spacing between stacked floors. GetExtends rewrites it to 10000 plus the
        ''' extents height.
        ''' </summary>
        Public dy As Double = 15000

        ''' <summary>
        ''' Returns Nothing for empty input or a cancelled jig. Otherwise it returns a list with the
        ''' one picked base point.
        ''' </summary>
        Public Function GetLocationForDraw(fls As List(Of SanEtabsWPF)) As List(Of Point3d)
            If fls Is Nothing OrElse fls.Count = 0 Then Return Nothing

            Dim ed As Editor = Curs.Editor
            ' Xác định điểm vẽ
            Dim extents As Extents3d = GetExtends(fls(0))

            Dim plg As Polyline = Curves.FromExtents(Point3d.Origin, extents.MaxPoint - extents.MinPoint.GetAsVector())

            Dim cvs As DBObjectCollection = New DBObjectCollection()

            For i As Integer = 0 To fls.Count - 1
                Dim cv As Curve = TryCast(plg.Clone(), Curve)
                ' Example: with dy = 25000, the third floor's rectangle (i = 2) sits 50000 below
                ' the first.
                cv.TransformBy(Matrix3d.Displacement(New Vector3d(0, dy * i * -1, 0)))

                cvs.Add(cv)

            Next

            Dim ptb As Point3d = Point3d.Origin
            Dim kstr As String = ""

            Dim result As PromptStatus = Jigs.JigTranslation(cvs, ptb, "", kstr, vbLf & "Specify a location: ")
            plg.Dispose()
            ' The preview curves exist only for the jig and are disposed whatever the user's
            ' response.
            For Each o As DBObject In cvs
                o.Dispose()
            Next

            If result <> PromptStatus.OK Then Return Nothing
            Return ptb.ConvertToList

        End Function

        Public Function GetExtends(wpf As SanEtabsWPF) As Extents3d

            Dim e3d As Extents3d = New Extents3d
            Dim started As Boolean = False

            ' Grid endpoints are tried first.
            If wpf.FLS.Grids IsNot Nothing AndAlso wpf.FLS.Grids.Any Then
                For Each itm In wpf.FLS.Grids
                    AddExt(e3d, started, itm.P01)
                    AddExt(e3d, started, itm.P02)

                Next

            End If

            ' If the grids give no width or no height, for instance no grids or all parallel, beam
            ' ends and column locations are added.
            If Maths.Eq(e3d.Height, 0, 0.1) OrElse Maths.Eq(e3d.Width, 0, 0.1) Then

                EDs.Princ("GetExtends: e3d=" & e3d.ToString & " - W/H=" & e3d.Width & "/" & e3d.Height, "")

                If wpf.FLS.Beams IsNot Nothing Then
                    For Each itm In wpf.FLS.Beams
                        AddExt(e3d, started, itm.P01)
                        AddExt(e3d, started, itm.P02)

                    Next

                End If

                If wpf.FLS.Columns IsNot Nothing Then
                    For Each itm In wpf.FLS.Columns
                        AddExt(e3d, started, itm.Location)
                    Next

                End If
            End If

            ' Side effect: every call changes the spacing used by GetLocationForDraw.
            dy = 10000 + e3d.Height

            Return e3d

        End Function

        ''' <summary>
        ''' The first point replaces the default extents so they don't include its corners; later
        ''' points only grow the box.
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
                Dim v3d As New Point3d(X, Y, 0)
                Return v3d
            End Get
        End Property
    End Class
End Namespace
