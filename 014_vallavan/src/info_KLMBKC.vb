' Reads up to sixteen numeric parameters from a curve's XData into public fields, which otherwise
' stay at their defaults: 0, or 1 for Count. Entry 0 holds the application name, so the values
' start at index 1.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib


Public Class info_KLMBKC
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    Public Count As Integer = 1

    Public Soluong_san As Double = 0
    Public Lx_san As Double = 0
    Public Ly_san As Double = 0
    Public H_san As Double = 0

    Public sl_dam_y As Double = 0
    Public L_dam_y As Double = 0
    Public B_dam_y As Double = 0
    Public H_dam_y As Double = 0

    Public sl_dam_x As Double = 0
    Public L_dam_x As Double = 0
    Public B_dam_x As Double = 0
    Public H_dam_x As Double = 0

    Public Soluong_cot As Double = 0
    Public H_cot As Double = 0

    Public X_cot As Double = 0
    Public Y_cot As Double = 0

    Public Sub New(ByVal cv As Curve)
        Curve = cv
        Dim Data As ResultBuffer = cv.GetXDataForApplication(mdl_mbkc.APP_XDATA_KLMBKC)

        If Not Data Is Nothing Then
            Dim Values As TypedValue() = Data.AsArray()
            ' Fields 1 to 8 need at least nine entries. Each later group is read only when the
            ' buffer reaches its last index, so a buffer of 15 entries fills values up to H_cot
            ' and leaves X_cot and Y_cot at 0.
            If Values.Length > 8 Then

                ' A value that fails to parse sets its field to 0 rather than keeping an earlier
                ' value.
                Double.TryParse(Values(1).Value.ToString(), Soluong_san)
                Double.TryParse(Values(2).Value.ToString(), Lx_san)
                Double.TryParse(Values(3).Value.ToString(), Ly_san)
                Double.TryParse(Values(4).Value.ToString(), H_san)

                Double.TryParse(Values(5).Value.ToString(), sl_dam_y)
                Double.TryParse(Values(6).Value.ToString(), L_dam_y)
                Double.TryParse(Values(7).Value.ToString(), B_dam_y)
                Double.TryParse(Values(8).Value.ToString(), H_dam_y)

                If Values.Length > 12 Then
                Double.TryParse(Values(9).Value.ToString(), sl_dam_x)
                Double.TryParse(Values(10).Value.ToString(), L_dam_x)
                Double.TryParse(Values(11).Value.ToString(), B_dam_x)
                Double.TryParse(Values(12).Value.ToString(), H_dam_x)
                End If

                If Values.Length > 14 Then
                Double.TryParse(Values(13).Value.ToString(), Soluong_cot)
                Double.TryParse(Values(14).Value.ToString(), H_cot)
                End If

                If Values.Length > 16 Then
                Double.TryParse(Values(15).Value.ToString(), X_cot)
                Double.TryParse(Values(16).Value.ToString(), Y_cot)
                End If

            End If
        End If
    End Sub
End Class
