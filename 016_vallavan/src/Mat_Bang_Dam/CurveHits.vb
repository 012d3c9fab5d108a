Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
''' <summary>Whether a point lies on a curve (frmMainPFD tags the grid lines that pass through a pile-cap crossing).</summary>
Public Module CurveHits
    ''' <summary>True when pt lies on cv, within tol.</summary>
    Public Function IntersectsWithCurve(cv As Curve, pt As Point3d, Optional tol As Double = 0.001) As Boolean
        Return TimGiaoCat.MinDist(cv, pt) <= tol
    End Function
End Module
End Namespace
