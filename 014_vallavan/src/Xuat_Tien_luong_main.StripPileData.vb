' Lets the user pick objects in the active AutoCAD drawing and turns the extended data stored on a
' picked Line into a one-column quantity-takeoff table, either for a strip footing or for a pile
' foundation. Each function takes the first Line that carries its application's XData, splits the
' last ASCII string of that data on "^" and parses the parts into numbers. From those numbers it
' builds formula text of the form "expression = result" and adds it to the table row by row,
' between title rows. Both functions share only the XData application names held on the class and
' the active document. Either one returns Nothing when the selection is empty, when no picked Line
' carries the data or when any statement fails, so callers have to check for Nothing.
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Security.Cryptography

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "Giá trị toàn cục"

#Region "Class móng băng"
    ''' <summary>
    ''' Builds the strip-footing table; each row holds one line of text: the title, a blank spacer,
    ''' a numbered section heading, an item heading or a formula string.
    ''' </summary>
    Private Function Create_Data_MBANG(ByVal originData As String) As DataTable
        ' A failing statement jumps to the handler at the end, so a missing or unparsable field
        ' makes the function return Nothing instead of a table.
        On Error GoTo Loi_du_lieu
        'Kiểm tra tập lựa chọn
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' GetSelection prompts the user interactively, so the function waits until the selection
        ' is finished.
        Dim lresult As PromptSelectionResult = ed.GetSelection
        Dim selectSet As SelectionSet = lresult.Value
        ' If the prompt is cancelled and Value holds no set, reading Count raises an error and the
        ' handler also returns Nothing.
        If selectSet.Count = 0 Then Return Nothing
        'Khai báo biến
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ent As Entity
        ' The transaction is only read from; returning inside Using disposes it before the table
        ' is handed back.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            For Each selObj As SelectedObject In selectSet
                ent = trans.GetObject(selObj.ObjectId, OpenMode.ForRead)
                ' Compares the exact runtime class name, so only entities whose type is named Line
                ' pass; every other entity, and any Line without the XData, is skipped and the
                ' loop moves on.
                If ent.GetType.Name = "Line" Then
                    Dim oL As Line = ent
                    Dim obj As DBObject
                    obj = trans.GetObject(oL.ObjectId, OpenMode.ForRead)
                    Dim rb As ResultBuffer
                    ' Returns only the group registered under XData_TL_MONGBANG, or Nothing when
                    ' this line has none.
                    rb = obj.GetXDataForApplication(XData_TL_MONGBANG)
                    'Kiểm tra xem có tồn tại Xdata của móng băng không.
                    If Not rb Is Nothing Then
                        Dim xdataValue As String = ""
                        ' When the group holds several ASCII strings the loop keeps the last one;
                        ' items of other types are ignored.
                        For Each rbItem As TypedValue In rb
                            If rbItem.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                xdataValue = rbItem.Value
                            End If
                        Next
                        'Khai báo tập thông tin Xdata của móng băng
                        Dim arrInfor() As String = xdataValue.Split("^")
                        ''''''''''''''''''''''''''''''''''''''MÓNG BĂNG'''''''''''''''''''''''''''''''''''''''''
                        Dim dai_lot_mb As Decimal = CDbl(arrInfor(0)) / 1000
                        ' Fields 0 to 15, except index 9, are divided by 1000, so a stored 1200
                        ' becomes 1.2; indices 9 and 16 are used as stored. Fewer than 17 fields,
                        ' or a non-numeric one, raises an error and ends in Nothing. CDbl parses
                        ' with the current culture before the value is narrowed to Decimal.
                        Dim ngan_lot_mb As Decimal = CDbl(arrInfor(1)) / 1000
                        Dim cao_lot_mb As Decimal = CDbl(arrInfor(2)) / 1000
                        Dim day_lot_mb As Decimal = CDbl(arrInfor(3)) / 1000
                        Dim h_de As Decimal = CDbl(arrInfor(4)) / 1000
                        Dim a_de As Decimal = CDbl(arrInfor(5)) / 1000
                        Dim h_canh As Decimal = CDbl(arrInfor(6)) / 1000
                        Dim a_canh As Decimal = CDbl(arrInfor(7)) / 1000
                        Dim cao_he As Decimal = CDbl(arrInfor(8)) / 1000
                        ' Used as a multiplier in co_VKD and Kco_be rather than as a length.
                        Dim sl_cot As Decimal = CDbl(arrInfor(9))
                        Dim dai_de As Decimal = CDbl(arrInfor(10)) / 1000
                        Dim ngan_de As Decimal = CDbl(arrInfor(11)) / 1000
                        Dim cao_de As Decimal = CDbl(arrInfor(12)) / 1000
                        Dim he_de As Decimal = CDbl(arrInfor(13)) / 1000
                        Dim lot_de As Decimal = CDbl(arrInfor(14)) / 1000
                        Dim cao_giang As Decimal = CDbl(arrInfor(15)) / 1000
                        ' Placed in the table as it is, with no formula row.
                        Dim KL_thep_mb As Decimal = CDbl(arrInfor(16))

                        '2.2 Ván khuôn móng băng
                        Dim de_VKC As String = "(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & ")*" & day_lot_mb & "*" & 0.1 & " = " _
                                              & Math.Round((ngan_lot_mb + dai_lot_mb + cao_lot_mb) * day_lot_mb * 0.1, 3)

                        ' Each formula row joins the inputs into readable text and appends the
                        ' value computed from the same terms, rounded to 3 decimals. With ngan
                        ' 0.3, dai 1.2, cao 0.5 and day 0.8, de_VKC reads (0.3+1.2+0.5)*0.8*0.1 =
                        ' 0.16 and this row reads 2*(0.3+1.2+0.5+0.8)*0.1 = 0.56.
                        Dim Lot_VKC As String = (2 & "*(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & "+" & day_lot_mb & ")*" & 0.1) & " = " _
                                              & Math.Round(2 * (ngan_lot_mb + dai_lot_mb + cao_lot_mb + day_lot_mb) * 0.1, 3)

                        ' Uses the same doubled four-term sum as Lot_VKC, multiplied by a_de
                        ' instead of 0.1.
                        Dim de_VKD As String = (2 & "*(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & "+" & day_lot_mb & ")*" & a_de) & " = " _
                                              & Math.Round(2 * (ngan_lot_mb + dai_lot_mb + cao_lot_mb + day_lot_mb) * a_de, 3)

                        ' Because & binds more loosely than / and -, the text shows dai_de/2 and
                        ' the difference a_canh - a_de - h_canh as already computed numbers, not
                        ' as their terms.
                        Dim canh_VKD As String = (2 & "*(" & dai_de / 2 & "+" & dai_lot_mb & "+" & dai_de / 2 & "+" & cao_he & ")*" & a_canh - a_de - h_canh) & " = " _
                                              & Math.Round(2 * (dai_de / 2 + dai_lot_mb + dai_de / 2 + cao_he) * (a_canh - a_de - h_canh), 3)

                        ' With sl_cot 2, dai_de 0.3, ngan_de 0.2 and cao_de 1, the row reads
                        ' 2*2*(0.3+0.2)*1 = 2.
                        Dim co_VKD As String = (sl_cot & "*" & 2 & "*(" & dai_de & "+" & ngan_de & ")*" & cao_de) & " = " _
                                              & Math.Round(sl_cot * 2 * (dai_de + ngan_de) * cao_de, 3)

                        ' Perimeter term 2*(he_de+lot_de) times cao_giang; with 0.2, 0.3 and 0.4
                        ' this gives 0.4.
                        Dim dam_VKD As String = (2 & "*(" & he_de & "+" & lot_de & ")*" & cao_giang) & " = " _
                                              & Math.Round(2 * (he_de + lot_de) * cao_giang, 3)

                        'Bê tông móng băng
                        Dim Kt_de_be As String = "(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & ")*" & day_lot_mb & "*" & a_de & " = " _
                                              & Math.Round((ngan_lot_mb + dai_lot_mb + cao_lot_mb) * day_lot_mb * a_de, 3)

                        ' Follows the form h/6*(a1*b1 + (a1+a2)*(b1+b2) + a2*b2), with a1 =
                        ' day_lot_mb, b1 = the three-term sum, a2 = cao_he and b2 =
                        ' dai_de+dai_lot_mb. By precedence the last product prints dai_de +
                        ' dai_lot_mb as one summed number.
                        Dim Kcanh_be As String = h_canh & "/" & 6 & "*(" & day_lot_mb & "*(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & ")+(" & day_lot_mb & "+" & cao_he & ")*(" & ngan_lot_mb & "+" & dai_lot_mb & "+" & cao_lot_mb & "+" & dai_de & "+" & dai_lot_mb & ")+" & cao_he & "*" & dai_de + dai_lot_mb & ") = " _
                                              & Math.Round(h_canh / 6 * (day_lot_mb * (ngan_lot_mb + dai_lot_mb + cao_lot_mb) + (day_lot_mb + cao_he) * (ngan_lot_mb + dai_lot_mb + cao_lot_mb + dai_de + dai_lot_mb) + cao_he * (dai_de + dai_lot_mb)), 3)
                        ' The volume of one box multiplied by sl_cot.
                        Dim Kco_be As String = sl_cot & "*" & dai_de & "*" & ngan_de & "*" & cao_de & " = " _
                                            & Math.Round(sl_cot * dai_de * ngan_de * cao_de, 3)
                        ' Uses the same length and depth difference as canh_VKD, so both rows show
                        ' the same printed numbers.
                        Dim Kdam_be As String = "(" & dai_de / 2 & "+" & dai_lot_mb & "+" & dai_de / 2 & ")*" & cao_he & "*" & a_canh - a_de - h_canh & " = " _
                                            & Math.Round((dai_de / 2 + dai_lot_mb + dai_de / 2) * cao_he * (a_canh - a_de - h_canh), 3)
                        Dim Kgiang_be As String = he_de & "*" & lot_de & "*" & cao_giang & " = " _
                                            & Math.Round(he_de * lot_de * cao_giang, 3)


                        ' The table is created only after every string has been computed, so a
                        ' parsing error never leaves a partly filled table.
                        Dim Katm_mb As DataTable = New DataTable
                        Katm_mb.Columns.Add("column1")
                        Katm_mb.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG BĂNG")
                        ' The two single-space rows act as spacers under the title.
                        Katm_mb.Rows.Add(" ")
                        Katm_mb.Rows.Add(" ")
                        Katm_mb.Rows.Add("1. Bê tông lót móng đá 4x6 lót móng đá 4x6 mác ...# (m3)")
                        Katm_mb.Rows.Add(de_VKC)
                        Katm_mb.Rows.Add("2. Ván khuôn móng băng (m2)")
                        Katm_mb.Rows.Add("- Ván khuôn Lót")
                        Katm_mb.Rows.Add(Lot_VKC)
                        Katm_mb.Rows.Add("- Ván khuôn đế móng")
                        Katm_mb.Rows.Add(de_VKD)
                        Katm_mb.Rows.Add("- Ván khuôn cánh móng")
                        Katm_mb.Rows.Add(canh_VKD)
                        Katm_mb.Rows.Add("- Ván khuôn cổ cột")
                        Katm_mb.Rows.Add(co_VKD)
                        Katm_mb.Rows.Add("- Ván khuôn giằng móng")
                        Katm_mb.Rows.Add(dam_VKD)
                        Katm_mb.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng băng (kg)")
                        ' A Decimal is put into the text column, so the DataTable stores its
                        ' string form.
                        Katm_mb.Rows.Add(KL_thep_mb)
                        Katm_mb.Rows.Add("4. Bê tông móng cọc đá 1x2 mác xxx# (m3)")
                        Katm_mb.Rows.Add("- Bê tông đế móng")
                        Katm_mb.Rows.Add(Kt_de_be)
                        Katm_mb.Rows.Add("- Bê tông cánh móng")
                        Katm_mb.Rows.Add(Kcanh_be)
                        Katm_mb.Rows.Add("- Bê tông dầm móng")
                        Katm_mb.Rows.Add(Kdam_be)
                        Katm_mb.Rows.Add("- Bê tông cổ cột móng")
                        Katm_mb.Rows.Add(Kco_be)
                        Katm_mb.Rows.Add("- Bê tông giằng móng")
                        Katm_mb.Rows.Add(Kgiang_be)
                        ' Returns on the first Line that carries the data; the rest of the
                        ' selection is not examined.
                        Return Katm_mb
                    End If
                End If
            Next
        End Using
' Reached both by a jump from the error handler and by leaving the loop when no picked Line
' carries the data, so Nothing covers both no match and failure.
Loi_du_lieu:
        Return Nothing
    End Function

#End Region

#Region "Class móng cọc"
    ''' <summary>
    ''' Same flow as Create_Data_MBANG, but it reads XData_MONGCOC and expects 9 fields.
    ''' </summary>
    Private Function Create_Data_COC(ByVal originData As String) As DataTable
        ' Any failing statement, such as a missing index or a non-numeric field, jumps to
        ' Loi_du_lieu and yields Nothing.
        On Error GoTo Loi_du_lieu
        'Kiểm tra tập lựa chọn
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim lresult As PromptSelectionResult = ed.GetSelection
        Dim selectSet As SelectionSet = lresult.Value
        ' A cancelled prompt fails on Count and also returns Nothing through the handler.
        If selectSet.Count = 0 Then Return Nothing
        'Khai báo biến
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ent As Entity
        Using trans As Transaction = db.TransactionManager.StartTransaction
            For Each selObj As SelectedObject In selectSet
                ent = trans.GetObject(selObj.ObjectId, OpenMode.ForRead)
                If ent.GetType.Name = "Line" Then
                    Dim oL As Line = ent
                    Dim obj As DBObject
                    obj = trans.GetObject(oL.ObjectId, OpenMode.ForRead)
                    Dim rb As ResultBuffer
                    rb = obj.GetXDataForApplication(XData_MONGCOC)
                    'Kiểm tra xem có tồn tại Xdata của móng cọc không.
                    If Not rb Is Nothing Then
                        Dim xdataValue As String = ""
                        For Each rbItem As TypedValue In rb
                            If rbItem.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                ' Only the last ASCII string in the group survives this loop.
                                xdataValue = rbItem.Value
                            End If
                        Next
                        'Khai báo tập thông tin Xdata của móng cọc
                        Dim arrInfor() As String = xdataValue.Split("^")
                        ''''''''''''''''''''''''''''''''''''''MÓNG CỌC'''''''''''''''''''''''''''''''''''''''''
                        Dim dai_de_mc As Decimal = CDbl(arrInfor(0)) / 1000
                        ' Fields 0 to 7 are divided by 1000, so 1500 becomes 1.5; index 8 is kept
                        ' as stored.
                        Dim rong_de_mc As Decimal = CDbl(arrInfor(1)) / 1000
                        Dim cao_de_mc As Decimal = CDbl(arrInfor(2)) / 1000
                        Dim dai_tru_mc As Decimal = CDbl(arrInfor(3)) / 1000
                        Dim rong_tru_mc As Decimal = CDbl(arrInfor(4)) / 1000
                        Dim de_ngang_co As Decimal = CDbl(arrInfor(5)) / 1000
                        Dim de_doc_co As Decimal = CDbl(arrInfor(6)) / 1000
                        Dim cao_co As Decimal = CDbl(arrInfor(7)) / 1000
                        Dim KL_thep_mc As Decimal = CDbl(arrInfor(8))
                        'CONVERT DATA
                        Dim De_lot_mc As DataTable = New DataTable
                        De_lot_mc.Columns.Add("column1")
                        De_lot_mc.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG CỌC")
                        De_lot_mc.Rows.Add(" ")
                        De_lot_mc.Rows.Add(" ")
                        '4.1.1 Bê tông lót móng cọc
                        Dim Lmd_mc As String = ""
                        Lmd_mc = "1. Bê tông lót móng cọc đá 4x6 lót móng đá 4x6 mác 100# (m3)"
                        De_lot_mc.Rows.Add(Lmd_mc)

                        Dim De_dt_mc As String = ""
                        ' The parentheses make the text show the enlarged sizes: with dai 1.5 and
                        ' rong 1.0 the row reads 1.7*1.2*0.1 = 0.204.
                        De_dt_mc = (dai_de_mc + 0.2) & "*" & (rong_de_mc + 0.2) & "*" & 0.1 & " = " _
                            & Math.Round(((dai_de_mc + 0.2) * (rong_de_mc + 0.2) * 0.1), 3)
                        De_lot_mc.Rows.Add(De_dt_mc)

                        'Điên tích đế đài - nhân với bê dày (m3) 
                        De_lot_mc.Rows.Add("2. Ván khuôn móng cọc (m2)")
                        Dim vk_mc As String = ""
                        ' This heading is built here but added just before Vm_mc, so in the table
                        ' it comes before its formula row.
                        vk_mc = "- Ván khuôn móng"

                        '4.2.1   Ván khuôn móng 
                        Dim Vm_mc As String = ""
                        ' VB accepts the typographic quotes as ordinary string delimiters. With
                        ' dai 1.5, rong 1.0 and cao 0.5 the row reads 2*(1.5+1.0)*0.5 = 2.5.
                        Vm_mc = “2” & "*(" & dai_de_mc & "+" & rong_de_mc & ")*" & cao_de_mc & " = " _
                            & Math.Round(2 * (dai_de_mc + rong_de_mc) * cao_de_mc, 3)
                        De_lot_mc.Rows.Add(vk_mc)
                        De_lot_mc.Rows.Add(Vm_mc)
                        '4.2.2 Ván khuôn mổ cột
                        De_lot_mc.Rows.Add("- Ván khuôn cổ cột")
                        Dim Vc_mc As String = ""
                        ' The same perimeter-times-height form as Vm_mc, applied to the column
                        ' sizes.
                        Vc_mc = "2" & "*(" & de_ngang_co & "+" & de_doc_co & ")*" & cao_co & " = " _
                            & Math.Round(2 * (de_ngang_co + de_doc_co) * cao_co, 3)
                        De_lot_mc.Rows.Add(Vc_mc)

                        '4.3.1   2.2 Sản xuất và lắp dựng cốt thép móng
                        De_lot_mc.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng cọc (kg)")
                        Dim M_t_mc As String = ""
                        ' The steel weight is rounded and shown on both sides, so the row keeps
                        ' the "expression = result" shape, for example 125.5 = 125.5.
                        M_t_mc = Math.Round(KL_thep_mc, 3) & " = " & Math.Round(KL_thep_mc, 3)
                        De_lot_mc.Rows.Add(M_t_mc)
                        '4.5 Bê tông móng cọc
                        De_lot_mc.Rows.Add("4. Bê tông móng cọc đá 1x2 mác xxx# (m3)")
                        De_lot_mc.Rows.Add("- Bê tông móng")
                        Dim Btm_mc As String = ""
                        ' The pad area minus the area of the second rectangle, times the pad
                        ' height: (1.5*1.0 - 0.4*0.4)*0.5 = 0.67.
                        Btm_mc = "((" & dai_de_mc & "*" & rong_de_mc & ")" & "-(" & dai_tru_mc & "*" & rong_tru_mc & "))" & "*" & cao_de_mc & " = " _
                            & Math.Round(((dai_de_mc * rong_de_mc) - (dai_tru_mc * rong_tru_mc)) * cao_de_mc, 3)
                        De_lot_mc.Rows.Add(Btm_mc)

                        'Bê tông cổ cột
                        De_lot_mc.Rows.Add("- Bê tông cổ cột")
                        Dim Btco_mc As String = ""
                        ' The leading empty string makes the whole expression string concatenation
                        ' from its start.
                        Btco_mc = "" & de_ngang_co & "*" & de_doc_co & "*" & cao_co & " = " _
                            & Math.Round(((de_ngang_co * de_doc_co) * cao_co), 3)
                        De_lot_mc.Rows.Add(Btco_mc)
                        ' Returns the table for the first matching Line only.
                        Return De_lot_mc
                    End If
                End If
            Next
        End Using
' Both the no-match fall-through and any error end here with Nothing.
Loi_du_lieu:
        Return Nothing
    End Function

#End Region

#End Region

End Class
