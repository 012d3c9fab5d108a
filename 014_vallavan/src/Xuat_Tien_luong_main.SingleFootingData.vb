' Builds a quantity-estimate table for a single footing from data stored on AutoCAD entities.
' Create_Data_DON asks the user to pick entities, looks for a Line carrying xdata under the
' mdl_mongdon.XData_mongdon application name, and splits its text into nine numbers. AllNumeric
' checks those fields before they are parsed, so entities with short or non-numeric data are
' skipped. The numbers are divided by 1000 and turned into a one-column DataTable, where each row
' is either a heading or a formula string followed by its rounded result.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    Private Function Create_Data_DON(ByVal originData As String) As DataTable
        ' Errors do not propagate out of this function. Execution moves on to the next statement,
        ' so a failed step can end with the function returning Nothing instead of a table.
        On Error Resume Next
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim selPrompt As PromptSelectionResult = ed.GetSelection()
        Dim ss As SelectionSet = selPrompt.Value
        ' An empty selection returns Nothing, and the caller gets no table.
        If ss.Count = 0 Then ' dinh nghia neu khong chon gi ca
            Exit Function
        End If
        ' Lay Context Data
        Dim db As Database
        db = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each objID As SelectedObject In ss
                Dim obj As Entity = tr.GetObject(objID.ObjectId, OpenMode.ForRead)
                ' Matching on the runtime type name means only exact Line entities are examined.
                ' Every other selected entity type falls through the Select Case.
                Select Case obj.GetType().Name
                    Case "Line"
                        Dim acLin As Line = obj
                        Dim acDBObj4 As DBObject
                        acDBObj4 = tr.GetObject(acLin.ObjectId, OpenMode.ForRead)
                        Dim rb As ResultBuffer
                        rb = acDBObj4.GetXDataForApplication(mdl_mongdon.XData_mongdon)
                        If rb Is Nothing = False Then
                            Dim xdataString = ""
                            Dim rbItem As TypedValue
                            For Each rbItem In rb
                                ' Type code 1000 is an xdata string. If the buffer holds several
                                ' strings, the last one is kept.
                                If rbItem.TypeCode = 1000 Then
                                    xdataString = rbItem.Value
                                End If
                            Next
                            rb.Dispose()
                            ' The string is split on "^", and the fields are read by position,
                            ' indexes 0 to 8.
                            Dim data_giatri() As String = xdataString.Split("^")
                            ' Lines whose data has fewer than nine fields, or any non-numeric
                            ' field among the first nine, are skipped in favour of the next
                            ' selected entity.
                            If Not AllNumeric(data_giatri, 9) Then Continue For
                            Dim S_LotMong As Decimal = CDbl(data_giatri(0))
                            Dim L_LotMong As Decimal = CDbl(data_giatri(1))
                            Dim B_LotMong As Decimal = CDbl(data_giatri(2))
                            Dim H_CanhMong As Decimal = CDbl(data_giatri(3))
                            Dim Htb_CanhMong As Decimal = CDbl(data_giatri(4))
                            Dim hc_Cotthep_Moong As Decimal = CDbl(data_giatri(5))
                            Dim B_CoCot_BT_MONG As Decimal = CDbl(data_giatri(6))
                            Dim hc_CoCot_BT_MONG As Decimal = CDbl(data_giatri(7))
                            Dim BT_MongDon_DALON As Decimal = CDbl(data_giatri(8))
                            Dim Data_TienLuong As New DataTable
                            Data_TienLuong.Columns.Add("column1")
                            Data_TienLuong.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG ĐƠN")
                            Data_TienLuong.Rows.Add(" ")
                            Data_TienLuong.Rows.Add(" ")
                            Data_TienLuong.Rows.Add("1. Bê tông lót móng đá 4x6 lót móng đá 4x6 mác 100# (m3)")
                            ' The pad extends by S on every side. For example, with L=1200, B=1000
                            ' and S=100, the row reads 1.4*1.2*0.1 = 0.168.
                            Data_TienLuong.Rows.Add((L_LotMong + 2 * S_LotMong) / 1000 & "*" & (B_LotMong + 2 * S_LotMong) / 1000 & "*" & S_LotMong / 1000 & " = " & Math.Round((L_LotMong + 2 * S_LotMong) / 1000 * (B_LotMong + 2 * S_LotMong) / 1000 * S_LotMong / 1000, 3))
                            ' Ván khuôn móng đơn
                            Data_TienLuong.Rows.Add("2. Ván khuôn móng đơn (m2)")
                            Data_TienLuong.Rows.Add("- Ván khuôn đế móng")
                            ' This is the base perimeter times its height. With L=1.2, B=1.0 and
                            ' H=0.3, the result is 2*(1.2+1.0)*0.3 = 1.32.
                            Data_TienLuong.Rows.Add(2 & "*(" & L_LotMong / 1000 & "+" & B_LotMong / 1000 & ")*" & H_CanhMong / 1000 & " = " & Math.Round((2 * (L_LotMong / 1000 + B_LotMong / 1000)) * H_CanhMong / 1000, 3))
                            Data_TienLuong.Rows.Add("- Ván khuôn cổ cột")
                            Data_TienLuong.Rows.Add(2 & "*(" & B_CoCot_BT_MONG / 1000 & "+" & hc_CoCot_BT_MONG / 1000 & ")*" & hc_Cotthep_Moong / 1000 & " = " & Math.Round(((2 * (B_CoCot_BT_MONG / 1000 + hc_CoCot_BT_MONG / 1000)) * hc_Cotthep_Moong / 1000), 3))
                            'Sản xuất lắp đát đế móng (kG)
                            Data_TienLuong.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng đơn (kg)")
                            ' The stored field is used directly as the weight and appears on both
                            ' sides of the "=".
                            Data_TienLuong.Rows.Add(Math.Round(BT_MongDon_DALON, 3) & " = " & Math.Round(BT_MongDon_DALON, 3))
                            'Bê tông móng đơn đá 1x2 mác xxx#(m3)
                            Data_TienLuong.Rows.Add("4. Bê tông móng đơn đá 1x2 mác xxx# (m3)")
                            Data_TienLuong.Rows.Add("- Bê tông đế móng")
                            Data_TienLuong.Rows.Add(L_LotMong / 1000 & "*" & B_LotMong / 1000 & "*" & H_CanhMong / 1000 & " = " & Math.Round((((L_LotMong / 1000 * B_LotMong / 1000) * H_CanhMong) / 1000), 3))
                            Data_TienLuong.Rows.Add("- Bê tông cánh móng")
                            ' The formula has the form h/6*(A1 + (a1+a2)*(b1+b2) + A2). The neck
                            ' dimensions are each enlarged by 0.1 here. Because & binds looser
                            ' than + in VB, the text shows the already-summed neck sizes.
                            Data_TienLuong.Rows.Add("(" & Htb_CanhMong / 1000 & "/" & 6 & ")*(" & L_LotMong / 1000 & "*" & B_LotMong / 1000 & "+(" & L_LotMong / 1000 & "+" & B_CoCot_BT_MONG / 1000 + 0.1 & ")*(" & B_LotMong / 1000 & "+" & hc_CoCot_BT_MONG / 1000 + 0.1 & ")+" & B_CoCot_BT_MONG / 1000 + 0.1 & "*" & hc_CoCot_BT_MONG / 1000 + 0.1 & ") = " & Math.Round(((Htb_CanhMong / 1000) / 6) * (((L_LotMong / 1000 * B_LotMong / 1000) + (L_LotMong / 1000 + (B_CoCot_BT_MONG / 1000 + 0.1)) * (B_LotMong / 1000 + (hc_CoCot_BT_MONG / 1000 + 0.1)) + (B_CoCot_BT_MONG / 1000 + 0.1) * (hc_CoCot_BT_MONG / 1000 + 0.1))), 3))
                            Data_TienLuong.Rows.Add("- Bê tông cổ cột")
                            Data_TienLuong.Rows.Add((B_CoCot_BT_MONG / 1000) & "*" & hc_CoCot_BT_MONG / 1000 & "*" & hc_Cotthep_Moong / 1000 & " = " & Math.Round((((B_CoCot_BT_MONG / 1000 * hc_CoCot_BT_MONG / 1000) * hc_Cotthep_Moong / 1000)), 3))
                            ' The function returns after the first Line with valid data, so any
                            ' later selected entities are never read.
                            Return Data_TienLuong
                        End If
                End Select
            Next
        End Using
    End Function

    Private Shared Function AllNumeric(values() As String, count As Integer) As Boolean
        ' A Nothing array or one shorter than count fails the check. Entries beyond count are not
        ' examined.
        If values Is Nothing OrElse values.Length < count Then Return False
        Dim value As Double
        For i As Integer = 0 To count - 1
            ' The parse uses the current culture's number format, and the parsed value itself is
            ' discarded.
            If Not Double.TryParse(values(i), value) Then Return False
        Next
        Return True
    End Function
End Class
