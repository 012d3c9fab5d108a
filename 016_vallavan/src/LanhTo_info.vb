' Reads values stored as extended data on an AutoCAD curve into public fields, takes the length
' from the curve's first two points, and builds a mdl_class_CauKien.LanhTo from them with
' KL_LANHTO already run.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Cot

Public Class LanhTo_info

    Public CVS As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
    Public Curve As DatabaseServices.Curve
    Public Count As Integer = 1
    Public lt_Ltuong As Double = 0
    Public lt_NgamTuong As Double = 0
    Public lt_B1 As Double = 0
    Public lt_b2 As Double = 0
    Public lt_H1 As Double = 0
    Public lt_H2 As Double = 0
    Public lt_thep As Double = 0
    Public lt_Loai_LT As Double = 0
    Public Sub New(cv As DatabaseServices.Curve)
        Curve = cv
        ' Nothing comes back when the curve has no data for this application; every field then
        ' keeps its default of 0.
        Dim Xdat As ResultBuffer = cv.GetXDataForApplication("MELRONIA_SXCAD")
        If Xdat IsNot Nothing Then
            Dim x() As TypedValue = Xdat.AsArray

            ' Entry 0 is skipped, and entries 1 to 8 are read only when at least nine exist;
            ' TryParse stores 0 for any non-numeric entry.
            If x.Length > 8 Then
                Double.TryParse(x(1).Value.ToString, Me.lt_Ltuong)
                Double.TryParse(x(2).Value.ToString, Me.lt_NgamTuong)
                Double.TryParse(x(3).Value.ToString, Me.lt_B1)
                Double.TryParse(x(4).Value.ToString, Me.lt_b2)
                Double.TryParse(x(5).Value.ToString, Me.lt_H1)
                Double.TryParse(x(6).Value.ToString, Me.lt_H2)
                Double.TryParse(x(7).Value.ToString, Me.lt_thep)
                Double.TryParse(x(8).Value.ToString, Me.lt_Loai_LT)
            End If
            'add do xien
            Dim pts = Mat_Bang_Cot.Coords.Coordinates(cv)
            ' Runs only when extended data exists; points (0,0) and (3,4) give a length of 5,
            ' replacing the stored value.
            If pts.Count > 1 Then
                Me.lt_Ltuong = pts(0).DistanceTo(pts(1))
            End If
        End If

    End Sub
    Public Function ToLanhto() As mdl_class_CauKien.LanhTo
        ' Count stays 1 unless a caller sets the public field first.
        Dim _lto As New mdl_class_CauKien.LanhTo("LT", Count, lt_Ltuong, lt_NgamTuong, lt_B1, lt_b2, lt_H1, lt_H2, lt_thep, lt_Loai_LT)
        _lto.KL_LANHTO()
        Return _lto
    End Function
End Class
