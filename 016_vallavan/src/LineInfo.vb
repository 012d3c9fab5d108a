' Wraps one drawing curve together with numbers read back from its extended data under
' APP_XDATA_MONG_DON. Entries 1 to 9 fill Btl, Xmong, Ymong, Hdm1, Hcm, Hcom, Xcot1, Ycot1 and
' thep. Xmong is then replaced by the distance between the curve's first two points.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class LineInfo
     
    Public CVS As DBObjectCollection
    Public Curve As Curve
    Public Count As Integer
    Public Btl As Double
    Public Xmong As Double
    Public Ymong As Double
    Public Hdm1 As Double
    Public Hcm As Double
    Public Hcom As Double
    Public Xcot1 As Double
    Public Ycot1 As Double
    Public thep As Double
    Public Sub New(cv As Curve)
        CVS = New DBObjectCollection
        Count = 1
        Btl = 0
        Xmong = 0
        Ymong = 0

        Hdm1 = 0
        Hcm = 0
        Hcom = 0
        Xcot1 = 0
        Ycot1 = 0


        thep = 0
        Curve = cv
        Dim rb = cv.GetXDataForApplication(APP_XDATA_MONG_DON)
        If Not rb Is Nothing Then
            Dim t = rb.AsArray()
            ' Entry 0 is the registered application name, so at least ten entries are needed. A
            ' value that fails to parse leaves its field at 0, because TryParse writes 0 on
            ' failure.
            If (t.Length) > 9 Then
                Double.TryParse(t(1).Value.ToString, Btl)
                Double.TryParse(t(2).Value.ToString, Xmong)
                Double.TryParse(t(3).Value.ToString, Ymong)
                Double.TryParse(t(4).Value.ToString, Hdm1)
                Double.TryParse(t(5).Value.ToString, Hcm)
                Double.TryParse(t(6).Value.ToString, Hcom)
                Double.TryParse(t(7).Value.ToString, Xcot1)
                Double.TryParse(t(8).Value.ToString, Ycot1)
                Double.TryParse(t(9).Value.ToString, thep)
            End If
            ' This runs whenever xdata exists, even when the buffer is too short to parse. The
            ' stored Xmong is therefore discarded whenever the curve yields at least two points.
            Dim pt = Global.vallavan.Mat_Bang_Cot.Coords.Coordinates(cv)
            If pt.Count > 1 Then
                Xmong = pt(0).DistanceTo(pt(1))
            End If
        End If
    End Sub

   
End Class
