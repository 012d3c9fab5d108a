' Reads stair dimensions stored as extended data under the "THANG_BO" application name on a curve
' and turns them into a Thang_Bo. The constructor zeroes every dimension, parses the stored values
' by position, then replaces L2 and H1 with distances between the curve's vertices when there are
' enough of them. ToThang_bo passes the fields to Thang_Bo and calls KL_THANG on it before
' returning it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime


Public Class ThangInfo
    Public CVS As New DBObjectCollection
    Public Curve As Autodesk.AutoCAD.DatabaseServices.Curve
    Public Count As Integer = 1
    Public L2, L22, L3, B1, B2, B3, H1, H2, H3, Hb, thep As Double
    Public Sub New(cv As Curve)
        L2 = 0 : L22 = 0 : L3 = 0 : B1 = 0 : B2 = 0 : B3 = 0 : H1 = 0 : H2 = 0 : H3 = 0 : Hb = 0 : thep = 0
        Curve = cv
        Dim resbuff = cv.GetXDataForApplication("THANG_BO")
        If resbuff IsNot Nothing Then
            Dim values = resbuff.AsArray()
            resbuff.Dispose()
            ' Index 0 holds the registered application name, so the eleven values sit at indices 1
            ' to 11. A shorter record, or a value TryParse rejects, leaves the field at 0.
            If values.Length > 11 Then

                Double.TryParse(values(1).Value.ToString, L2)
                Double.TryParse(values(2).Value.ToString, L22)
                Double.TryParse(values(3).Value.ToString, L3)
                Double.TryParse(values(4).Value.ToString, B1)
                Double.TryParse(values(5).Value.ToString, B2)
                Double.TryParse(values(6).Value.ToString, B3)
                Double.TryParse(values(7).Value.ToString, H1)
                Double.TryParse(values(8).Value.ToString, H2)
                Double.TryParse(values(9).Value.ToString, H3)

                Double.TryParse(values(10).Value.ToString, Hb)
                Double.TryParse(values(11).Value.ToString, thep)
            End If
            ' This step only runs for curves that carry THANG_BO data, and the distances replace
            ' the stored values only for curves with twelve or more vertices.
            Dim points = Mat_Bang_Cot.Coords.Coordinates(cv)
            If points.Count > 11 Then
                L2 = points(1).DistanceTo(points(2))

                H1 = points(0).DistanceTo(points(1))

            End If
        End If
    End Sub
    Public Function ToThang_bo() As Thang_Bo

        ' Count stays 1 unless a caller changes it before conversion.
        Dim thang As New Thang_Bo("TH", Count, L2, L22, L3, B1, B2, B3, H1, H2, H3, Hb, thep)
        thang.KL_THANG()

        Return thang
    End Function

End Class
