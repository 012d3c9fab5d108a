' Loads eleven numeric values from a curve's THANG_BO extended data into public fields, then hands
' them to a Thang_Bo object. Only the constructor fills the fields, and ToThang_bo passes them on
' in a fixed order together with Count.
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Public Class ThangInfo
#Region "khai norlazo "
    Public CVS As New DBObjectCollection
    Public Curve As Curve

    Public Count As Integer = 1
    Public L2 As Double = 0
    Public L22 As Double = 0
    Public L3 As Double = 0
    Public B1 As Double = 0
    Public B2 As Double = 0
    Public B3 As Double = 0
    Public H1 As Double = 0
    Public H2 As Double = 0
    Public H3 As Double = 0

    Public Hb As Double = 0
    Public thep As Double = 0
#End Region
    ''' <summary>
    ''' Without THANG_BO data, Count stays 1 and every other value stays 0.
    ''' </summary>
    Public Sub New(ByVal cv As Curve)
        Curve = cv
        Dim Listdata = cv.GetXDataForApplication("THANG_BO")
        If Listdata IsNot Nothing Then
            Dim dl() = Listdata.AsArray
            Listdata.Dispose()
            ' Entry 0 of AutoCAD extended data is the application name, so the values start at
            ' index 1. Fewer than 12 entries means none are read, and an unparsable value sets its
            ' field to 0.
            If dl.Length > 11 Then
                Double.TryParse(dl(1).Value.ToString, L2)
                Double.TryParse(dl(2).Value.ToString, L22)
                Double.TryParse(dl(3).Value.ToString, L3)
                Double.TryParse(dl(4).Value.ToString, B1)
                Double.TryParse(dl(5).Value.ToString, B2)
                Double.TryParse(dl(6).Value.ToString, B3)
                Double.TryParse(dl(7).Value.ToString, H1)
                Double.TryParse(dl(8).Value.ToString, H2)
                Double.TryParse(dl(9).Value.ToString, H3)

                Double.TryParse(dl(10).Value.ToString, Hb)
                Double.TryParse(dl(11).Value.ToString, thep)
            End If
            Dim pts = vallavan.Mat_Bang_Cot.Coords.Coordinates(cv)
            ' With more than 11 vertices, the geometry overrides two stored values. For example,
            ' vertices (0,0), (0,150), (300,150) give H1 = 150 and L2 = 300.
            If pts.Count > 11 Then
                L2 = pts.Item(1).DistanceTo(pts.Item(2))
                H1 = pts.Item(0).DistanceTo(pts.Item(1))
            End If
        End If


    End Sub
    Public Function ToThang_bo() As mdl_class_CauKien.Thang_Bo
        ' Arguments are positional, so their order must match the Thang_Bo constructor.
        Dim t = New mdl_class_CauKien.Thang_Bo("TH", Count, L2, L22, L3, B1, B2, B3, H1, H2, H3, Hb, thep)
        t.KL_THANG()
        Return t
    End Function
End Class
