' Writes three labelled steel totals for one component into column 3 of an Excel worksheet, one
' row each, starting at row r0. It returns the same three values in row order and advances r0 by
' reference so the caller can keep writing below.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Office.Interop.Excel
Imports vallavan.Cadnet.BeamInfor
Imports vallavan.Cadnet.MongBangAPI
Imports vallaVanGlobals
Imports sxCMDS
Imports sxMATH
Imports sxTOOL
Imports sxXDATA

Namespace Mat_Bang_Dam
Partial Module ExportKLMB

    Public Function ExportCaukienThepMBs(Caukien As CauKienInfor, ws As Microsoft.Office.Interop.Excel.Worksheet, ByRef r0 As Integer) As List(Of Double)
        Dim result As New List(Of Double)
        ' A missing component or steel list is replaced with an empty one, so D10, D18 and D18p
        ' always receive a list.
        If Caukien Is Nothing Then Caukien = New CauKienInfor
        If Caukien.Steels Is Nothing Then Caukien.Steels = New List(Of SteelInfor)
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính d<=10: " & D10(Caukien.Steels).ToString("0.0#")
        result.Add(D10(Caukien.Steels))
        r0 += 1
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính 10<=d<=18: " & D18(Caukien.Steels).ToString("0.0#")
        result.Add(D18(Caukien.Steels))
        r0 += 1
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính d>=18: " & D18p(Caukien.Steels).ToString("0.0#")
        result.Add(D18p(Caukien.Steels))
        ' r0 ends three rows past its starting value, e.g. 5 becomes 8.
        r0 += 1
        Return result
    End Function


End Module
End Namespace
