' Derives column bar counts using each column's rectangle flag, and turns a position into an
' AutoCAD Point3d.
Imports Autodesk.AutoCAD.Geometry
Namespace Ve_Cot
Module molSYS_TYPE_Extentsions
    Public Function F_Rectangle(Col_ID As Integer) As Boolean
        Dim Col = Data_Column_List(Col_ID)
        Return Col.F_Rectangle

    End Function


    Public Function G_Tong_So_Luong_Thep(bar As molSYS_TYPE.COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        ' Rectangular columns count perimeter bars with the four corners shared, so nCx=4, nCy=3
        ' gives 10. Otherwise E_nCx is the total.
        Return If(F_Rectangle(Col_ID), 2 * bar.E_nCx + 2 * bar.F_nCy - 4, bar.E_nCx)
    End Function
    Public Function NS1(bar As molSYS_TYPE.COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        ' Half the total, rounded up, so 7 gives 4 here and NS2 takes the remaining 3.
        Return Int(G_Tong_So_Luong_Thep(bar, Col_ID) * 0.5 + 0.5)
    End Function
    Public Function NS2(bar As molSYS_TYPE.COLUMN_BAR_INFO, Col_ID As Integer) As Integer
        Return G_Tong_So_Luong_Thep(bar, Col_ID) - NS1(bar, Col_ID)
    End Function
    Public Function ToPoint3d(str As molSYS_TYPE.POSITION_INFO) As Point3d
        Dim Pt3d As Point3d = New Point3d(CDbl(str.A_X), CDbl(str.B_Y), 0.0)
        Return Pt3d
    End Function
End Module
End Namespace
