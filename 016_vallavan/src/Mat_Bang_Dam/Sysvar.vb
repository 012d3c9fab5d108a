' Small AutoCAD helpers for the beam-plan code: offsetting a curve to both sides, building
' rectangular polylines from two corners or from extents, and reading or writing system variables
' by name.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
    Module Sysvar
        Public Function GetTwoOffset(cv As Curve, offset As Double) As List(Of Curve)
            ' The result lists the curves for +offset first, then those for -offset.
            Dim b As DBObjectCollection = cv.GetOffsetCurves(offset)
            Dim c As DBObjectCollection = cv.GetOffsetCurves(-offset)
            For Each e As DBObject In c
                b.Add(e)
            Next
            Return DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(b), Nothing)
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Function ToPolyline(ext As Extents3d) As Polyline
            Return FromExtents(ext.MinPoint, ext.MaxPoint)
        End Function

        ''' <summary>
        ''' Fewer than two points returns Nothing; Z values are dropped and every segment is
        ''' straight with zero width.
        ''' </summary>
        Public Function FromVertexs(ParamArray pts As Point3d()) As Polyline
            Dim a As Polyline = Nothing
            If pts.Length > 1 Then
                a = New Polyline()
                Dim c As Integer = 0
                For Each f As Point3d In pts
                    a.AddVertexAt(c, New Point2d(f.X, f.Y), 0, 0, 0)
                    c += 1
                Next
            End If
            Return a
        End Function

        Public Function FromExtents(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
            ' The rectangle is closed by repeating MinPoint as a fifth vertex, not by the Closed
            ' flag; Z is ignored.
            Return FromVertexs(New Point3d() {MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0), MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0), MinPoint})
        End Function

        Public Function GetDouble(sysvar As String) As Double
            ' The variable's value, whether integer or real, is converted to Double.
            Return Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(sysvar))
        End Function

        Public Function VIEWSIZE() As Double
            Return Convert.ToDouble(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("VIEWSIZE"))
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Sub [Set](sysvar As String, value As Object)
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable(sysvar, value)
        End Sub
    End Module
End Namespace
