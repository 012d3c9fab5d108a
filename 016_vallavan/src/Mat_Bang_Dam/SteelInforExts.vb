' Converts steel information into the Tao_Thep type and defines two plain geometry holders for
' steel layout. SteelRectangle builds a perpendicular line from a curve, and SteelRegion groups
' the points, curves and values describing one region.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Tao_Thep

Namespace Mat_Bang_Dam
Module SteelInforExts
    <System.Runtime.CompilerServices.Extension>
    Public Function ToTTSteelInfor(st0 As SteelInfor) As vallavan.Tao_Thep.SteelInfor
        Dim st As New vallavan.Tao_Thep.SteelInfor
        ' Properties are copied by matching them across the two SteelInfor types, with the flag
        ' passed as False.
        CloneObjects.CopyPropertiesTo(Of SteelInfor, vallavan.Tao_Thep.SteelInfor)(st0, st, False)
        Return st
    End Function

End Module

Public Class SteelRectangle
    ''' <summary>
    ''' The clone is rotated 90° about its midpoint, then replaced by a Line built with Polar toward
    ''' its ends using _left and _right. A negative _right, such as the default -1, reuses _left for
    ''' symmetry. Left and Right hold half the original length, not these arguments.
    ''' </summary>
    Public Sub New(ln As Curve, _left As Double, Optional _right As Double = -1)
        Left = 0.5 * Curves.Length(ln)
        Right = 0.5 * Curves.Length(ln)
        Curve = TryCast(ln.Clone, Curve)
        Curve.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, Curves.MidPoint(ln)))
        Curve = New Line(Curves.MidPoint(Curve).Polar(Curve.StartPoint, _left), Curves.MidPoint(Curve).Polar(Curve.EndPoint, If(_right < 0, _left, _right)))
    End Sub
    Public Curve As Curve
    Public Left As Double
    Public Right As Double
End Class

Public Class SteelRegion
    ''' <summary>
    ''' Defaults to identity, so a region with no transform assigned maps points unchanged.
    ''' </summary>
    Public Property Matrix3d As Matrix3d = Matrix3d.Identity
    Property MidPoint As Point3d
    Property P1 As Point3d
    Property P2 As Point3d
    Public Center As Autodesk.AutoCAD.DatabaseServices.Line

    Public Boundary As Curve
    Public SteelInfor As SteelInfor

    Public PlineSan As Autodesk.AutoCAD.DatabaseServices.Curve
    Property A As Double
    Public Property Level As Double
    Public Property Thickness As Double
    Public Property ObjectId As ObjectId
End Class

End Namespace
