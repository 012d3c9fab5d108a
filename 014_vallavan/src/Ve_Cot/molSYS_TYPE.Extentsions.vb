' Extension methods that derive a column's bar counts from its shape and COLUMN_BAR_INFO, plus a
' conversion of a section position to a 3D point at zero elevation.
Imports System.Runtime.CompilerServices

Namespace Ve_Cot
Public Module molSYS_TYPE_Extentsions
    <Extension>
    Public Function F_Rectangle(ByVal Col_ID As Integer) As Boolean
        Dim NC = molSYS_VAR.Data_Column_List(Col_ID)
        Return NC.F_Rectangle
    End Function

    <Extension>
    Public Function G_Tong_So_Luong_Thep(ByVal bar As COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        ' Rectangular columns count perimeter bars with each corner once, 2·nCx + 2·nCy − 4;
        ' circular columns use nCx.
        Return If(F_Rectangle(Col_ID), 2 * bar.E_nCx + 2 * bar.F_nCy - 4, bar.E_nCx)
    End Function

    <Extension>
    Public Function NS1(ByVal bar As COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        ' Rounds half the total up, so 7 bars gives 4 here and NS2 takes the remaining 3.
        Return Int(G_Tong_So_Luong_Thep(bar, Col_ID) * 0.5 + 0.5)
    End Function
    <Extension>
    Public Function NS2(ByVal bar As COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        Return G_Tong_So_Luong_Thep(bar, Col_ID) - NS1(bar, Col_ID)
    End Function


    Public Function ToPoint3d(ByVal str As POSITION_INFO) As Autodesk.AutoCAD.Geometry.Point3d
        Return New Autodesk.AutoCAD.Geometry.Point3d(str.A_X, str.B_Y, 0)
    End Function


End Module
End Namespace
