' Reads one curve's parameters from its BE_PHOT extended data into public fields, then turns them
' into a Be_Phot through ToBe_Phot. The curve's vertex distances can override L1 and L2. ToBe_Phot
' passes every field and Count to the Be_Phot constructor and runs KL_BEPHOT on the result before
' returning it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class BePhotInfor
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    Public Count As Integer = 1
    Public L1 As Double = 0
    Public L2 As Double = 0
    Public B As Double = 0
    Public B1 As Double = 0
    Public H1 As Double = 0
    Public H2 As Double = 0
    Public H3 As Double = 0
    Public H4 As Double = 0
    Public LoaiBe As Double = 0
    Public tong_kl_thep As Double = 0

    Sub New(cv As Curve)
        Curve = cv
        Dim XData As ResultBuffer = cv.GetXDataForApplication("BE_PHOT")
        If XData IsNot Nothing Then
            Dim Values() As TypedValue = XData.AsArray
            ' Index 0 is skipped. A value that fails to parse leaves its field at 0, because
            ' TryParse writes 0 on failure.
            If Values.Length > 9 Then
                Double.TryParse(Values(1).Value.ToString, L1)
                Double.TryParse(Values(2).Value.ToString, L2)
                Double.TryParse(Values(3).Value.ToString, B)
                Double.TryParse(Values(4).Value.ToString, H1)
                Double.TryParse(Values(5).Value.ToString, H2)
                Double.TryParse(Values(6).Value.ToString, H3)
                Double.TryParse(Values(7).Value.ToString, H4)
                Double.TryParse(Values(8).Value.ToString, LoaiBe)
                Double.TryParse(Values(9).Value.ToString, tong_kl_thep)
            End If
            Dim coords As Point3dCollection = Mat_Bang_Cot.Coords.Coordinates(cv)
            ' This runs only when BE_PHOT data exists. With more than nine vertices, the measured
            ' distances replace the stored L1 and L2.
            If coords.Count > 9 Then
                L1 = coords(1).DistanceTo(coords(2))
                L2 = coords(0).DistanceTo(coords(1))
            End If
        End If
    End Sub
    Public Function ToBe_Phot() As mdl_class_CauKien.Be_Phot
        Dim L As New mdl_class_CauKien.Be_Phot("BE", Count, L1, L2, B, H1, H2, H3, H4, LoaiBe, tong_kl_thep)
        L.KL_BEPHOT()
        Return L
    End Function
End Class
