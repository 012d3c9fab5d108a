' Holds the slab, Y-beam, X-beam and column quantities stored in a curve's extended data, read
' once in the constructor. Equality compares all sixteen numbers in a fixed order. Two outlines
' can therefore be matched by their quantities alone.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class info_KLMBKC
    Public CVS As DBObjectCollection = New DBObjectCollection()
    Public Curve As Autodesk.AutoCAD.DatabaseServices.Curve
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

    Sub New(cv As Autodesk.AutoCAD.DatabaseServices.Curve)
        Me.Curve = cv


        ' Returns Nothing when the curve has no XData for this application, and all quantities
        ' then stay 0.
        Dim rb = cv.GetXDataForApplication(mdl_mbkc.APP_XDATA_KLMBKC)

        If rb IsNot Nothing Then
            Dim values = rb.AsArray()
            ' Entry 0 of an application's XData is its registered name, so values start at index
            ' 1; later groups are read only when the buffer is long enough, and shorter records
            ' leave X-beam and column fields at 0.
            If values.Length > 8 Then

                ' A value TryParse cannot read sets the field to 0 instead of throwing.
                Double.TryParse(values(1).Value.ToString(), Soluong_san)
                Double.TryParse(values(2).Value.ToString(), Lx_san)
                Double.TryParse(values(3).Value.ToString(), Ly_san)
                Double.TryParse(values(4).Value.ToString(), H_san)
                Double.TryParse(values(5).Value.ToString(), sl_dam_y)
                Double.TryParse(values(6).Value.ToString(), L_dam_y)
                Double.TryParse(values(7).Value.ToString(), B_dam_y)
                Double.TryParse(values(8).Value.ToString(), H_dam_y)

                If values.Length > 12 Then
                Double.TryParse(values(9).Value.ToString(), sl_dam_x)
                Double.TryParse(values(10).Value.ToString(), L_dam_x)
                Double.TryParse(values(11).Value.ToString(), B_dam_x)
                Double.TryParse(values(12).Value.ToString(), H_dam_x)
                End If

                If values.Length > 14 Then
                Double.TryParse(values(13).Value.ToString(), Soluong_cot)
                Double.TryParse(values(14).Value.ToString(), H_cot)
                End If
                If values.Length > 16 Then
                Double.TryParse(values(15).Value.ToString(), X_cot)
                Double.TryParse(values(16).Value.ToString(), Y_cot)
                End If


            End If
        End If

    End Sub
    ' Outlines with the same slab, beam and column quantities count as one kind in the summary.
    Public Shared Operator =(a As info_KLMBKC, b As info_KLMBKC) As Boolean
        ' Only the sixteen numbers are compared, exactly and in order; Curve, CVS and Count are
        ' ignored, so 1.0 and 1.0000001 count as different.
        Return a.Values().SequenceEqual(b.Values())
    End Operator

    Public Shared Operator <>(a As info_KLMBKC, b As info_KLMBKC) As Boolean
        Return Not a = b
    End Operator

    ''' <summary>
    ''' The order here must match between both operands, because SequenceEqual pairs the arrays
    ''' position by position.
    ''' </summary>
    Private Function Values() As Double()
        Return {Soluong_san, Lx_san, Ly_san, H_san, sl_dam_y, L_dam_y, B_dam_y, H_dam_y, sl_dam_x, L_dam_x, B_dam_x, H_dam_x, Soluong_cot, H_cot, X_cot, Y_cot}
    End Function
End Class
