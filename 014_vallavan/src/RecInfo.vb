' Reads the stored parameters of a curve from its XData into public fields and converts them into
' a Mong_Don object. Values 1 to 9 are read in order, entry 0 being the application name entry.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib


Public Class RecInfo
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    Public Count As Integer = 1
    Public Btl As Double = 0
    Public Xmong As Double = 0
    Public Ymong As Double = 0
    Public Hdm1 As Double = 0
    Public Hcm As Double = 0
    Public Hcom As Double = 0
    Public Xcot1 As Double = 0
    Public Ycot1 As Double = 0
    Public thep As Double = 0


    Public Sub New(ByVal cv As Curve)
        Curve = cv
        Dim Data As ResultBuffer = cv.GetXDataForApplication(APP_XDATA_MONG_DON_MB)
        If Not Data Is Nothing Then
            Dim Values As TypedValue() = Data.AsArray()
            ' All nine fields are read only when the buffer has at least ten entries. A value that
            ' fails to parse becomes 0.
            If Values.Length > 9 Then
                Double.TryParse(Values(1).Value.ToString(), Btl)
                Double.TryParse(Values(2).Value.ToString(), Xmong)
                Double.TryParse(Values(3).Value.ToString(), Ymong)
                Double.TryParse(Values(4).Value.ToString(), Hdm1)
                Double.TryParse(Values(5).Value.ToString(), Hcm)
                Double.TryParse(Values(6).Value.ToString(), Hcom)
                Double.TryParse(Values(7).Value.ToString(), Xcot1)
                Double.TryParse(Values(8).Value.ToString(), Ycot1)
                Double.TryParse(Values(9).Value.ToString(), thep)
            End If
            Dim cds As Point3dCollection = Coords.Coordinates(cv)
            ' For a curve with more than nine coordinates, Xmong and Ymong are taken from the
            ' geometry and override the stored values. This happens only when XData exists.
            If cds.Count > 9 Then
                Xmong = cds(1).DistanceTo(cds(2))
                Ymong = cds(0).DistanceTo(cds(1))
            End If
        End If
    End Sub

    Public Function ToMong_Don() As mdl_class_CauKien.Mong_Don
        Dim mongdon As New mdl_class_CauKien.Mong_Don("MĐ", Count, Btl, Xmong, Ymong, Hdm1, Hcm, Hcom, Xcot1, Ycot1, thep)
        ' KL_MD is called on the new object before it is returned.
        mongdon.KL_MD()
        Return mongdon
    End Function

End Class
