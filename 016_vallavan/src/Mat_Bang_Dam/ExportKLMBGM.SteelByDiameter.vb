' Writes a component's steel totals for three diameter bands into consecutive rows of worksheet
' column 3, returning the same values in order.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.GraphicsInterface
Namespace Mat_Bang_Dam
Partial Module ExportKLMBGM
    Private Function ExportCaukienThepGMs(Caukien As CauKienInfor, ws As Microsoft.Office.Interop.Excel.Worksheet, ByRef r0 As Integer) As List(Of Double)
        Dim res As New List(Of Double)

        ' A missing component or steel list becomes empty, so the lookups below never receive
        ' Nothing.
        If Caukien Is Nothing Then
            Caukien = New CauKienInfor
        End If
        If Caukien.Steels Is Nothing Then
            Caukien.Steels = New List(Of SteelInfor)
        End If
        ' "0.0#" shows 3.456 as 3.46; ByRef r0 leaves the caller three rows lower.
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính d<=10: " & DocBangTongHopThep.D10(Caukien.Steels).ToString("0.0#")
        res.Add(DocBangTongHopThep.D10(Caukien.Steels))
        r0 += 1
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính 10<=d<=18: " & DocBangTongHopThep.D18(Caukien.Steels).ToString("0.0#")
        res.Add(DocBangTongHopThep.D18(Caukien.Steels))
        r0 += 1
        ws.Cells(r0, 3).Value2 = "Thép móng băng đường kính d>=18: " & DocBangTongHopThep.D18p(Caukien.Steels).ToString("0.0#")
        res.Add(DocBangTongHopThep.D18p(Caukien.Steels))
        r0 += 1

        ' Order matches rows: d<=10, 10<=d<=18, d>=18.
        Return res
    End Function

End Module
End Namespace
