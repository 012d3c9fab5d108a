' Wraps a drawing curve that carries foundation data as extended data under APP_XDATA_MONG_COC. It
' copies the name and the numeric dimensions into public fields. ToMong_Coc then passes them to a
' Mong_Coc, whose KL_MC computes its quantities.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class cls_mong_coc_infor
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    ''' <summary>
    ''' Starts at 1, and this value is the count that ToMong_Coc passes on.
    ''' </summary>
    Public Count As Integer = 1
    Public ten As String = ""
    Public Lx As Double = 0
    Public Ly As Double = 0
    Public Hm As Double = 0
    Public Vx As Double = 0
    Public Vy As Double = 0
    Public Xcot As Double = 0
    Public Ycot As Double = 0
    Public Hcot As Double = 0
    Public Tong_Thep As Double = 0
    Public So_canh As Double = 0
    Public Sub New(cv As Curve)
        Curve = cv
        Dim xData = cv.GetXDataForApplication(APP_XDATA_MONG_COC)
        If xData IsNot Nothing Then
            Dim values() As TypedValue = xData.AsArray()
            ' Values are copied to an array first, so the result buffer can be released right
            ' away.
            xData.Dispose()
            ' Entry 0 of an application's extended data is the application name, so reading starts
            ' at 1. Text that fails to parse leaves the field at 0.
            If values.Length > 12 Then
                ten = values(1).Value.ToString
                Double.TryParse(values(2).Value.ToString, Lx)
                Double.TryParse(values(3).Value.ToString, Ly)
                Double.TryParse(values(4).Value.ToString, Hm)
                Double.TryParse(values(5).Value.ToString, Vx)
                Double.TryParse(values(6).Value.ToString, Vy)
                Double.TryParse(values(7).Value.ToString, Xcot)
                Double.TryParse(values(8).Value.ToString, Ycot)
                Double.TryParse(values(9).Value.ToString, Hcot)
                Double.TryParse(values(10).Value.ToString, Tong_Thep)
                Double.TryParse(values(11).Value.ToString, So_canh)
            End If
            Dim pts = Mat_Bang_Cot.Coords.Coordinates(cv)
            ' When the curve yields more than 11 points, Lx is replaced by the distance between
            ' the first two points. This overrides the value from the extended data.
            If pts.Count > 11 Then Lx = pts(0).DistanceTo(pts(1))
        End If
    End Sub
    Function ToMong_Coc() As Mong_Coc

        Dim mc As New Mong_Coc(ten, Count, 0, 0, Lx, Ly, Hm, Hcot, Xcot, Ycot, Tong_Thep, So_canh, Vx, Vy)
        mc.KL_MC()
        Return mc
    End Function
End Class
