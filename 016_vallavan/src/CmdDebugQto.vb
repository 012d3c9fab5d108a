' Registers the TESTQTO command, which prompts for one 3D solid, reads its quantity XData through
' ReadQtoXdata and passes it to QtoCalculator.Calculate. It then prints the type key, the raw
' string and the resulting concrete and formwork values to the command line. When the solid has no
' quantity data, it lists the application names of any XData that is present instead.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class CmdDebugQto

    ''' <summary>
    ''' Lệnh kiểm tra nhanh QTO XData trên Solid3d
    ''' Gõ TESTQTO → chọn Solid → hiện TypeKey, RawData, kết quả tính toán
    ''' </summary>
    <CommandMethod("TESTQTO")>
    Public Sub TestQto()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim opt As New PromptEntityOptions(vbLf & "Chon 3D Solid: ")
        opt.SetRejectMessage(vbLf & "Phai chon 3D Solid.")
        ' Passing True accepts Solid3d itself and no derived classes, so the CType after GetObject
        ' always receives a Solid3d.
        opt.AddAllowedClass(GetType(Solid3d), True)

        Dim rEntity = ed.GetEntity(opt)
        ' Escape or a failed pick ends the command before any transaction is opened.
        If rEntity.Status <> PromptStatus.OK Then Return

        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim solid = CType(tr.GetObject(rEntity.ObjectId, OpenMode.ForRead), Solid3d)
            ' Nothing here means the solid has no XData under QTO_APP or fewer than three entries
            ' for it.
            Dim qto = QtoXdataConsts.ReadQtoXdata(solid)

            If qto IsNot Nothing Then
                ' ── Đọc XData thành công ──
                ed.WriteMessage($"[TESTQTO] Type: {qto.TypeKey}, RawData: {qto.RawData}" & vbLf)

                ' ── Tính toán từ dữ liệu ──
                Dim result = QtoCalculator.Calculate(qto)
                If result IsNot Nothing Then
                    ed.WriteMessage($"[TESTQTO] Calc -> BT: {result.BeTong}, VK: {result.VanKhuon}" & vbLf)
                Else
                    ed.WriteMessage("[TESTQTO] Calculate tra ve Nothing!" & vbLf)
                End If
            Else
                ed.WriteMessage("[TESTQTO] KHONG co QTO_APP data tren Solid nay!" & vbLf)
                ' ── Debug: in toàn bộ XData nếu có ──
                If solid.XData IsNot Nothing Then
                    ed.WriteMessage("[TESTQTO] Nhung co XData cua App:" & vbLf)
                    For Each val As TypedValue In solid.XData
                        ' Group code 1001 opens each application's section of the XData, so only
                        ' the registered application names are printed, not their values.
                        If val.TypeCode = 1001 Then
                            ed.WriteMessage($"   -> App: {val.Value}" & vbLf)
                        End If
                    Next
                Else
                    ed.WriteMessage("[TESTQTO] Hoan toan khong co XData!" & vbLf)
                End If
            End If
            ' Committing ends the read-only transaction; nothing on the solid was changed.
            tr.Commit()
        End Using
    End Sub
End Class
